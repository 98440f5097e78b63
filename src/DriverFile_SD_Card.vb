Imports System.IO
Imports System.Text

Module DriverFile_SD_Card

    ''' <summary>
    ''' Root names of the ready removable drives (such as "E:\"), rebuilt on every call to
    ''' SD_card_TabellaDrive_Removibili; Array_DriveRemovibili_Nomi holds each drive's volume label
    ''' at the same index.
    ''' </summary>
    Public Array_DriveRemovibili As New ArrayList
    Public Array_DriveRemovibili_Nomi As New ArrayList

    ''' <summary>
    ''' Relative to a drive root and joined by plain concatenation, which relies on the drive name
    ''' ending in a backslash: "E:\" gives "E:\USER\USER.XML". The content is the tagged line format
    ''' described above, read line by line rather than as XML.
    ''' </summary>
    Public Const PATH_SAVE_RICETTA = "USER\USER.XML"


    ''' <summary>
    ''' Recipe names in file order, filled by SD_Card_CaricaNomiRicette from each Y field with the
    ''' "__" padding removed.
    ''' </summary>
    Public Array_NomiRicetteCard As New ArrayList

    ''' <summary>
    ''' Line prefixes matched by Select Case on Mid(line, 1, 3), so each must stay exactly three
    ''' characters; they also act as the selector values passed to SD_card_Converti_CampoRicetta.
    ''' </summary>
    Public Const CAMPO_HEADER_FILE As String = "<H>"
    Public Const CAMPO_HEADER_RICETTA As String = "<R>"
    Public Const CAMPO_HEADER_STEP As String = "<S>"
    Public Const CAMPO_HEADER_INGREDIENTE As String = "<I>"

    ''' <summary>
    ''' Uses only the time of day and ignores the date, so the result runs from 0 to 86399 and fits
    ''' the five-digit "00000" format: 01:02:03 gives 3 + 2*60 + 1*3600 = 3723.
    ''' </summary>
    Private Function Converti_tempo_To_Secondi(ByVal Valore As Date) As Long
        Dim Secondi As Long = 0

        Secondi = Second(Valore)
        Secondi += Minute(Valore) * 60
        Secondi += Hour(Valore) * 3600

        Return Secondi
    End Function

#Region "SD card - Generic"
    ''' <summary>
    ''' Returns True when at least one ready removable drive exists. With SelezionaDrive True, a
    ''' single drive is chosen directly; with several, the selection form is shown modally and the
    ''' result is True only if that form sets Conferma_SDCard. With False, only the lists are
    ''' rebuilt and Drive_Card_Select keeps its earlier value.
    ''' </summary>
    Public Function SD_card_TabellaDrive_Removibili(ByVal SelezionaDrive As Boolean) As Boolean
        Dim ControlloOK As Boolean = False


        Dim Lista_drive As System.IO.DriveInfo()
        Dim OneDrive As System.IO.DriveInfo
        Lista_drive = System.IO.DriveInfo.GetDrives()

        Array_DriveRemovibili.Clear()
        Array_DriveRemovibili_Nomi.Clear()
        For Each OneDrive In Lista_drive
            ' IsReady is tested before VolumeLabel is read, because reading the label of a drive
            ' with no media raises an IOException.
            If OneDrive.IsReady = True Then
                If OneDrive.DriveType = DriveType.Removable Then
                    Array_DriveRemovibili.Add(OneDrive.Name)
                    Array_DriveRemovibili_Nomi.Add(OneDrive.VolumeLabel)
                End If
            End If
        Next

        If Array_DriveRemovibili.Count > 0 Then
            ControlloOK = True
            If SelezionaDrive = True Then
                If Array_DriveRemovibili.Count > 1 Then
                    ' Both are cleared before the dialog so that only a choice confirmed in this
                    ' run counts; a cancelled dialog leaves no drive selected.
                    Conferma_SDCard = False
                    Drive_Card_Select = ""
                    FrmSel_SDCard.ShowDialog()
                    If Conferma_SDCard = False Then
                        ControlloOK = False
                    End If
                ElseIf Array_DriveRemovibili.Count = 1 Then
                    Drive_Card_Select = Array_DriveRemovibili.Item(0)
                End If
            End If
        End If

        Return ControlloOK

    End Function


    ''' <summary>
    ''' Asks the user to pick the card, then reads the recipe file there. It collects each recipe's
    ''' name into Array_NomiRicetteCard and the recipe count from the U field into
    ''' IndiceGenerale_Ricette. Returns True only when no line failed and the count is below 999. A
    ''' missing file is not an error: the list stays empty, the count stays 0 and the result is
    ''' True.
    ''' </summary>
    Public Function SD_Card_CaricaNomiRicette() As Boolean
        Dim ControlloOK As Boolean = False
        Dim ControlloFileOK As Boolean = False
        Dim FileSave As String

        Dim CampoFile() As String
        Dim i As Integer

        Dim CampoFile_Valore As String

        Dim ii As Integer

        ' Reset first, so a run that finds no file does not show the names or count from an
        ' earlier card.
        IndiceGenerale_Ricette = 0
        Array_NomiRicetteCard.Clear()


        If SD_card_TabellaDrive_Removibili(True) = True Then

            Dim ControlloFallito As Boolean = False

            AvvioFormAttesa()

            ' Drives are scanned, but only the one matching Drive_Card_Select is read, and Exit
            ' For stops the loop after that file.
            For i = 1 To Array_DriveRemovibili.Count

                Application.DoEvents()
                FileSave = Array_DriveRemovibili(i - 1) + PATH_SAVE_RICETTA

                ' Only the card chosen above, which every save then writes to, is read.
                If Array_DriveRemovibili(i - 1) = Drive_Card_Select AndAlso File.Exists(FileSave) Then


                    ' The bar's maximum is the file size in bytes, and each field's character
                    ' length is added to the value as it is read.
                    frmWork.ProgressBar1.Maximum = CInt(FileLen(FileSave))

                    Using TextIn = New Microsoft.VisualBasic.FileIO.TextFieldParser(FileSave)

                        Application.DoEvents()

                        ' Splitting on "<" turns "<R>1<Y>PIZZA__###" into "", "R>1" and
                        ' "Y>PIZZA__###". The first field is empty because each line starts with
                        ' "<", so each key is tested on the field's first two characters.
                        TextIn.TextFieldType = FileIO.FieldType.Delimited
                        TextIn.SetDelimiters("<")

                        ' Processo fino alla fine del file 

                        While (Not TextIn.EndOfData)

                            Try


                                Application.DoEvents()
                                ' Splitto l'intera riga
                                CampoFile = TextIn.ReadFields()

                                ' Ciclo tutti i campi del file
                                For ii = 1 To CampoFile.Length

                                    ' aggiornop lo stato della progress bar
                                    frmWork.ProgressBar1.Value += Len(CampoFile(ii - 1))

                                    '############################################
                                    ' CONTROLLI SUI CAMPI DEL FILE
                                    '############################################

                                    If Mid(CampoFile(ii - 1), 1, 2) = "Y>" Then

                                        ' The name is the text before the first "__" of the padded
                                        ' value: "Y>PIZZA__####" gives "PIZZA". A name that itself
                                        ' contains "__" is therefore cut at that point.
                                        CampoFile_Valore = Mid(CampoFile(ii - 1), 3)
                                        Array_NomiRicetteCard.Add(Mid(CampoFile_Valore, 1, InStr(1, CampoFile_Valore, "__") - 1))

                                    End If

                                    If Mid(CampoFile(ii - 1), 1, 2) = "U>" Then

                                        ' The U value is written as three digits by the header
                                        ' builder, so Val("007") gives 7; if several U fields
                                        ' occur, the last one read wins.
                                        IndiceGenerale_Ricette = Val(Mid(CampoFile(ii - 1), 3))
                                    End If

                                Next
                            Catch
                                ' A failed line marks the whole read as failed, but scanning
                                ' continues with the next line so the rest of the names are still
                                ' collected.
                                ControlloFallito = True
                            End Try

                        End While
                    End Using

                    Exit For

                End If

            Next

            ' The wait form is closed before any message box, so messages are not hidden behind
            ' it.
            ChiudiFormAttesa()

            If ControlloFallito = True Then
                Generic_Error_Message(Array_TabellaLingue(LinguaSelezionata, 85))
            End If


            ' The count is written with the "000" format, so 999 is the largest value that keeps
            ' three digits; at that point the list is treated as failed and no further recipe is
            ' expected.
            If IndiceGenerale_Ricette >= 999 Then
                ControlloFallito = True
                Generic_Error_Message(Array_TabellaLingue(LinguaSelezionata, 86))
            End If

            If ControlloFallito = False Then
                ControlloFileOK = True
            End If

        Else
            ' Shown when no removable drive exists or the selection dialog was not confirmed.
            Generic_Error_Message(Array_TabellaLingue(LinguaSelezionata, 87))
        End If


        If ControlloFileOK = True Then
            ControlloOK = True
        End If


        Return ControlloOK

    End Function


#End Region


#Region "SD card - Nuova Ricetta"

    ''' <summary>
    ''' Builds one file line for the record type in Selezione, reading values from the shared
    ''' globals. IndiceCampo becomes the recipe id for &lt;R&gt; and is the zero-based slot in
    ''' Array_StepRicetta or Array_StepIngredienti for &lt;S&gt; and &lt;I&gt;. Text values are
    ''' padded with "__" plus '#' and cut to a fixed width. If anything throws, the Catch builds a
    ''' line of the same shape with zero or empty values, so the file layout stays intact.
    ''' </summary>
    Public Function SD_card_Converti_CampoRicetta(ByVal Selezione As String, ByVal IndiceCampo As Integer) As String
        Dim CampoRitorno As String = ""
        Dim NomeFile As String
        Dim ValoreX As Byte
        Dim CampoAppo As String
        Dim ContaChar_Campo_Nomi As Integer = 50

        ' Fifty '#' characters, so even an empty value padded as "__" plus this string has exactly
        ' 52 characters for the widest Left cut. Example: "PIZZA" becomes "PIZZA__" followed by 45
        ' '#'.
        NomeFile = New String("#"c, ContaChar_Campo_Nomi)

        Try
            Select Case Selezione

                Case CAMPO_HEADER_FILE
                    CampoRitorno = CAMPO_HEADER_FILE
                    ' The count becomes three digits: 7 gives "<H><U>007".
                    CampoRitorno += "<U>" + Format(IndiceGenerale_Ricette, "000")

                Case CAMPO_HEADER_RICETTA
                    ' The id is written as passed; the save routines always pass 1, and the
                    ' readers treat R0 as an empty placeholder block.
                    CampoRitorno = CAMPO_HEADER_RICETTA & IndiceCampo.ToString
                    CampoRitorno += "<Y>" & (Microsoft.VisualBasic.Left(NomeNuovaRicetta & "__" & NomeFile, 52)).ToUpper
                    CampoRitorno += "<K>" & (Microsoft.VisualBasic.Left(DescrizioneNuovaRicetta & "__" & NomeFile, 52)).ToUpper
                    ' The step, ingredient and operation counts use two digits each: 5 gives "05".
                    CampoRitorno += "<W>" & Format(IndiceGenerale_StepRicetta, "00")
                    CampoRitorno += "<Z>" & Format(IndiceGenerale_StepIngrediente, "00")
                    CampoRitorno += "<O>" & Format(IndiceGenerale_Operazioni, "00")

                Case CAMPO_HEADER_STEP
                    ' Solo se lo step è attivo
                    If Array_StepRicetta(IndiceCampo).StepATTIVO = True Then
                        ' The loader fills a step slot only for lines whose S value is nonzero, so
                        ' this flag decides whether a step survives a save and load.
                        CampoRitorno = "<S>1"
                    Else
                        CampoRitorno = "<S>0"
                    End If

                    ' The tool name field is 32 characters, "__" included, so at most 30
                    ' characters of the name fit.
                    CampoRitorno += "<L>" & (Microsoft.VisualBasic.Left(Array_StepRicetta(IndiceCampo).Utensile & "__" & NomeFile, 32)).ToUpper

                    If Array_StepRicetta(IndiceCampo).FunzioniSpeciali = 0 Then

                        CampoRitorno += "<V>" & Format(Array_StepRicetta(IndiceCampo).Velocita, "00")
                        If Array_StepRicetta(IndiceCampo).WaitTemp = True Then
                            ' With WaitTemp set, a time equal to this fixed date value is written
                            ' as NULL_, and Recupera_TempoOrario_da_file maps NULL_ back to the
                            ' same value.
                            If Array_StepRicetta(IndiceCampo).Tempo = "01/01/2010 00:00:00" Then
                                CampoRitorno += "<T>NULL_"
                            Else
                                ' Seconds as five digits: 00:01:30 gives "<T>00090".
                                CampoRitorno += "<T>" & Format(Converti_tempo_To_Secondi(Array_StepRicetta(IndiceCampo).Tempo), "00000")
                            End If
                        Else
                            CampoRitorno += "<T>" & Format(Converti_tempo_To_Secondi(Array_StepRicetta(IndiceCampo).Tempo), "00000")
                        End If


                        If Array_StepRicetta(IndiceCampo).StepATTIVO = True Then
                            ' 255 is written as -300 and turned back into 255 by
                            ' Recupera_Temperatura_da_file. Positive values use four digits (90
                            ' gives "0090"), zero gives "000" and negatives keep their sign (-5
                            ' gives "-005").
                            If Array_StepRicetta(IndiceCampo).Temperatura = 255 Then
                                CampoRitorno += "<C>-300"
                            ElseIf Array_StepRicetta(IndiceCampo).Temperatura > 0 Then
                                CampoRitorno += "<C>" & Format(Array_StepRicetta(IndiceCampo).Temperatura, "0000")
                            Else
                                CampoRitorno += "<C>" & Format(Array_StepRicetta(IndiceCampo).Temperatura, "000")
                            End If
                        Else
                            ' An inactive step always stores temperature 0000.
                            CampoRitorno += "<C>" & "0000"
                        End If

                        ' F packs the step options as bits: Pulse 1 sets 1, Pulse 2 sets 8,
                        ' WaitTemp sets 2 and FunzioneNext sets 4. They are written in hex, so
                        ' Pulse 2 with WaitTemp and Next gives 8 Or 2 Or 4 = 14, written "E". The
                        ' loader reads the bits back with the same masks.
                        ValoreX = 0
                        Select Case Array_StepRicetta(IndiceCampo).Pulse
                            Case 1
                                ValoreX = ValoreX Or 1
                            Case 2
                                ValoreX = ValoreX Or 8
                        End Select
                        If Array_StepRicetta(IndiceCampo).WaitTemp = True Then
                            ValoreX = ValoreX Or 2
                        End If

                        If Array_StepRicetta(IndiceCampo).FunzioneNext = True Then
                            ValoreX = ValoreX Or 4
                        End If

                        CampoRitorno += "<F>" & Hex(ValoreX)

                    ElseIf Array_StepRicetta(IndiceCampo).FunzioniSpeciali = 1 Then
                        ' Special function 1 writes fixed values and F = "I", which the loader
                        ' recognises to set FunzioniSpeciali back to 1. A step with any other
                        ' nonzero value gets only its S and L fields.
                        CampoRitorno += "<V>" & Format(1, "00")
                        CampoRitorno += "<T>" & Format(0, "00000")
                        CampoRitorno += "<C>" & Format(-24, "000")
                        CampoRitorno += "<F>" & "I"

                    End If

                Case CAMPO_HEADER_INGREDIENTE
                    CampoRitorno = CAMPO_HEADER_INGREDIENTE
                    ' The referenced step is two digits and the quantity four digits: 250 gives
                    ' "<Q>0250".
                    CampoRitorno += "<X>" & Format(Array_StepIngredienti(IndiceCampo).StepRiferimento, "00")
                    CampoRitorno += "<M>" & (Microsoft.VisualBasic.Left(Array_StepIngredienti(IndiceCampo).Ingrediente & "__" & NomeFile, 52)).ToUpper
                    CampoRitorno += "<Q>" & Format(Array_StepIngredienti(IndiceCampo).Quantita, "0000")

                    ' The unit codes are 0 for none, 1 for "G", 2 for "N°" and 3 for "DL"; any
                    ' other value writes an empty unit. The loader maps them back by the first
                    ' letter only.
                    CampoAppo = ""
                    If Array_StepIngredienti(IndiceCampo).TipoMisura = 0 Then
                        CampoAppo = ""
                    End If
                    If Array_StepIngredienti(IndiceCampo).TipoMisura = 1 Then
                        CampoAppo = "G"
                    End If
                    If Array_StepIngredienti(IndiceCampo).TipoMisura = 2 Then
                        CampoAppo = "N°"
                    End If
                    If Array_StepIngredienti(IndiceCampo).TipoMisura = 3 Then
                        CampoAppo = "DL"
                    End If

                    CampoRitorno += "<D>" & (Microsoft.VisualBasic.Left(CampoAppo & "__" & NomeFile, 52)).ToUpper

            End Select

        Catch

            ' Each fallback line keeps the same field keys and widths as the normal branch, so
            ' readers that depend on field positions, such as CampoFile(1) for the step flag,
            ' still work.
            Select Case Selezione

                Case CAMPO_HEADER_FILE
                    CampoRitorno = CAMPO_HEADER_FILE
                    CampoRitorno += "<U>000"

                Case CAMPO_HEADER_RICETTA
                    CampoRitorno = CAMPO_HEADER_RICETTA & IndiceCampo.ToString
                    CampoRitorno += "<Y>" & (Microsoft.VisualBasic.Left(NomeNuovaRicetta & "__" & NomeFile, 52)).ToUpper
                    CampoRitorno += "<K>" & (Microsoft.VisualBasic.Left(DescrizioneNuovaRicetta & "__" & NomeFile, 52)).ToUpper
                    CampoRitorno += "<W>" & Format(IndiceGenerale_StepRicetta, "00")
                    CampoRitorno += "<Z>" & Format(IndiceGenerale_StepIngrediente, "00")
                    CampoRitorno += "<O>" & Format(IndiceGenerale_Operazioni, "00")

                Case CAMPO_HEADER_STEP
                    CampoRitorno = "<S>0"
                    CampoRitorno += "<L>" & (Microsoft.VisualBasic.Left("__" & NomeFile, 32)).ToUpper
                    CampoRitorno += "<V>" & "00"
                    CampoRitorno += "<T>" & "00000"
                    CampoRitorno += "<C>" & "0000"
                    CampoRitorno += "<F>" & "0"

                Case CAMPO_HEADER_INGREDIENTE
                    CampoRitorno = CAMPO_HEADER_INGREDIENTE
                    CampoRitorno += "<X>" & "00"
                    CampoRitorno += "<M>" & (Microsoft.VisualBasic.Left("__" & NomeFile, 52)).ToUpper
                    CampoRitorno += "<Q>" & "0000"
                    CampoRitorno += "<D>" & (Microsoft.VisualBasic.Left("__" & NomeFile, 52)).ToUpper

            End Select

        End Try

        ' The line has no terminator; the writers add vbCrLf to each line when they build the
        ' file.
        Return CampoRitorno

    End Function

    ''' <summary>
    ''' Adds the recipe held in the globals to the file on the chosen card. If the file is missing,
    ''' the folder is created, a header with count 1 is written and the recipe block follows.
    ''' Otherwise each line is copied, the header is rebuilt with the count plus 1, and the first R0
    ''' placeholder block is replaced by the new recipe; if none exists, the new block is appended
    ''' at the end. Returns True once the file is written, and errors are logged.
    ''' </summary>
    Public Function SD_card_SalvaNuovaRicetta(ByVal FileSave As String) As Boolean

        Dim ControlloFileOK As Boolean = False
        Dim DriveSelect As String
        Dim RecentiRicetteFolder As String
        Dim NuovaRicettaDaScrivere As Boolean
        Dim SaltaRicetta As Boolean

        Dim CampoFile() As String
        Dim i As Integer

        SaltaRicetta = False
        NuovaRicettaDaScrivere = True
        Dim PrimaRicettaVuota As Boolean = True


        Dim Riga_read As String
        Dim TextIn As StreamReader
        Dim MySaveArray As New ArrayList

        Try

            MySaveArray.Clear()

            ' False keeps the card chosen earlier in Drive_Card_Select instead of asking again.
            If SD_card_TabellaDrive_Removibili(False) = True Then

                DriveSelect = Drive_Card_Select

                AvvioFormAttesa()


                If File.Exists(DriveSelect & FileSave) = False Then

                    frmWork.ProgressBar1.Maximum = 4000
                    ' GetDirectoryName of "E:\USER\USER.XML" gives "E:\USER"; CreateDirectory does
                    ' not fail when the folder already exists.
                    RecentiRicetteFolder = Path.GetDirectoryName(DriveSelect & FileSave)
                    My.Computer.FileSystem.CreateDirectory(RecentiRicetteFolder)

                    IndiceGenerale_Ricette = 1


                    MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_FILE, 0))

                Else

                    IndiceGenerale_Ricette = 0
                    ' The maximum covers reading the file, writing about the same amount again,
                    ' plus 4000 for the new block of 41 lines.
                    frmWork.ProgressBar1.Maximum = CInt(FileLen(DriveSelect & FileSave) * 2 + 4000)

                    TextIn = New StreamReader(DriveSelect & FileSave, System.Text.Encoding.UTF8)

                    While TextIn.EndOfStream = False

                        Riga_read = TextIn.ReadLine()
                        frmWork.ProgressBar1.Value += Len(Riga_read)

                        Application.DoEvents()


                        ' Splitto l'intera riga
                        CampoFile = Split(Riga_read, "<")

                        Select Case Mid(Riga_read, 1, 3)

                            Case CAMPO_HEADER_FILE

                                ' Ciclo tutti i campi del file
                                For i = 1 To CampoFile.Length

                                    ' Controllo se è l'HEADER del  File
                                    If Mid(CampoFile(i - 1), 1, 2) = "U>" Then
                                        IndiceGenerale_Ricette = Val(Mid(CampoFile(i - 1), 3))
                                    End If

                                Next

                                ' The header is rebuilt from the incremented count: U>004 becomes
                                ' U>005.
                                IndiceGenerale_Ricette = IndiceGenerale_Ricette + 1
                                MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_FILE, 0))


                            Case CAMPO_HEADER_RICETTA

                                ' The default of 1 means an R line without an R field is treated
                                ' as a real recipe and kept.
                                Dim ID_Ricetta As Byte = 1

                                ' Ciclo tutti i campi del file
                                For i = 1 To CampoFile.Length

                                    If Mid(CampoFile(i - 1), 1, 2) = "R>" Then
                                        ID_Ricetta = Val(Mid(CampoFile(i - 1), 3))
                                    End If

                                Next ' campi ric


                                SaltaRicetta = False


                                If ID_Ricetta = 0 And PrimaRicettaVuota = True Then
                                    PrimaRicettaVuota = False
                                    SaltaRicetta = True
                                End If

                                If SaltaRicetta = False Then
                                    MySaveArray.Add(Riga_read)
                                Else

                                    ' This flag makes sure the new block is written once. If no
                                    ' placeholder was found it stays True, and the block is
                                    ' appended after the loop.
                                    If NuovaRicettaDaScrivere = True Then

                                        NuovaRicettaDaScrivere = False
                                        MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_RICETTA, 1))
                                        For i = 1 To 20
                                            MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_STEP, i - 1))
                                        Next
                                        For i = 1 To 20
                                            MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_INGREDIENTE, i - 1))
                                        Next

                                    End If

                                End If

                            Case Else

                                If SaltaRicetta = False Then
                                    MySaveArray.Add(Riga_read)
                                End If

                        End Select


                    End While

                    ' The reader is closed before the same path is overwritten below.
                    TextIn.Close()

                End If

                If NuovaRicettaDaScrivere = True Then
                    MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_RICETTA, 1))
                    For i = 1 To 20
                        MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_STEP, i - 1))
                    Next
                    For i = 1 To 20
                        MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_INGREDIENTE, i - 1))
                    Next

                End If

                ' The whole file is built as one string and written in one call; the late-bound
                ' ADODB.Stream with Charset UTF-8 writes it as UTF-8 text, which the UTF8
                ' StreamReader in the readers reads back.
                Dim FileContent As String = ""
                ' 2 is the ADO save option adSaveCreateOverWrite, so SaveToFile replaces the
                ' existing file.
                Dim ModeS As Byte = 2


                Dim MyStream_Body

                MyStream_Body = CreateObject("ADODB.Stream")
                MyStream_Body.Charset = "UTF-8"
                MyStream_Body.open()

                For i = 1 To MySaveArray.Count

                    frmWork.ProgressBar1.Value += Len(MySaveArray(i - 1))
                    ' Every line is uppercased and ends with CRLF, so names and units saved by
                    ' this method always come back in uppercase.
                    FileContent += UCase(MySaveArray.Item(i - 1)) + vbCrLf

                Next

                MyStream_Body.WriteText(FileContent)


                MyStream_Body.SaveToFile(DriveSelect & FileSave, ModeS)
                MyStream_Body.Close()

                MyStream_Body = Nothing


                ControlloFileOK = True

            Else
                Generic_Error_Message(Array_TabellaLingue(LinguaSelezionata, 87))
            End If


        Catch ex As Exception

            ' TextIn is Nothing when the failure happened before the file was opened, hence the
            ' check.
            If TextIn IsNot Nothing Then TextIn.Close()
            AggiornaFileLOG()
            SendErrorMessage()

        End Try

        ' Reached on success, on error and when no card is found, so the wait form does not stay
        ' open after this call.
        ChiudiFormAttesa()

        Return ControlloFileOK

    End Function




    Public Sub SD_card_LeggiRicetta_da_File(ByVal FileSave As String, ByVal NomeRicetta As String)
        Dim DriveSelect As String


        Dim TextIn As StreamReader
        Dim CampoFile() As String
        Dim i As Integer
        Dim IndiceStep As Integer
        Dim IndiceIngrediente As Integer
        Dim AltraRicetta As Boolean
        Dim Riga_read, CampoFile_Valore As String
        Dim NomeRicettaLetta As String
        Dim ValoreHEX As Integer
        Dim ValoreUnita As String

        Try

            ' PRIMA DI TUTTO RESETTO LE RICETTE IN MEMORIA E EVENTUALE LISTA PER GLI INGREDIENTI
            If SD_card_TabellaDrive_Removibili(False) = True Then

                ' SI HA UN'UNICA UNITA DISCO
                DriveSelect = Drive_Card_Select


                'carico ricetta
                AvvioFormAttesa()
                ' Tables are reset before the file check, so a missing file or a name that matches
                ' nothing leaves them empty rather than holding the previous recipe.
                ResetTabelleRicetta()

                If File.Exists(DriveSelect & FileSave) = True Then

                    frmWork.ProgressBar1.Maximum = CInt(FileLen(DriveSelect & FileSave) * 2)

                    TextIn = New StreamReader(DriveSelect & FileSave, System.Text.Encoding.UTF8)

                    While TextIn.EndOfStream = False

                        Riga_read = TextIn.ReadLine()
                        frmWork.ProgressBar1.Value += Len(Riga_read)
                        Application.DoEvents()


                        ' Splitto l'intera riga
                        CampoFile = Split(Riga_read, "<")

                        Select Case Mid(Riga_read, 1, 3)

                            Case CAMPO_HEADER_RICETTA

                                ' Ciclo tutti i campi del file
                                For i = 1 To CampoFile.Length

                                    If Mid(CampoFile(i - 1), 1, 2) = "Y>" Then
                                        ' Strips the key and padding, so "Y>PIZZA__###" gives
                                        ' "PIZZA".
                                        NomeRicettaLetta = Recupera_testo_da_file(CampoFile(i - 1))
                                    End If

                                    ' NomeRicettaLetta takes each recipe's name as the line is
                                    ' read, so the fields below are loaded only for the requested
                                    ' recipe, whose name alone goes to NomeNuovaRicetta. Y must come
                                    ' before K, W, Z and O on the line.
                                    If NomeRicettaLetta = NomeRicetta Then
                                        NomeNuovaRicetta = NomeRicettaLetta

                                        If Mid(CampoFile(i - 1), 1, 2) = "K>" Then
                                            DescrizioneNuovaRicetta = Recupera_testo_da_file(CampoFile(i - 1))
                                        End If

                                        If Mid(CampoFile(i - 1), 1, 2) = "W>" Then
                                            IndiceGenerale_StepRicetta = Recupera_valore_da_file(CampoFile(i - 1))
                                        End If

                                        If Mid(CampoFile(i - 1), 1, 2) = "Z>" Then
                                            IndiceGenerale_StepIngrediente = Recupera_valore_da_file(CampoFile(i - 1))
                                        End If

                                        If Mid(CampoFile(i - 1), 1, 2) = "O>" Then
                                            IndiceGenerale_Operazioni = Recupera_valore_da_file(CampoFile(i - 1))
                                        End If

                                    End If

                                Next


                                ' Counters restart on each R line, so the matching recipe's steps
                                ' and ingredients always begin at slot 0.
                                IndiceStep = 0
                                IndiceIngrediente = 0

                                If NomeRicettaLetta <> NomeRicetta Then
                                    AltraRicetta = True
                                Else
                                    AltraRicetta = False
                                End If

                            Case CAMPO_HEADER_STEP

                                ' Ciclo tutti i campi del file
                                If AltraRicetta = False Then


                                    ' CampoFile(1) is the "S>1" or "S>0" field because
                                    ' CampoFile(0) is the empty text before the leading "<".
                                    ' Inactive steps are skipped, so active steps are packed:
                                    ' flags 1, 0, 1 fill slots 0 and 1.
                                    If Recupera_valore_da_file(CampoFile(1)) <> 0 Then

                                        IndiceStep = IndiceStep + 1
                                        Array_StepRicetta(IndiceStep - 1).StepATTIVO = True

                                        For i = 1 To CampoFile.Length

                                            If Mid(CampoFile(i - 1), 1, 2) = "L>" Then
                                                Array_StepRicetta(IndiceStep - 1).Utensile = Recupera_testo_da_file(CampoFile(i - 1))
                                            End If

                                            If Mid(CampoFile(i - 1), 1, 2) = "V>" Then
                                                Array_StepRicetta(IndiceStep - 1).Velocita = Recupera_valore_da_file(CampoFile(i - 1))
                                            End If

                                            If Mid(CampoFile(i - 1), 1, 2) = "T>" Then
                                                ' The stored seconds become a time of day; see
                                                ' Recupera_TempoOrario_da_file.
                                                Array_StepRicetta(IndiceStep - 1).Tempo = Recupera_TempoOrario_da_file(CampoFile(i - 1))
                                            End If

                                            If Mid(CampoFile(i - 1), 1, 2) = "C>" Then
                                                Array_StepRicetta(IndiceStep - 1).Temperatura = Recupera_Temperatura_da_file(CampoFile(i - 1))
                                            End If

                                            If Mid(CampoFile(i - 1), 1, 2) = "F>" Then
                                                CampoFile_Valore = Recupera_testo_da_file(CampoFile(i - 1))

                                                ' "I" marks special function 1; any other value is
                                                ' read as the hex bit set written by the converter.
                                                If CampoFile_Valore = "I" Then
                                                    Array_StepRicetta(IndiceStep - 1).FunzioniSpeciali = 1
                                                Else
                                                    Array_StepRicetta(IndiceStep - 1).FunzioniSpeciali = 0
                                                    ' With "&H" in front, Val reads the text as hex: "E"
                                                    ' gives 14, which sets Pulse 2, WaitTemp and
                                                    ' FunzioneNext. If both bit 1 and bit 8 are set,
                                                    ' Pulse ends at 2 because that test runs later.
                                                    ' Flags are only set here, never cleared, so the
                                                    ' reset above supplies the False values.
                                                    ValoreHEX = Val("&H" & Recupera_testo_da_file(CampoFile(i - 1)) & "&")

                                                    If (ValoreHEX And 1) <> 0 Then
                                                        Array_StepRicetta(IndiceStep - 1).Pulse = 1
                                                    End If
                                                    If (ValoreHEX And 8) <> 0 Then
                                                        Array_StepRicetta(IndiceStep - 1).Pulse = 2
                                                    End If

                                                    If (ValoreHEX And 2) <> 0 Then
                                                        Array_StepRicetta(IndiceStep - 1).WaitTemp = True
                                                    End If

                                                    If (ValoreHEX And 4) <> 0 Then
                                                        Array_StepRicetta(IndiceStep - 1).FunzioneNext = True
                                                    End If


                                                End If
                                            End If

                                        Next

                                    End If

                                End If

                            Case CAMPO_HEADER_INGREDIENTE

                                If AltraRicetta = False Then
                                    ' Every ingredient line of the recipe takes the next slot,
                                    ' unlike steps, which are filtered by their S flag.
                                    IndiceIngrediente = IndiceIngrediente + 1
                                    For i = 1 To CampoFile.Length

                                        If Mid(CampoFile(i - 1), 1, 2) = "X>" Then
                                            Array_StepIngredienti(IndiceIngrediente - 1).StepRiferimento = Recupera_valore_da_file(CampoFile(i - 1))
                                        End If

                                        If Mid(CampoFile(i - 1), 1, 2) = "M>" Then
                                            Array_StepIngredienti(IndiceIngrediente - 1).Ingrediente = Recupera_testo_da_file(CampoFile(i - 1))
                                        End If

                                        If Mid(CampoFile(i - 1), 1, 2) = "Q>" Then
                                            Array_StepIngredienti(IndiceIngrediente - 1).Quantita = Recupera_valore_da_file(CampoFile(i - 1))
                                        End If

                                        If Mid(CampoFile(i - 1), 1, 2) = "D>" Then


                                            ' The unit maps back by its first letter: "G" gives 1,
                                            ' "N°" gives 2, "DL" gives 3, and anything else,
                                            ' including an empty or padding-only value, leaves 0.
                                            ValoreUnita = Recupera_testo_da_file(CampoFile(i - 1))
                                            Array_StepIngredienti(IndiceIngrediente - 1).TipoMisura = 0

                                            If Mid(ValoreUnita, 1, 1) = "_" Then
                                                Array_StepIngredienti(IndiceIngrediente - 1).TipoMisura = 0
                                            End If
                                            If Mid(ValoreUnita, 1, 1) = " " Then
                                                Array_StepIngredienti(IndiceIngrediente - 1).TipoMisura = 0
                                            End If


                                            If Mid(ValoreUnita, 1, 1) = "G" Then
                                                Array_StepIngredienti(IndiceIngrediente - 1).TipoMisura = 1
                                            End If


                                            If Mid(ValoreUnita, 1, 1) = "N" Then
                                                Array_StepIngredienti(IndiceIngrediente - 1).TipoMisura = 2
                                            End If

                                            If Mid(ValoreUnita, 1, 1) = "D" Then
                                                Array_StepIngredienti(IndiceIngrediente - 1).TipoMisura = 3
                                            End If

                                        End If

                                    Next

                                End If

                        End Select


                    End While

                    TextIn.Close()
                Else
                    ' Message 88 is shown when the card is present but the file is missing.
                    Generic_Error_Message(Array_TabellaLingue(LinguaSelezionata, 88))
                End If

            Else
                Generic_Error_Message(Array_TabellaLingue(LinguaSelezionata, 87))
            End If


        Catch ex As Exception
            If TextIn IsNot Nothing Then TextIn.Close()
            AggiornaFileLOG()
            SendErrorMessage()
        End Try

        ChiudiFormAttesa()

    End Sub

#End Region

#Region "SD CARD - Cancella Ricetta"

    ''' <summary>
    ''' Names to remove, filled by the caller and compared with the names read from the Y fields.
    ''' </summary>
    Public Array_NomiRicetteDaCancellare As New ArrayList

    ''' <summary>
    ''' Rewrites the file without the recipes named in Array_NomiRicetteDaCancellare, and also drops
    ''' R0 placeholders and recipes without a name. The header count is lowered by the number of
    ''' listed names. An empty list returns True without touching the file, and a missing file also
    ''' gives True.
    ''' </summary>
    Public Function SD_card_CancellaRicette_Esistenti(ByVal FileSave As String) As Boolean

        Dim ControlloFileOK As Boolean = False
        Dim DriveSelect As String
        Dim SaltaRicetta As Boolean

        Dim CampoFile() As String
        Dim i, ii As Integer

        Dim CampoFile_Valore As String

        SaltaRicetta = False

        Dim NomeRicetta As String


        Dim Riga_read As String
        Dim TextIn As StreamReader
        Dim MySaveArray As New ArrayList

        Try


            If Array_NomiRicetteDaCancellare.Count <= 0 Then

                ' non ho niente da cancellare
                ControlloFileOK = True
                ' Returns before any drive lookup or wait form, so nothing is opened that would
                ' need closing.
                Return ControlloFileOK

            End If

            MySaveArray.Clear()

            If SD_card_TabellaDrive_Removibili(False) = True Then

                DriveSelect = Drive_Card_Select

                AvvioFormAttesa()

                If File.Exists(DriveSelect & FileSave) = True Then

                    IndiceGenerale_Ricette = 0
                    frmWork.ProgressBar1.Maximum = CInt(FileLen(DriveSelect & FileSave) * 2 + 4000)

                    TextIn = New StreamReader(DriveSelect & FileSave, System.Text.Encoding.UTF8)


                    While TextIn.EndOfStream = False

                        Riga_read = TextIn.ReadLine()
                        frmWork.ProgressBar1.Value += Len(Riga_read)

                        Application.DoEvents()


                        ' Splitto l'intera riga
                        CampoFile = Split(Riga_read, "<")

                        Select Case Mid(Riga_read, 1, 3)

                            Case CAMPO_HEADER_FILE

                                ' Ciclo tutti i campi del file
                                For i = 1 To CampoFile.Length

                                    ' Controllo se è l'HEADER del  File
                                    If Mid(CampoFile(i - 1), 1, 2) = "U>" Then
                                        IndiceGenerale_Ricette = Val(Mid(CampoFile(i - 1), 3))
                                    End If

                                Next

                                ' The count drops by the size of the list, whether or not every
                                ' name was found: U>010 with two names becomes U>008.
                                IndiceGenerale_Ricette = IndiceGenerale_Ricette - Array_NomiRicetteDaCancellare.Count
                                MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_FILE, 0))


                            Case CAMPO_HEADER_RICETTA

                                ' The default of 1 keeps an R line without an R field unless its
                                ' name is empty or listed.
                                Dim ID_Ricetta As Byte = 1

                                ' Ciclo tutti i campi del file
                                SaltaRicetta = False
                                NomeRicetta = ""

                                For i = 1 To CampoFile.Length

                                    If Mid(CampoFile(i - 1), 1, 2) = "R>" Then
                                        ID_Ricetta = Val(Mid(CampoFile(i - 1), 3))
                                    End If

                                    If Mid(CampoFile(i - 1), 1, 2) = "Y>" Then
                                        CampoFile_Valore = Mid(CampoFile(i - 1), 3)
                                        ' The name is the text before the first "__" of the Y
                                        ' value, the same rule used when names are listed.
                                        NomeRicetta = Mid(CampoFile_Valore, 1, InStr(1, CampoFile_Valore, "__") - 1)
                                    End If

                                Next ' campi ric


                                ' R0 placeholders and recipes without a name are dropped along
                                ' with the matched names. SaltaRicetta stays set until the next R
                                ' line, so their step and ingredient lines are skipped as well.
                                If ID_Ricetta = 0 Then
                                    SaltaRicetta = True
                                End If

                                If NomeRicetta = "" Then
                                    SaltaRicetta = True
                                End If

                                ' The first match is enough to drop the block, so the search stops
                                ' there.
                                For ii = 1 To Array_NomiRicetteDaCancellare.Count
                                    If NomeRicetta = Array_NomiRicetteDaCancellare.Item(ii - 1) Then
                                        SaltaRicetta = True
                                        Exit For
                                    End If
                                Next


                                If SaltaRicetta = False Then
                                    MySaveArray.Add(Riga_read)
                                End If

                            Case Else

                                If SaltaRicetta = False Then
                                    MySaveArray.Add(Riga_read)
                                End If

                        End Select


                    End While

                    TextIn.Close()


                    Dim FileContent As String = ""
                    Dim ModeS As Byte = 2



                    Dim MyStream_Body

                    MyStream_Body = CreateObject("ADODB.Stream")
                    MyStream_Body.Charset = "UTF-8"
                    MyStream_Body.open()

                    For i = 1 To MySaveArray.Count

                        frmWork.ProgressBar1.Value += Len(MySaveArray(i - 1))
                        FileContent += UCase(MySaveArray.Item(i - 1)) + vbCrLf

                    Next

                    MyStream_Body.WriteText(FileContent)

                    MyStream_Body.SaveToFile(DriveSelect & FileSave, ModeS)
                    MyStream_Body.Close()

                    MyStream_Body = Nothing



                End If

                ' Also set when the file does not exist, since there is then nothing to delete.
                ControlloFileOK = True

            Else
                Generic_Error_Message(Array_TabellaLingue(LinguaSelezionata, 87))
            End If


        Catch ex As Exception

            If TextIn IsNot Nothing Then TextIn.Close()

            AggiornaFileLOG()
            SendErrorMessage()

        End Try


        ChiudiFormAttesa()

        Return ControlloFileOK

    End Function

#End Region

#Region "SD CARD - Salva Ricetta Esistente"



    ''' <summary>
    ''' Replaces the recipe named NomeRicettaDaModificare with a block built from the globals, at
    ''' the same position in the file. If the file is missing, the work goes to
    ''' SD_card_SalvaNuovaRicetta, which then creates it. The header is rebuilt with the count
    ''' unchanged, and R0 and unnamed recipes are dropped, as in the delete routine. If no name
    ''' matches, the other recipes are rewritten and no new block is added.
    ''' </summary>
    Public Function SD_card_SalvaRicettaEsistente(ByVal FileSave As String) As Boolean

        Dim ControlloFileOK As Boolean = False
        Dim DriveSelect As String
        Dim SaltaRicetta As Boolean

        Dim CampoFile() As String
        Dim i As Integer

        Dim CampoFile_Valore As String

        SaltaRicetta = False
        Dim RicettaDaModificareOK As Boolean = False


        Dim NomeRicetta, Riga_read As String
        Dim TextIn As StreamReader
        Dim MySaveArray As New ArrayList

        Try

            MySaveArray.Clear()

            If SD_card_TabellaDrive_Removibili(False) = True Then

                DriveSelect = Drive_Card_Select


                AvvioFormAttesa()


                If File.Exists(DriveSelect & FileSave) = False Then


                    ' The nested call opens and closes the wait form itself, and its result
                    ' becomes this method's result.
                    ControlloFileOK = SD_card_SalvaNuovaRicetta(FileSave)

                Else

                    IndiceGenerale_Ricette = 0
                    frmWork.ProgressBar1.Maximum = CInt(FileLen(DriveSelect & FileSave) * 2 + 4000)

                    TextIn = New StreamReader(DriveSelect & FileSave, System.Text.Encoding.UTF8)


                    While TextIn.EndOfStream = False

                        Riga_read = TextIn.ReadLine()
                        frmWork.ProgressBar1.Value += Len(Riga_read)

                        Application.DoEvents()


                        ' Splitto l'intera riga
                        CampoFile = Split(Riga_read, "<")

                        Select Case Mid(Riga_read, 1, 3)

                            Case CAMPO_HEADER_FILE

                                ' Ciclo tutti i campi del file
                                For i = 1 To CampoFile.Length

                                    ' Controllo se è l'HEADER del  File
                                    If Mid(CampoFile(i - 1), 1, 2) = "U>" Then
                                        IndiceGenerale_Ricette = Val(Mid(CampoFile(i - 1), 3))
                                    End If

                                Next

                                ' The count read from U is written back unchanged, since a replace
                                ' keeps the same number of recipes.
                                MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_FILE, 0))


                            Case CAMPO_HEADER_RICETTA

                                Dim ID_Ricetta As Byte = 1
                                SaltaRicetta = False
                                NomeRicetta = ""
                                RicettaDaModificareOK = False

                                ' Ciclo tutti i campi del file
                                For i = 1 To CampoFile.Length

                                    If Mid(CampoFile(i - 1), 1, 2) = "R>" Then
                                        ID_Ricetta = Val(Mid(CampoFile(i - 1), 3))
                                    End If

                                    If Mid(CampoFile(i - 1), 1, 2) = "Y>" Then
                                        CampoFile_Valore = Mid(CampoFile(i - 1), 3)
                                        NomeRicetta = Mid(CampoFile_Valore, 1, InStr(1, CampoFile_Valore, "__") - 1)
                                    End If


                                Next ' campi ric


                                If ID_Ricetta = 0 Then
                                    SaltaRicetta = True
                                End If

                                If NomeRicetta = "" Then
                                    SaltaRicetta = True
                                End If

                                ' The old recipe's lines are skipped and the new block is inserted
                                ' right after, so the edited recipe keeps its place; its new R
                                ' line carries id 1.
                                If NomeRicetta = NomeRicettaDaModificare Then
                                    RicettaDaModificareOK = True
                                    SaltaRicetta = True
                                End If

                                If SaltaRicetta = False Then
                                    MySaveArray.Add(Riga_read)
                                End If

                                ' Every R line with the matching name gets a new block, and the
                                ' flag is cleared at once so the next recipe is not affected.
                                If RicettaDaModificareOK = True Then
                                    RicettaDaModificareOK = False
                                    MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_RICETTA, 1))
                                    For i = 1 To 20
                                        MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_STEP, i - 1))
                                    Next
                                    For i = 1 To 20
                                        MySaveArray.Add(SD_card_Converti_CampoRicetta(CAMPO_HEADER_INGREDIENTE, i - 1))
                                    Next

                                End If

                            Case Else

                                If SaltaRicetta = False Then
                                    MySaveArray.Add(Riga_read)
                                End If

                        End Select


                    End While

                    TextIn.Close()


                    Dim FileContent As String = ""
                    Dim ModeS As Byte = 2


                    Dim MyStream_Body

                    MyStream_Body = CreateObject("ADODB.Stream")
                    MyStream_Body.Charset = "UTF-8"
                    MyStream_Body.open()

                    For i = 1 To MySaveArray.Count

                        frmWork.ProgressBar1.Value += Len(MySaveArray(i - 1))
                        FileContent += UCase(MySaveArray.Item(i - 1)) + vbCrLf

                    Next

                    MyStream_Body.WriteText(FileContent)

                    MyStream_Body.SaveToFile(DriveSelect & FileSave, ModeS)
                    MyStream_Body.Close()

                    MyStream_Body = Nothing


                    ControlloFileOK = True

                End If

            Else
                Generic_Error_Message(Array_TabellaLingue(LinguaSelezionata, 87))
            End If


        Catch ex As Exception

            If TextIn IsNot Nothing Then TextIn.Close()
            AggiornaFileLOG()
            SendErrorMessage()

        End Try

        ChiudiFormAttesa()

        Return ControlloFileOK

    End Function

#End Region

#Region "SD card - Trasforma"

    ''' <summary>
    ''' Drops the two-character key and returns the text before the first "__", or the whole rest
    ''' when there is no "__": "L&gt;WHISK__####" gives "WHISK", and "F&gt;E" gives "E".
    ''' </summary>
    Public Function Recupera_testo_da_file(ByVal Valore As String) As String
        Dim CampoValore As String = ""
        Dim MyCampo As String

        MyCampo = Mid(Valore, 3)

        If InStr(1, MyCampo, "__") > 0 Then
            CampoValore = Mid(MyCampo, 1, InStr(1, MyCampo, "__") - 1)
        Else
            CampoValore = MyCampo
        End If


        Return CampoValore

    End Function

    ''' <summary>
    ''' Val reads digits after the key and stops at the first character that is not a number:
    ''' "V&gt;05" gives 5, and "T&gt;NULL_" gives 0.
    ''' </summary>
    Public Function Recupera_valore_da_file(ByVal Valore As String) As Integer

        Dim CampoValore As Integer = 0

        CampoValore = Val(Mid(Valore, 3))

        Return CampoValore

    End Function


    ''' <summary>
    ''' Turns stored seconds back into a time on today's date: "T&gt;03723" gives 1 hour, 2 minutes
    ''' and 3 seconds, so today at 01:02:03. NULL_ returns the fixed date value that the converter
    ''' writes as NULL_.
    ''' </summary>
    Public Function Recupera_TempoOrario_da_file(ByVal Valore As String) As Date

        Dim CampoValore As Date = "01/01/2010 00:00:00"
        Dim Secondi As Long
        Dim Ore, Minuti As Byte

        Secondi = Val(Mid(Valore, 3))


        If Mid(Valore, 3) = "NULL_" Then
            CampoValore = "01/01/2010 00:00:00"
            Return CampoValore
        End If


        ' Calcolo ore
        Ore = Secondi \ 3600

        Secondi = Secondi - (Ore * 3600)


        ' Calcolo minuti
        Minuti = Secondi \ 60

        Secondi = Secondi - (Minuti * 60)


        ' The Date is built from a string in the current culture; only its time part matters when
        ' Converti_tempo_To_Secondi turns it back into seconds on save.
        CampoValore = Now.Date & " " & Format(Ore, "00") & ":" & Format(Minuti, "00") & ":" & Format(Secondi, "00")


        Return CampoValore

    End Function

    ''' <summary>
    ''' "-300" maps back to 255; anything else goes through Val, so "C&gt;0090" gives 90 and
    ''' "C&gt;-024" gives -24.
    ''' </summary>
    Public Function Recupera_Temperatura_da_file(ByVal Valore As String) As Integer

        Dim CampoValore As Integer = 255
        Dim CampoAppo As String

        CampoAppo = Mid(Valore, 3)

        If CampoAppo = "-300" Then
            CampoValore = 255
        Else
            CampoValore = Val(CampoAppo)

        End If

        Return CampoValore

    End Function


#End Region

End Module
