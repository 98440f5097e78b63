''' <summary>
''' Holds the program's shared state as module fields that forms and routines read and write
''' directly. This covers the current operation and recipe-edit action, fixed tables of 20 steps and
''' 20 ingredients with their counts and edit positions, the recipe names being created or edited,
''' the chosen card and the language table. Nothing here resets these fields, so code that starts an
''' operation must set the ones it relies on first. The module also holds the message boxes, the
''' error log and the show and hide of the wait window.
''' </summary>
Module Variabili_Globali

    Public Enum EnumEsecuzioneProgramma
        ATTESA
        MEMORIZZAZIONE
        MODIFICA
        CANCELLAZIONE
    End Enum

    Public Enum EnumModificaRicetta
        ATTESA
        NUOVO_STEP
        MODIFICA_STEP
        ELIMINA_STEP
        NUOVO_INGREDIENTE
        MODIFICA_INGREDIENTE
        ELIMINA_INGREDIENTE
    End Enum

    Public StatoEsecuzioneProgramma As EnumEsecuzioneProgramma = EnumEsecuzioneProgramma.ATTESA
    Public OperazioneModificaRicetta As EnumModificaRicetta = EnumModificaRicetta.ATTESA

    ''' <summary>
    ''' Structures, not classes: the delete and insert loops copy the slots by assignment.
    ''' </summary>
    Public Structure StepRicetta
        Dim StepATTIVO As Boolean
        Dim Pulse As Integer
        Dim WaitTemp As Boolean
        Dim FunzioneNext As Boolean
        Dim Temperatura As Integer
        Dim Tempo As Date
        Dim Utensile As String
        Dim Velocita As Integer
        Dim FunzioniSpeciali As Integer
    End Structure

    Public Structure StepIngrediente
        Dim Descrizione As String
        Dim Ingrediente As String
        Dim Quantita As Integer
        Dim TipoMisura As Integer
        Dim StepRiferimento As Integer
    End Structure

    ''' <summary>
    ''' Indices run 0 to 19, so a recipe holds at most 20 steps and 20 ingredients.
    ''' IndiceGenerale_StepRicetta and IndiceGenerale_StepIngrediente count the slots in use from
    ''' index 0 upward.
    ''' </summary>
    Public Array_StepRicetta(19) As StepRicetta
    Public Array_StepIngredienti(19) As StepIngrediente

    Public IndiceGenerale_Ricette As Integer
    Public IndiceGenerale_StepRicetta As Integer
    Public IndiceGenerale_StepIngrediente As Integer
    Public IndiceGenerale_Operazioni As Integer
    Public IndiceModifica_StepRicetta As Integer
    Public IndiceModifica_StepIngrediente As Integer

    Public NomeNuovaRicetta As String = ""
    Public DescrizioneNuovaRicetta As String = ""
    Public NomeRicettaDaModificare As String = ""

    Public Drive_Card_Select As String = ""
    Public Conferma_SDCard As Boolean

    ''' <summary>
    ''' Language (0-8, in ChangeLanguage's order) by text index.
    ''' </summary>
    Public LinguaSelezionata As Integer
    ''' <summary>
    ''' The first index is the language 0-8 and the second is the text index 0-88, filled by
    ''' CaricaTabellaLingue.
    ''' </summary>
    Public Array_TabellaLingue(8, 88) As String

    Sub Generic_Info_Message(ByVal Testo As String)
        MsgBox(Testo, MsgBoxStyle.Information)
    End Sub

    Sub Generic_Error_Message(ByVal Testo As String)
        MsgBox(Testo, MsgBoxStyle.Critical)
    End Sub

    ''' <summary>
    ''' Called inside a Catch, where Err holds the exception just caught.
    ''' </summary>
    Sub AggiornaFileLOG()
        ' Appends one line per error to Creative.log beside the program: the time, Err.Number and
        ' Err.Description, joined by " - ".
        IO.File.AppendAllText(IO.Path.Combine(My.Application.Info.DirectoryPath, "Creative.log"), Now.ToString & " - " & Err.Number & " - " & Err.Description & vbCrLf)
    End Sub

    Sub SendErrorMessage()
        Generic_Error_Message("Errore " & Err.Number & ": " & Err.Description)
    End Sub

    ''' <summary>
    ''' Every caller sets ProgressBar1.Maximum afterwards and then adds to Value.
    ''' </summary>
    Sub AvvioFormAttesa()
        ' The bar restarts at 0. Show is modeless, and DoEvents lets the window paint before the
        ' caller's work holds the UI thread.
        frmWork.ProgressBar1.Value = 0
        frmWork.Show()
        Application.DoEvents()
    End Sub

    Sub ChiudiFormAttesa()
        ' Hides rather than closes, so the same default instance can be shown again next time.
        frmWork.Hide()
    End Sub

End Module
