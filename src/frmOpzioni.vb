''' <summary>
''' Options: the language of the program. OK keeps the choice and saves it, Annulla leaves both as
''' they were.
''' </summary>
Public Class frmOpzioni
    Inherits FrmSceltaLista

    Public Sub New()
        Me.Text = "Opzioni - Lingua"
        Lista.Items.AddRange(New Object() {"Italiano", "English", "Français", "Deutsch", "Nederlands", "Norsk bokmål", "Español", "Türkçe", "Português"})
    End Sub

    Private Sub frmOpzioni_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Lista.SelectedIndex = LinguaSelezionata
        End If
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        LinguaSelezionata = Lista.SelectedIndex
        Salvataggio_ConfigurazioneSoftware()
        Me.Close()
    End Sub

End Class
