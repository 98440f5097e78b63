''' <summary>
''' Checks how a fresh main window and the about box start. The first test makes its own Form1, not
''' the default instance that Avvia shares, and hides it at the end. The second test shows the about
''' box, checks the version and closes it with OK.
''' </summary>
Public Class AvvioTest

    <Fact>
    Sub Form1_SiAvviaSulPannelloPrincipaleConLaVersioneNelTitolo()
        Dim Finestra As New Form1
        Finestra.Show()
        Dim Versione As Version = GetType(Form1).Assembly.GetName.Version

        Assert.True(Finestra.GroupBox_Principale.Visible)
        For Each Pannello In {Finestra.GroupBox_Mem1, Finestra.GroupBox_Mem2, Finestra.GroupBox_Mem3, Finestra.GroupBox_Mem4, Finestra.GroupBox_Canc1, Finestra.GroupBox_Modify1, Finestra.GroupBox_Modify2}
            Assert.False(Pannello.Visible, Pannello.Name)
        Next
        Assert.Contains("Rel " & Versione.Major & "." & Versione.Minor, Finestra.Text)
        ' Seven tool entries; the language and recipe tests use indices up to 6.
        Assert.Equal(7, Finestra.Step_Utensile.Items.Count)
        Finestra.Hide()
    End Sub

    <Fact>
    Sub AboutBox1_MostraLaVersioneEOkLaChiude()
        Dim Finestra As New AboutBox1
        Finestra.Show()

        Assert.Contains(GetType(Form1).Assembly.GetName.Version.ToString, Finestra.LabelVersione.Text)
        Finestra.OKButton.PerformClick()
        Assert.False(Finestra.Visible)
    End Sub

End Class
