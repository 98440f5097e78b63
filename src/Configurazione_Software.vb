Module Configurazione_Software

    ''' <summary>
    ''' Both files lie beside the program: the saved choice of language and the texts of every
    ''' language.
    ''' </summary>
    Public Const FILE_CONFIGURAZIONE As String = "Creative.cfg"
    Public Const FILE_TABELLA_LINGUE As String = "TabellaLingue.txt"

    ''' <summary>
    ''' With no file, or a value that is not a language (0-8), the language is 0.
    ''' </summary>
    Sub Caricamento_ConfigurazioneSoftware()
        Dim FileCfg As String = IO.Path.Combine(My.Application.Info.DirectoryPath, FILE_CONFIGURAZIONE)
        Dim Valore As Integer

        LinguaSelezionata = 0
        If IO.File.Exists(FileCfg) Then
            If Integer.TryParse(Trim(IO.File.ReadAllText(FileCfg)), Valore) AndAlso Valore >= 0 AndAlso Valore <= 8 Then
                LinguaSelezionata = Valore
            End If
        End If
    End Sub

    Sub Salvataggio_ConfigurazioneSoftware()
        IO.File.WriteAllText(IO.Path.Combine(My.Application.Info.DirectoryPath, FILE_CONFIGURAZIONE), LinguaSelezionata.ToString)
    End Sub

    ''' <summary>
    ''' Each line holds the text index and then one text for each language, in ChangeLanguage's
    ''' order, separated by tabs. Lines that do not start with an index are comments.
    ''' </summary>
    Sub CaricaTabellaLingue()
        Dim Campi() As String

        For Each Riga As String In IO.File.ReadAllLines(IO.Path.Combine(My.Application.Info.DirectoryPath, FILE_TABELLA_LINGUE), Text.Encoding.UTF8)
            Campi = Split(Riga, vbTab)
            If Campi.Length = 10 AndAlso IsNumeric(Campi(0)) Then
                For Lingua = 0 To 8
                    Array_TabellaLingue(Lingua, CInt(Campi(0))) = Campi(Lingua + 1)
                Next
            End If
        Next
    End Sub

End Module
