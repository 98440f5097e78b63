' STAND-IN for the COM object ADODB.Stream, which CreateObject("ADODB.Stream") makes through the
' ProgId below, as there is no COM here. Only what the program calls: Charset, Open, WriteText,
' SaveToFile and Close. The text is written in the named charset; for UTF-8 with its byte-order
' mark, which the readers drop.
Namespace Global.ADODB

    <System.Runtime.InteropServices.ProgId("ADODB.Stream")> _
    Public Class Stream

        Private ReadOnly Testo As New System.Text.StringBuilder

        Public Property Charset As String = "Unicode"

        Public Sub Open()
            Testo.Clear()
        End Sub

        Public Sub WriteText(ByVal Dati As String)
            Testo.Append(Dati)
        End Sub

        ''' <summary>
        ''' The program passes 2: create the file, or overwrite it.
        ''' </summary>
        Public Sub SaveToFile(ByVal FileName As String, ByVal Options As Integer)
            System.IO.File.WriteAllText(FileName, Testo.ToString, System.Text.Encoding.GetEncoding(Charset))
        End Sub

        Public Sub Close()
        End Sub

    End Class

End Namespace
