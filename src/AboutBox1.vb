''' <summary>
''' Opened by the help picture: title, version, copyright and description of the program.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class AboutBox1
    Inherits System.Windows.Forms.Form

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Informazioni su " & My.Application.Info.Title
        LabelTitolo.Text = My.Application.Info.Title
        LabelVersione.Text = "Versione " & My.Application.Info.Version.ToString
        LabelCopyright.Text = My.Application.Info.Copyright
        LabelDescrizione.Text = My.Application.Info.Description
    End Sub

    ''' <summary>
    ''' OKButton is both AcceptButton and CancelButton, so Enter and Esc also reach this Close.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LabelTitolo = New System.Windows.Forms.Label()
        Me.LabelVersione = New System.Windows.Forms.Label()
        Me.LabelCopyright = New System.Windows.Forms.Label()
        Me.LabelDescrizione = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelTitolo
        '
        Me.LabelTitolo.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        Me.LabelTitolo.Location = New System.Drawing.Point(12, 12)
        Me.LabelTitolo.Name = "LabelTitolo"
        Me.LabelTitolo.Size = New System.Drawing.Size(336, 20)
        '
        'LabelVersione
        '
        Me.LabelVersione.Location = New System.Drawing.Point(12, 38)
        Me.LabelVersione.Name = "LabelVersione"
        Me.LabelVersione.Size = New System.Drawing.Size(336, 20)
        '
        'LabelCopyright
        '
        Me.LabelCopyright.Location = New System.Drawing.Point(12, 64)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(336, 20)
        '
        'LabelDescrizione
        '
        Me.LabelDescrizione.Location = New System.Drawing.Point(12, 90)
        Me.LabelDescrizione.Name = "LabelDescrizione"
        Me.LabelDescrizione.Size = New System.Drawing.Size(336, 60)
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKButton.Location = New System.Drawing.Point(273, 158)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 26)
        Me.OKButton.Text = "OK"
        '
        'AboutBox1
        '
        Me.AcceptButton = Me.OKButton
        Me.CancelButton = Me.OKButton
        Me.ClientSize = New System.Drawing.Size(360, 196)
        Me.Controls.Add(Me.LabelTitolo)
        Me.Controls.Add(Me.LabelVersione)
        Me.Controls.Add(Me.LabelCopyright)
        Me.Controls.Add(Me.LabelDescrizione)
        Me.Controls.Add(Me.OKButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutBox1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Friend, so the tests can read LabelVersione and press OKButton.
    ''' </summary>
    Friend WithEvents LabelTitolo As System.Windows.Forms.Label
    Friend WithEvents LabelVersione As System.Windows.Forms.Label
    Friend WithEvents LabelCopyright As System.Windows.Forms.Label
    Friend WithEvents LabelDescrizione As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
End Class
