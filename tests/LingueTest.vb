''' <summary>
''' Checks the language choice end to end: the options dialog, the configuration file read back from
''' disk, and ChangeLanguage on the shared main window. Each test puts language 0 back in a Finally.
''' It does this either by saving 0 or by deleting the file it wrote, so later tests see the Italian
''' texts.
''' </summary>
Public Class LingueTest

    <Fact>
    Sub frmOpzioni_OkSalvaUnaLinguaCheSopravviveAlRiavvioEAnnullaLaLascia()
        Dim Dialogo As New frmOpzioni
        Try
            LinguaSelezionata = 0
            Dialogo.Show()
            Dialogo.Lista.SelectedIndex = 2
            ' Annulla only closes the dialog, so the index 2 chosen above is not kept.
            Premi(Dialogo.btn_Annulla)
            Assert.Equal(0, LinguaSelezionata)

            Dialogo = New frmOpzioni
            Dialogo.Show()
            Dialogo.Lista.SelectedIndex = 6
            Premi(Dialogo.btn_OK)
            ' Cleared before reloading, so a result of 6 can only come from the file that OK
            ' saved.
            LinguaSelezionata = 0
            Caricamento_ConfigurazioneSoftware()
            Assert.Equal(6, LinguaSelezionata)
        Finally
            LinguaSelezionata = 0
            Salvataggio_ConfigurazioneSoftware()
        End Try
    End Sub

    <Fact>
    Sub UnaConfigurazioneMancanteOErrata_DaLaLingua0()
        Dim FileCfg As String = Path.Combine(Path.GetDirectoryName(GetType(Form1).Assembly.Location), FILE_CONFIGURAZIONE)
        Try
            File.Delete(FileCfg)
            ' Set to 4 first, so a result of 0 proves the load reset it.
            LinguaSelezionata = 4
            Caricamento_ConfigurazioneSoftware()
            Assert.Equal(0, LinguaSelezionata)

            ' 9 parses as a number but lies past the last language, 8, so the load falls back to
            ' 0.
            File.WriteAllText(FileCfg, "9")
            LinguaSelezionata = 4
            Caricamento_ConfigurazioneSoftware()
            Assert.Equal(0, LinguaSelezionata)
        Finally
            File.Delete(FileCfg)
        End Try
    End Sub

    <Fact>
    Sub ChangeLanguage_TraduceListeETestiDelloSchermo()
        Dim Finestra As Form1 = Avvia()
        Try
            ' The asserts cover both combo items and control texts, so ChangeLanguage has to
            ' rewrite the lists as well as the labels.
            Finestra.ChangeLanguage(1)
            Assert.Equal("BLADE", Finestra.Step_Utensile.Items(1))
            Assert.Equal("STEAMER", Finestra.Step_Utensile.Items(6))
            Assert.Equal("Save recipe", Finestra.ListSelMod.Items(6))
            Assert.Equal("New recipe", Finestra.btn_Memorizza.Text)
            Assert.Equal("Tool", Finestra.Label8.Text)

            Finestra.ChangeLanguage(2)
            Assert.Equal("Nouvelle recette", Finestra.btn_Memorizza.Text)
            Assert.Equal("LAME", Finestra.Step_Utensile.Items(1))
        Finally
            ' Restored even if an assert fails, because Form1 is reused by later tests on this
            ' thread.
            Finestra.ChangeLanguage(0)
        End Try
        Assert.Equal("Nuova ricetta", Finestra.btn_Memorizza.Text)
    End Sub

End Class
