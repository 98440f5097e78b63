''' <summary>
''' A dialog that offers a list to choose from, with OK and Annulla. Annulla only closes it; each
''' dialog built on it fills the list and handles OK.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class FrmSceltaLista
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Annulla only closes the dialog. Because it is also the CancelButton, Esc closes it too. Each
    ''' derived dialog handles btn_OK itself.
    ''' </summary>
    Private Sub btn_Annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Annulla.Click
        Me.Close()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lista = New System.Windows.Forms.ListBox()
        Me.btn_OK = New System.Windows.Forms.Button()
        Me.btn_Annulla = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Lista
        '
        Me.Lista.Location = New System.Drawing.Point(12, 12)
        Me.Lista.Name = "Lista"
        Me.Lista.Size = New System.Drawing.Size(376, 160)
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
        'FrmSceltaLista
        '
        Me.AcceptButton = Me.btn_OK
        Me.CancelButton = Me.btn_Annulla
        Me.ClientSize = New System.Drawing.Size(400, 220)
        Me.Controls.Add(Me.Lista)
        Me.Controls.Add(Me.btn_OK)
        Me.Controls.Add(Me.btn_Annulla)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSceltaLista"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Lista As System.Windows.Forms.ListBox
    Friend WithEvents btn_OK As System.Windows.Forms.Button
    Friend WithEvents btn_Annulla As System.Windows.Forms.Button
End Class
