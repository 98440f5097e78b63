''' <summary>
''' Options: the language of the program. OK keeps the choice and saves it, Cancel leaves both as
''' they were.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class frmOpzioni
    Inherits System.Windows.Forms.Form

    Private Sub frmOpzioni_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            ListLingue.SelectedIndex = LinguaSelezionata
        End If
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        LinguaSelezionata = ListLingue.SelectedIndex
        Salvataggio_ConfigurazioneSoftware()
        Me.Close()
    End Sub

    Private Sub btn_Annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annulla.Click
        Me.Close()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListLingue = New System.Windows.Forms.ListBox()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.btn_Annulla = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListLingue
        '
        Me.ListLingue.Items.AddRange(New Object() {"Italiano", "English", "Français", "Deutsch", "Nederlands", "Norsk bokmål", "Español", "Türkçe", "Português"})
        Me.ListLingue.Location = New System.Drawing.Point(12, 12)
        Me.ListLingue.Name = "ListLingue"
        Me.ListLingue.Size = New System.Drawing.Size(276, 160)
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(132, 182)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 26)
        Me.btn_OK.Text = "OK"
        '
        'btn_Annulla
        '
        Me.btn_Annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Annulla.Location = New System.Drawing.Point(213, 182)
        Me.btn_Annulla.Name = "btn_Annulla"
        Me.btn_Annulla.Size = New System.Drawing.Size(75, 26)
        Me.btn_Annulla.Text = "Annulla"
        '
        'frmOpzioni
        '
        Me.AcceptButton = Me.btn_OK
        Me.CancelButton = Me.btn_Annulla
        Me.ClientSize = New System.Drawing.Size(300, 220)
        Me.Controls.Add(Me.ListLingue)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Annulla)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpzioni"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Opzioni - Lingua"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListLingue As System.Windows.Forms.ListBox
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Annulla As System.Windows.Forms.Button
End Class
