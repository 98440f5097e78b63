''' <summary>
''' Asks which card to use when several are in. OK with a card chosen sets Drive_Card_Select to its
''' root and Conferma_SDCard to True; Cancel leaves Conferma_SDCard as the caller set it, False.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class FrmSel_SDCard
    Inherits System.Windows.Forms.Form

    Private Sub FrmSel_SDCard_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            ListCard.Items.Clear()
            For i = 1 To Array_DriveRemovibili_Nomi.Count
                ListCard.Items.Add(Array_DriveRemovibili_Nomi(i - 1) & " (" & Array_DriveRemovibili(i - 1) & ")")
            Next
        End If
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        If ListCard.SelectedIndex >= 0 Then
            Drive_Card_Select = Array_DriveRemovibili(ListCard.SelectedIndex)
            Conferma_SDCard = True
            Me.Close()
        End If
    End Sub

    Private Sub btn_Annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annulla.Click
        Me.Close()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ListCard = New System.Windows.Forms.ListBox()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.btn_Annulla = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ListCard
        '
        Me.ListCard.Location = New System.Drawing.Point(12, 12)
        Me.ListCard.Name = "ListCard"
        Me.ListCard.Size = New System.Drawing.Size(376, 160)
        '
        'btn_OK
        '
        Me.btn_OK.Location = New System.Drawing.Point(232, 182)
        Me.btn_OK.Name = "btn_OK"
        Me.btn_OK.Size = New System.Drawing.Size(75, 26)
        Me.btn_OK.Text = "OK"
        '
        'btn_Annulla
        '
        Me.btn_Annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_Annulla.Location = New System.Drawing.Point(313, 182)
        Me.btn_Annulla.Name = "btn_Annulla"
        Me.btn_Annulla.Size = New System.Drawing.Size(75, 26)
        Me.btn_Annulla.Text = "Annulla"
        '
        'FrmSel_SDCard
        '
        Me.AcceptButton = Me.btn_OK
        Me.CancelButton = Me.btn_Annulla
        Me.ClientSize = New System.Drawing.Size(400, 220)
        Me.Controls.Add(Me.ListCard)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Annulla)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSel_SDCard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Scheda SD"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListCard As System.Windows.Forms.ListBox
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Annulla As System.Windows.Forms.Button
End Class
