' STAND-IN for the COM object ADODB.Stream, which CreateObject("ADODB.Stream") makes through the
' ProgId below, as there is no COM here. Only what the program calls: Charset, Open, WriteText,
' SaveToFile and Close. The text is written in the named charset; for UTF-8 with its byte-order
' mark, which the readers drop.
Namespace Global.ADODB

    <System.Runtime.InteropServices.ProgId("ADODB.Stream")> _
    Public Class Stream

        Private Const adSaveCreateNotExist As Integer = 1

        Private ReadOnly Testo As New System.Text.StringBuilder
        Private Aperto As Boolean

        Public Property Charset As String = "Unicode"

        Public Sub Open()
            Testo.Clear()
            Aperto = True
        End Sub

        Public Sub WriteText(ByVal Dati As String)
            If Not Aperto Then Throw New InvalidOperationException("Stream is closed")
            Testo.Append(Dati)
        End Sub

        ''' <summary>
        ''' Option 1 refuses an existing file; option 2 creates or overwrites it.
        ''' </summary>
        Public Sub SaveToFile(ByVal FileName As String, Optional ByVal Options As Integer = adSaveCreateNotExist)
            If Not Aperto Then Throw New InvalidOperationException("Stream is closed")
            If Options = adSaveCreateNotExist AndAlso System.IO.File.Exists(FileName) Then
                Throw New System.IO.IOException("File already exists: " & FileName)
            End If
            System.IO.File.WriteAllText(FileName, Testo.ToString, System.Text.Encoding.GetEncoding(Charset))
        End Sub

        Public Sub Close()
            Aperto = False
        End Sub

    End Class

End Namespace
