Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's state lives in modules, so the tests run one at a time, each on the main window
''' of its own thread (the default instance Form1, as the modules see it).
''' </summary>
Module Aiuti

    ''' <summary>
    ''' Shows Form1 once per thread and waits for its first timer tick, which completes the start.
    ''' Each call begins at the main panel.
    ''' </summary>
    Function Avvia() As Form1
        Dim Finestra As Form1 = Global.Creative.My.MyProject.Forms.Form1
        If Not Finestra.Visible Then
            Finestra.Show()
            Dim Limite As Date = Now.AddSeconds(10)
            While Finestra.Timer1.Enabled AndAlso Now < Limite
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
        End If
        StatoEsecuzioneProgramma = EnumEsecuzioneProgramma.ATTESA
        Premi(Finestra.PictureBox1)
        Return Finestra
    End Function

    ''' <summary>
    ''' A new empty folder that stands for the only SD card in.
    ''' </summary>
    Function NuovaCard() As String
        Dim Cartella As String = Path.Combine(Path.GetTempPath(), "card_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Cartella)
        Environment.SetEnvironmentVariable("SD_CARDS", Cartella)
        Return Cartella
    End Function

    ''' <summary>
    ''' Raises the control's Click event, as a click of the user does.
    ''' </summary>
    Sub Premi(ByVal Controllo As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Controllo, New Object() {EventArgs.Empty})
    End Sub

    Function RigheFile(ByVal Cartella As String) As String()
        Return File.ReadAllLines(Path.Combine(Cartella, "USER", "USER.XML"))
    End Function

    ''' <summary>
    ''' Saves a recipe through the program's own writer, as the end of a new recipe does: one step
    ''' unless told, alike, and ingredient n (if any) on step n.
    ''' </summary>
    Sub SalvaRicetta(ByVal Nome As String, Optional ByVal Velocita As Integer = 3, Optional ByVal Temperatura As Integer = 255, Optional ByVal Utensile As String = "LAMA", Optional ByVal Passi As Integer = 1, Optional ByVal Ingredienti As Integer = 0)
        Assert.True(SD_Card_CaricaNomiRicette())
        ResetTabelleRicetta()
        NomeNuovaRicetta = Nome
        DescrizioneNuovaRicetta = "DI " & Nome
        IndiceGenerale_StepRicetta = Passi
        IndiceGenerale_StepIngrediente = Ingredienti
        For i = 0 To Passi - 1
            Array_StepRicetta(i).StepATTIVO = True
            Array_StepRicetta(i).Utensile = Utensile
            Array_StepRicetta(i).Velocita = Velocita
            Array_StepRicetta(i).Temperatura = Temperatura
            Array_StepRicetta(i).Tempo = Today.AddSeconds(90)
        Next
        For i = 0 To Ingredienti - 1
            Array_StepIngredienti(i).Ingrediente = "INGREDIENTE " & (i + 1)
            Array_StepIngredienti(i).StepRiferimento = i + 1
        Next
        Assert.True(SD_card_SalvaNuovaRicetta(PATH_SAVE_RICETTA))
    End Sub

    Function NomiSullaCard() As String()
        Assert.True(SD_Card_CaricaNomiRicette())
        Return DirectCast(Array_NomiRicetteCard.ToArray(GetType(String)), String())
    End Function

End Module
