''' <summary>
''' Asks which card to use when several are in. OK with a card chosen sets Drive_Card_Select to its
''' root and Conferma_SDCard to True; Annulla leaves Conferma_SDCard as the caller set it, False.
''' </summary>
Public Class FrmSel_SDCard
    Inherits FrmSceltaLista

    Public Sub New()
        Me.Text = "Scheda SD"
    End Sub

    Private Sub FrmSel_SDCard_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Lista.Items.Clear()
            For i = 1 To Array_DriveRemovibili_Nomi.Count
                Lista.Items.Add(Array_DriveRemovibili_Nomi(i - 1) & " (" & Array_DriveRemovibili(i - 1) & ")")
            Next
        End If
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        If Lista.SelectedIndex >= 0 Then
            Drive_Card_Select = Array_DriveRemovibili(Lista.SelectedIndex)
            Conferma_SDCard = True
            Me.Close()
        End If
    End Sub

End Class
