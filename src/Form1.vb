''' <summary>
''' Drives a recipe editor whose recipes DriverFile_SD_Card loads and saves. The user creates,
''' modifies or deletes recipes by moving through GroupBox screens, and FinestraSelezionata shows
''' them one at a time. What each button does depends on shared state: StatoEsecuzioneProgramma and
''' OperazioneModificaRicetta, the 20-slot step and ingredient arrays with their IndiceGenerale_
''' counters and IndiceModifica_ cursors, and the language table Array_TabellaLingue. The image
''' buttons act on whichever screen is visible: PictureBox8 confirms and stores it, PictureBox1
''' backs out, and PictureBox6 and PictureBox3 step forward and back through lists, steps or
''' ingredients. A mode starts from btn_Memorizza, btn_Modifica or btn_Cancella, which load the
''' recipe names, reset the tables and set the state before the first screen appears.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Selezionato is the language (0-8) and the first index of Array_TabellaLingue. Index 0 and
    ''' unknown values select the invariant culture, which uses the neutral resources.
    ''' </summary>
    Sub ChangeLanguage(ByVal Selezionato As Integer)
        Dim MyCulture As String = ""

        Select Case Selezionato
            Case 0
                MyCulture = ""
            Case 1
                MyCulture = "en-gb"
            Case 2
                MyCulture = "fr-fr"
            Case 3
                MyCulture = "de-de"
            Case 4
                MyCulture = "nl-nl"
            Case 5
                MyCulture = "nb-NO"
            Case 6
                MyCulture = "es-ES"
            Case 7
                MyCulture = "tr-TR"
            Case 8
                MyCulture = "pt"
            Case Else
                MyCulture = ""
        End Select

        ' Both cultures are switched: CurrentCulture governs number and date formatting, and
        ' CurrentUICulture governs resource lookup for anything read later on this thread.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(MyCulture)
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(MyCulture)

        ' Resources are reapplied by control name to each top-level control, and one level deeper
        ' only inside controls whose runtime type name is exactly GroupBox; controls nested
        ' further, or inside other containers, keep their current values. ApplyResources sets
        ' every localized property stored under that name, not only Text.
        For Each ctrl As Control In Me.Controls
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
            If ctrl.GetType.Name = "GroupBox" Then
                resources.ApplyResources(ctrl, ctrl.Name, New Globalization.CultureInfo(MyCulture))
                For Each subctrl As Control In ctrl.Controls
                    resources.ApplyResources(subctrl, subctrl.Name, New Globalization.CultureInfo(MyCulture))
                Next
            Else
                resources.ApplyResources(ctrl, ctrl.Name, New Globalization.CultureInfo(MyCulture))
            End If
        Next

        ' The tool list comes from the language table rather than the form resources, so it is
        ' rebuilt here: a blank item at index 0, then table entries 18 to 22, then entry 38.
        ' Example: i = 3 adds entry 21 at list index 4. Clearing also drops any current selection.
        Step_Utensile.Items.Clear()
        Step_Utensile.Items.Add("")
        For i = 0 To 5
            Select Case i
                Case 0 To 4
                    Step_Utensile.Items.Add(Array_TabellaLingue(Selezionato, (18 + i)))
                Case 5
                    Step_Utensile.Items.Add(Array_TabellaLingue(Selezionato, 38))
            End Select
        Next

        ' Seven modify actions are taken from table entries 31 to 37, and their list positions 0
        ' to 6 are the cases Gestione_SceltaModifica dispatches on, so their order must stay in
        ' step with that method.
        ListSelMod.Items.Clear()
        For i = 0 To 6
            ListSelMod.Items.Add(Array_TabellaLingue(Selezionato, (31 + i)))
        Next
    End Sub

    ''' <summary>
    ''' Shows one screen: every listed group is hidden, the counter-driven buttons are enabled or
    ''' disabled, and the chosen group is placed between PictureBox12 and TastiBox. It reads
    ''' StatoEsecuzioneProgramma for the headers, so callers set the state first. It also checks the
    ''' counters before they change, so the callers here that add a step or ingredient call it first
    ''' and increment afterwards.
    ''' </summary>
    Private Sub FinestraSelezionata(ByVal MyGruppo As GroupBox)
        GroupBox_Principale.Visible = False
        GroupBox_Mem1.Visible = False
        GroupBox_Mem2.Visible = False
        GroupBox_Mem3.Visible = False
        GroupBox_Mem4.Visible = False
        GroupBox_Canc1.Visible = False
        GroupBox_Modify1.Visible = False
        GroupBox_Modify2.Visible = False


        '-----------------------------------------------------
        'Se non ci sono rimaste ricette da memorizzare
        'Disabilito il pulsante "Memorizza"
        '-----------------------------------------------------
        If (IndiceGenerale_Ricette >= 999) Then
            btn_Memorizza.Enabled = False
        Else
            btn_Memorizza.Enabled = True
        End If

        '-----------------------------------------------------
        'Se non ci sono rimasti steps da memorizzare
        'Disabilito il pulsante "Nuovo Step"
        '-----------------------------------------------------
        If (IndiceGenerale_StepRicetta >= 20) Then
            btn_NewStep.Enabled = False
        Else
            btn_NewStep.Enabled = True
        End If

        '-----------------------------------------------------
        'Se non ci sono rimasti ingredienti da memorizzare
        'Disabilito il pulsante "Nuovo Ingrediente"
        '-----------------------------------------------------
        If (IndiceGenerale_StepIngrediente >= 20) Then
            btn_NewIngrediente.Enabled = False
        Else
            btn_NewIngrediente.Enabled = True
        End If

        ' The group starts one fifth of PictureBox12's height below it and ends at TastiBox's top.
        ' Example: PictureBox12 Top 10 and Height 50 with TastiBox Top 400 give Top 70 and Height
        ' 330.
        MyGruppo.Top = PictureBox12.Top + PictureBox12.Height + PictureBox12.Height * 1 / 5
        MyGruppo.Left = TastiBox.Left
        MyGruppo.Width = TastiBox.Width
        MyGruppo.Height = TastiBox.Top - MyGruppo.Top
        MyGruppo.Visible = True
        MyGruppo.Enabled = True

        ' Headers are written only in MEMORIZZAZIONE and MODIFICA; in any other state they keep
        ' whatever text they had before.
        Select Case StatoEsecuzioneProgramma
            Case EnumEsecuzioneProgramma.MEMORIZZAZIONE
                lbl_Header_TitoloRicetta.Text = Array_TabellaLingue(LinguaSelezionata, 1)
                lbl_NameNewOP.Text = Array_TabellaLingue(LinguaSelezionata, 1)

            Case EnumEsecuzioneProgramma.MODIFICA
                lbl_Header_TitoloRicetta.Text = Array_TabellaLingue(LinguaSelezionata, 2)
                lbl_NameNewOP.Text = Array_TabellaLingue(LinguaSelezionata, 2)
        End Select

        'Codice collegato allo stato che deve essere riportato a false subito dopo la visualizzazione.

        If GroupBox_Principale.Visible Then
            ' This is the only place in this form where the state goes back to ATTESA, so reaching
            ' the main screen is what makes the form closable again and turns PictureBox1 into a
            ' plain return.
            StatoEsecuzioneProgramma = EnumEsecuzioneProgramma.ATTESA
        End If

        If GroupBox_Mem1.Visible Then
            ' Focus goes to the first input of the screen just shown; the group is already visible
            ' at this point, which Focus needs in order to take effect.
            TextBox1.Focus()
        End If

        If GroupBox_Mem2.Visible Then
            ComboBox_Velocita.Focus()
        End If

        If GroupBox_Mem3.Visible Then
            Step_Ingrediente.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Clears the step screen for a new step. Every caller here passes the same value for Indice
    ''' and MaxIndice, because new steps are always appended, so the header reads like entry 1
    ''' followed by " - STEP 4/4".
    ''' </summary>
    Private Sub ResetSchermata_StepRicetta(ByVal Indice As Integer, ByVal MaxIndice As Integer)

        If StatoEsecuzioneProgramma = EnumEsecuzioneProgramma.MEMORIZZAZIONE Then
            lbl_HeaderRicetta.Text = Array_TabellaLingue(LinguaSelezionata, 1) & " - STEP " & Indice.ToString & "/" & MaxIndice.ToString
        Else
            If StatoEsecuzioneProgramma = EnumEsecuzioneProgramma.MODIFICA Then
                If OperazioneModificaRicetta = EnumModificaRicetta.NUOVO_STEP Then
                    lbl_HeaderRicetta.Text = Array_TabellaLingue(LinguaSelezionata, 2) & " - STEP " & Indice.ToString & "/" & MaxIndice.ToString
                End If
            End If
        End If
        ' Speed index 1, not 0: index 0 is the pulse speed, which
        ' ComboBox_Velocita_SelectedIndexChanged refuses while the temperature box is unchecked,
        ' as it is just below.
        ComboBox_Velocita.SelectedIndex = 1
        ' Midnight of today stands for no time; ENTER on this screen asks for confirmation while
        ' the time is still midnight or its box is unchecked.
        Step_Tempo.Value = Now.Date & " 00:00:00"
        Step_SetTemperatura.Value = Step_SetTemperatura.Minimum
        ' No tool is selected (-1), so ENTER refuses the screen with message 80 until one is
        ' chosen, even the blank item at index 0.
        Step_Utensile.SelectedIndex = -1

        Step_SetTemperatura.Enabled = False
        Step_Tempo.Enabled = False
        CheckState_Temp.CheckState = CheckState.Unchecked
        CheckState_Time.CheckState = CheckState.Unchecked

        Combo_PULSE.SelectedIndex = 0

        CheckState_WaitTemp.CheckState = CheckState.Unchecked
        CheckState_NEXT.CheckState = CheckState.Unchecked
        ' When this changes the index, ComboBox_Special_SelectedIndexChanged runs its default
        ' branch and re-enables speed, pulse and the check boxes that a previously shown special
        ' step may have locked.
        ComboBox_Special.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Loads step Indice (1-based, stored in slot Indice - 1) into the step screen for modifying or
    ''' deleting, and turns the stored markers back into unchecked boxes. MaxIndice only feeds the
    ''' header.
    ''' </summary>
    Private Sub LeggiSchermata_StepRicetta(ByVal Indice As Integer, ByVal MaxIndice As Integer)
        If OperazioneModificaRicetta = EnumModificaRicetta.ELIMINA_STEP Then
            lbl_HeaderRicetta.Text = Array_TabellaLingue(LinguaSelezionata, 3) & " - STEP " & Indice.ToString & "/" & MaxIndice.ToString
        Else
            lbl_HeaderRicetta.Text = Array_TabellaLingue(LinguaSelezionata, 2) & " - STEP " & Indice.ToString & "/" & MaxIndice.ToString
        End If
        ' Going through -1 forces a change event even when the index was already 0, so the default
        ' branch unlocks every control before values are loaded. A special step sets index 1 at
        ' the end, which clears and locks them again.
        ComboBox_Special.SelectedIndex = -1
        ComboBox_Special.SelectedIndex = 0

        ' A stored 255 reads as no temperature. Any other value is clamped into the control's
        ' range; example: with Minimum -24, a stored -30 is shown as -24.
        If Array_StepRicetta(Indice - 1).Temperatura = 255 Then
            CheckState_Temp.CheckState = CheckState.Unchecked
            Step_SetTemperatura.Enabled = False
            Step_SetTemperatura.Value = Step_SetTemperatura.Minimum
        Else
            CheckState_Temp.CheckState = CheckState.Checked
            Step_SetTemperatura.Enabled = True
            If Array_StepRicetta(Indice - 1).Temperatura < Step_SetTemperatura.Minimum Then
                Step_SetTemperatura.Value = Step_SetTemperatura.Minimum
            Else
                If Array_StepRicetta(Indice - 1).Temperatura > Step_SetTemperatura.Maximum Then
                    Step_SetTemperatura.Value = Step_SetTemperatura.Maximum
                Else

                    Step_SetTemperatura.Value = Array_StepRicetta(Indice - 1).Temperatura
                End If
            End If
        End If

        ' After the temperature box, because speed 0 (PULSE SPEED) is refused while it is unchecked.
        ComboBox_Velocita.SelectedIndex = Array_StepRicetta(Indice - 1).Velocita

        ' The fixed timestamp string compared here marks a step without time; such a step shows
        ' midnight of today with its box unchecked and the time input disabled.
        If Array_StepRicetta(Indice - 1).Tempo = "01/01/2010 00:00:00" Then
            Step_Tempo.Value = Now.Date & " 00:00:00"
            Step_Tempo.Enabled = False
            CheckState_Time.CheckState = CheckState.Unchecked
        Else
            Step_Tempo.Value = Array_StepRicetta(Indice - 1).Tempo
            Step_Tempo.Enabled = True
            CheckState_Time.CheckState = CheckState.Checked
        End If

        ' A stored tool that is not in the list, such as one saved in another language, has no
        ' index there, so reading it throws and the first real tool is shown (index 1, after the
        ' blank item).
        Try
            Step_Utensile.SelectedItem = Step_Utensile.Items(Step_Utensile.Items.IndexOf(Array_StepRicetta(Indice - 1).Utensile))
        Catch ex As Exception
            Step_Utensile.SelectedIndex = 1
        End Try

        Combo_PULSE.SelectedIndex = Array_StepRicetta(Indice - 1).Pulse

        ' Each box is unchecked before the stored flag is applied, so a tick left from the
        ' previously shown step cannot carry over.
        CheckState_WaitTemp.CheckState = CheckState.Unchecked
        If Array_StepRicetta(Indice - 1).WaitTemp Then
            CheckState_WaitTemp.CheckState = CheckState.Checked
        End If

        CheckState_NEXT.CheckState = CheckState.Unchecked
        If Array_StepRicetta(Indice - 1).FunzioneNext Then
            CheckState_NEXT.CheckState = CheckState.Checked
        End If

        ' Only FunzioniSpeciali = 1 selects the special entry; any other value leaves index 0 from
        ' the forced reset above.
        If Array_StepRicetta(Indice - 1).FunzioniSpeciali = 1 Then
            ComboBox_Special.SelectedIndex = 1
        End If

    End Sub

    ''' <summary>
    ''' Loads ingredient Indice (slot Indice - 1), with a header giving its position among
    ''' MaxIngrediente and the step it is attached to. Example: the third of five ingredients,
    ''' attached to step 2, shows entry 5 then " 3/5 - STEP 2", or entry 4 when deleting.
    ''' </summary>
    Private Sub LeggiSchermata_StepIngrediente(ByVal Indice As Integer, ByVal MaxIngrediente As Integer)
        If OperazioneModificaRicetta = EnumModificaRicetta.ELIMINA_INGREDIENTE Then
            lbl_HeaderIngrediente.Text = Array_TabellaLingue(LinguaSelezionata, 4) & " " & Indice.ToString & "/" & MaxIngrediente.ToString & " - STEP " & Array_StepIngredienti(Indice - 1).StepRiferimento.ToString
        Else
            lbl_HeaderIngrediente.Text = Array_TabellaLingue(LinguaSelezionata, 5) & " " & Indice.ToString & "/" & MaxIngrediente.ToString & " - STEP " & Array_StepIngredienti(Indice - 1).StepRiferimento.ToString
        End If

        Step_Ingrediente.Text = Array_StepIngredienti(Indice - 1).Ingrediente
        Step_Quantita.Value = Array_StepIngredienti(Indice - 1).Quantita
        Try
            ' A stored unit outside the list makes the assignment throw, and the first unit is
            ' shown instead.
            Combobox_Step_Quantita.SelectedIndex = Array_StepIngredienti(Indice - 1).TipoMisura
        Catch ex As Exception
            Combobox_Step_Quantita.SelectedIndex = 0
        End Try
    End Sub


    ''' <summary>
    ''' Clears the ingredient screen for a new ingredient attached to step MyStep. The header is
    ''' rewritten only while storing a recipe, or while modifying with NUOVO_STEP or
    ''' NUOVO_INGREDIENTE; otherwise the old header stays. Example: step 2 and ingredient 3 of 3
    ''' give entry 6 (or 7), then " 2 - ", entry 8 and " 3/3".
    ''' </summary>
    Private Sub ResetSchermata_StepIngrediente(ByVal Indice As Integer, ByVal MaxIndice As Integer, ByVal MyStep As Integer)

        Select Case StatoEsecuzioneProgramma
            Case EnumEsecuzioneProgramma.MEMORIZZAZIONE
                lbl_HeaderIngrediente.Text = Array_TabellaLingue(LinguaSelezionata, 6) & " " & MyStep.ToString & " - " & Array_TabellaLingue(LinguaSelezionata, 8) & " " & Indice.ToString & "/" & MaxIndice.ToString


            Case EnumEsecuzioneProgramma.MODIFICA
                If OperazioneModificaRicetta = EnumModificaRicetta.NUOVO_STEP Then
                    lbl_HeaderIngrediente.Text = Array_TabellaLingue(LinguaSelezionata, 7) & " " & MyStep.ToString & " - " & Array_TabellaLingue(LinguaSelezionata, 8) & " " & Indice.ToString & "/" & MaxIndice.ToString


                End If
                If OperazioneModificaRicetta = EnumModificaRicetta.NUOVO_INGREDIENTE Then
                    lbl_HeaderIngrediente.Text = Array_TabellaLingue(LinguaSelezionata, 7) & " " & MyStep.ToString & " - " & Array_TabellaLingue(LinguaSelezionata, 8) & " " & Indice.ToString & "/" & MaxIndice.ToString
                End If

        End Select

        Step_Ingrediente.Text = ""
        ' Quantity 0 and the first unit are the defaults; ENTER on a new ingredient asks before
        ' storing a zero quantity.
        Step_Quantita.Value = 0
        Combobox_Step_Quantita.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Loads the selected recipe from USER\USER.XML and opens the name screen with the name and the
    ''' description filled in. With nothing selected it does nothing.
    ''' </summary>
    Private Sub Inizio_Modifica_Ricetta()
        If (ListBox1.SelectedIndex >= 0) Then
            ' The chosen name is kept apart from TextBox1, which the user may still edit before
            ' ENTER copies it into NomeNuovaRicetta.
            NomeRicettaDaModificare = ListBox1.SelectedItem.ToString
            DriverFile_SD_Card.SD_card_LeggiRicetta_da_File(PATH_SAVE_RICETTA, NomeRicettaDaModificare)
            TextBox1.Text = NomeRicettaDaModificare
            ' DescrizioneNuovaRicetta is read after the load call, so the description shown is
            ' whatever that call left in it.
            TextBox2.Text = DescrizioneNuovaRicetta

            FinestraSelezionata(GroupBox_Mem1)
        End If
    End Sub

    ''' <summary>
    ''' Runs the action chosen in ListSelMod while modifying a recipe. Each branch sets
    ''' OperazioneModificaRicetta before showing its screen, because the ENTER, escape and arrow
    ''' handlers branch on it. Browsing branches start their cursor at the first step or ingredient,
    ''' and adding branches raise the counter and show an empty screen.
    ''' </summary>
    Private Sub Gestione_SceltaModifica()
        If ListSelMod.SelectedIndex >= 0 Then
            Select Case ListSelMod.SelectedIndex
                Case 0
                    ' Like btn_NewStep, refused once all 20 slots are used.
                    If IndiceGenerale_StepRicetta >= 20 Then Exit Sub
                    OperazioneModificaRicetta = EnumModificaRicetta.NUOVO_STEP
                    FinestraSelezionata(GroupBox_Mem2)
                    IndiceGenerale_StepRicetta += 1
                    ' The new step is shown as the last one; example: with 4 steps the counter
                    ' becomes 5 and the header reads STEP 5/5.
                    ResetSchermata_StepRicetta(IndiceGenerale_StepRicetta, IndiceGenerale_StepRicetta)

                Case 1, 2
                    ' Modifying or deleting needs at least one step; otherwise message 50 is shown
                    ' and the menu stays.
                    If IndiceGenerale_StepRicetta > 0 Then
                        If ListSelMod.SelectedIndex = 1 Then
                            OperazioneModificaRicetta = EnumModificaRicetta.MODIFICA_STEP
                        End If

                        If ListSelMod.SelectedIndex = 2 Then
                            OperazioneModificaRicetta = EnumModificaRicetta.ELIMINA_STEP
                        End If

                        FinestraSelezionata(GroupBox_Mem2)
                        IndiceModifica_StepRicetta = 1

                        LeggiSchermata_StepRicetta(IndiceModifica_StepRicetta, IndiceGenerale_StepRicetta)
                    Else
                        MsgBox(Array_TabellaLingue(LinguaSelezionata, 50))

                    End If
                Case 3
                    If IndiceGenerale_StepIngrediente >= 20 Then Exit Sub
                    OperazioneModificaRicetta = EnumModificaRicetta.NUOVO_INGREDIENTE
                    FinestraSelezionata(GroupBox_Mem3)
                    ' The new ingredient starts attached to step 1. PictureBox6 and PictureBox3
                    ' then move the target between 1 and the last step before ENTER inserts it.
                    ' The counter is raised now, and escape takes it back.
                    IndiceModifica_StepRicetta = 1
                    IndiceGenerale_StepIngrediente += 1
                    ResetSchermata_StepIngrediente(IndiceGenerale_StepIngrediente, IndiceGenerale_StepIngrediente, IndiceModifica_StepRicetta)

                Case 4, 5
                    If IndiceGenerale_StepIngrediente > 0 Then
                        If ListSelMod.SelectedIndex = 4 Then
                            OperazioneModificaRicetta = EnumModificaRicetta.MODIFICA_INGREDIENTE
                        End If

                        If ListSelMod.SelectedIndex = 5 Then
                            OperazioneModificaRicetta = EnumModificaRicetta.ELIMINA_INGREDIENTE
                        End If

                        FinestraSelezionata(GroupBox_Mem3)
                        IndiceModifica_StepIngrediente = 1

                        LeggiSchermata_StepIngrediente(IndiceModifica_StepIngrediente, IndiceGenerale_StepIngrediente)
                    Else
                        MsgBox(Array_TabellaLingue(LinguaSelezionata, 51))

                    End If

                Case 6

                    ' Item 6 writes the edited recipe back. Only a successful save returns to the
                    ' main screen, which also ends the MODIFICA state.
                    If (DriverFile_SD_Card.SD_card_SalvaRicettaEsistente(PATH_SAVE_RICETTA)) Then
                        FinestraSelezionata(GroupBox_Principale)

                    End If
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Closing is allowed only from the idle state, or while storing a new recipe once message 52
    ''' is confirmed. In any other state the close is cancelled, so the user must leave through
    ''' PictureBox1 first. End stops the whole program at once instead of letting the close
    ''' continue.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case StatoEsecuzioneProgramma
            Case EnumEsecuzioneProgramma.ATTESA
                End

            Case EnumEsecuzioneProgramma.MEMORIZZAZIONE
                If vbYes = MsgBox(Array_TabellaLingue(LinguaSelezionata, 52), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then
                    End
                Else
                    e.Cancel = True
                End If
            Case Else
                e.Cancel = True
        End Select
    End Sub

    ''' <summary>
    ''' Order matters: the configuration supplies LinguaSelezionata, and the language table must be
    ''' loaded before ChangeLanguage reads it. Timer1 is started last and fires once.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load



        Caricamento_ConfigurazioneSoftware()
        Salvataggio_ConfigurazioneSoftware()

        CaricaTabellaLingue()
        ChangeLanguage(LinguaSelezionata)

        ' Str puts a leading space before a positive number, so each part is trimmed and the parts
        ' join as major.minor with no spaces.
        Me.Text = "FendaZa Creative - Rel " & Trim(Str(My.Application.Info.Version.Major)) & "." & Trim(Str(My.Application.Info.Version.Minor))

        ' The window fits TastiBox with a margin equal to TastiBox.Left on both sides and half of
        ' PictureBox12's height below it. It is then centred in the primary screen's working area
        ' with integer division; example: working width 1920 and form width 800 give Left 560.
        Me.Height = TastiBox.Top + TastiBox.Height + PictureBox12.Height / 2
        Me.Width = TastiBox.Width + TastiBox.Left * 2
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) \ 2
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) \ 2

        FinestraSelezionata(GroupBox_Principale)
        Timer1.Enabled = True
    End Sub

    Private Sub btn_Memorizza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Memorizza.Click

        ' A new recipe starts only if the recipe names could be loaded. The tables are reset and
        ' the state is set before FinestraSelezionata, which needs the state for its headers.
        If DriverFile_SD_Card.SD_Card_CaricaNomiRicette Then 'Controllo dello stato della SD-Card, che nel server seriale
            ResetTabelleRicetta()

            StatoEsecuzioneProgramma = EnumEsecuzioneProgramma.MEMORIZZAZIONE
            TextBox1.Text = ""
            TextBox2.Text = ""
            TastiBox.Enabled = True

            FinestraSelezionata(GroupBox_Mem1)

        End If
    End Sub

    ''' <summary>
    ''' The confirm button: what it does depends on which screen is visible. Each screen's block
    ''' ends with Exit Sub, so one click acts on one screen even when that block has just shown the
    ''' next screen, whose block comes later in this method.
    ''' </summary>
    Private Sub PictureBox8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox8.Click
        Dim i As Integer
        Dim ii As Integer
        Dim bOk As Boolean

        '----------------------------------------------------
        'Finestra delle caratteristiche generali della ricetta
        '----------------------------------------------------

        If (GroupBox_Mem1.Visible) Then

            If Trim(TextBox1.Text) <> "" Then
                Select Case StatoEsecuzioneProgramma
                    Case EnumEsecuzioneProgramma.MEMORIZZAZIONE
                        ' The name is used only when ControllaPresenzaRicetta returns True; on
                        ' False message 83 is shown and the screen stays.
                        If (ControllaPresenzaRicetta(TextBox1.Text)) Then

                            NomeNuovaRicetta = Trim(TextBox1.Text)
                            DescrizioneNuovaRicetta = Trim(TextBox2.Text)

                            FinestraSelezionata(GroupBox_Mem2)
                            ' The first step of the new recipe: the counter grows by one after the
                            ' screen is shown, for example from 0 to 1, and the header reads STEP
                            ' 1/1.
                            IndiceGenerale_StepRicetta += 1
                            ResetSchermata_StepRicetta(IndiceGenerale_StepRicetta, IndiceGenerale_StepRicetta)
                        Else
                            Generic_Info_Message(Array_TabellaLingue(LinguaSelezionata, 83))
                        End If


                    Case EnumEsecuzioneProgramma.MODIFICA
                        NomeNuovaRicetta = Trim(TextBox1.Text)
                        DescrizioneNuovaRicetta = Trim(TextBox2.Text)

                        ' The menu opens on its first entry with no operation pending, so pressing
                        ' ENTER right away would add a step.
                        ListSelMod.SelectedIndex = 0
                        OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
                        FinestraSelezionata(GroupBox_Modify2)

                End Select
            Else
                Generic_Info_Message(Array_TabellaLingue(LinguaSelezionata, 84))
            End If

            Exit Sub
        End If

        '------------------------------------------------------------------------
        'Finestra che serve ad impostare i ritardi ed i parametri dello step
        '------------------------------------------------------------------------
        If (GroupBox_Mem2.Visible) Then

            If Step_Utensile.SelectedIndex >= 0 Then 'C'Ë IL SEGNO ""

                '------------------------------------------------------------------------
                'Controllo del Funzionamento Speciale se me lo permette o no di impostare
                'Il Tempo e la Temperatura
                '------------------------------------------------------------------------

                If ComboBox_Special.SelectedIndex <> 1 Then
                    ' A special step has time and temperature locked, so only ordinary steps get
                    ' the missing-time question. Time counts as missing when its box is unchecked
                    ' or it still shows midnight of today, and answering No keeps the screen open.
                    If CheckState_Time.CheckState = CheckState.Unchecked Or Step_Tempo.Value = Now.Date & " 00:00:00" Then
                        If vbNo = MsgBox(Array_TabellaLingue(LinguaSelezionata, 63), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then
                            Exit Sub
                        End If
                    End If
                End If

                '------------------------------------------------------------------------
                'Finestra che serve ad impostare i ritardi ed i parametri dello step
                '------------------------------------------------------------------------

                Select Case OperazioneModificaRicetta
                    Case EnumModificaRicetta.MODIFICA_STEP
                        ' The step is saved back into the slot being edited, and the step count
                        ' does not change.
                        MemorizzaStepRicetta(IndiceModifica_StepRicetta)
                        OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
                        FinestraSelezionata(GroupBox_Modify2)

                    Case EnumModificaRicetta.ELIMINA_STEP
                        ' Deleting needs two confirmations, messages 53 and 54.
                        If vbYes = MsgBox(Array_TabellaLingue(LinguaSelezionata, 53), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then

                            If vbYes = MsgBox(Array_TabellaLingue(LinguaSelezionata, 54), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then
                                Try
                                    '--------------------------------------------------------
                                    'Ciclo1: lo scorrimento lo faccio partire
                                    'dall'indice dello step che sto modificando
                                    'e lo faccio arrivare a MAX_INDEX-1
                                    'Ciclo2: Ritermina lo step che sto per cancellare e
                                    'memorizza facendo scorrere tutti i ricettori successivi
                                    'di una unitá
                                    '--------------------------------------------------------
                                    For i = IndiceModifica_StepRicetta To 19
                                        ' Example with 3 steps, deleting step 2 (0-based slots):
                                        ' slot 1 takes slot 2, and so on until slot 18 takes slot
                                        ' 19. The old step 3 is now step 2, and the counter drops
                                        ' from 3 to 2 below. Slot 19 keeps its content.
                                        Array_StepRicetta(i - 1) = Array_StepRicetta(i)
                                    Next

                                    ' Ingredients attached to the deleted step are removed as
                                    ' well, each by shifting every later entry down one slot and
                                    ' clearing the last one; those of later steps follow their
                                    ' step down by one.
                                    For i = 1 To 20
                                        If Array_StepIngredienti(i - 1).StepRiferimento = IndiceModifica_StepRicetta Then
                                            For ii = i To (20 - 1)
                                                Array_StepIngredienti(ii - 1) = Array_StepIngredienti(ii)
                                            Next
                                            Array_StepIngredienti(19) = Nothing
                                            IndiceGenerale_StepIngrediente -= 1
                                            ' Stepping i back makes the loop recheck the slot that
                                            ' has just received the next entry, so consecutive
                                            ' ingredients of the deleted step are all removed.
                                            i -= 1
                                        ElseIf Array_StepIngredienti(i - 1).StepRiferimento > IndiceModifica_StepRicetta Then
                                            Array_StepIngredienti(i - 1).StepRiferimento -= 1
                                        End If
                                    Next
                                    ' If anything in this block throws, the empty Catch ends it
                                    ' and the step counter keeps its old value.
                                    IndiceGenerale_StepRicetta -= 1
                                Catch
                                End Try

                                OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
                                FinestraSelezionata(GroupBox_Modify2)

                            End If
                        End If

                    Case Else

                        ' Every other operation, such as a new recipe's step or NUOVO_STEP while
                        ' modifying, appends at the counter position, and then GroupBox_Mem4 is
                        ' shown.
                        MemorizzaStepRicetta(IndiceGenerale_StepRicetta)
                        FinestraSelezionata(GroupBox_Mem4)

                End Select
            Else
                Generic_Info_Message(Array_TabellaLingue(LinguaSelezionata, 80))

            End If
            Exit Sub
        End If

        '----------------------------------------------------
        'Finestra che serve ad impostare i dati degli ingredienti
        '----------------------------------------------------
        If (GroupBox_Mem3.Visible) Then


            If Trim(Step_Ingrediente.Text) <> "" Then
                Select Case OperazioneModificaRicetta
                    Case EnumModificaRicetta.NUOVO_INGREDIENTE
                        ' bOk and Exit For both stop the search after the first insertion.
                        bOk = False
                        For i = 1 To 20
                            ' The new ingredient goes in front of the first ingredient attached to
                            ' a later step, so ingredients stay grouped in step order. Example:
                            ' ingredients on steps 1, 1, 3 and chosen step 2; it lands in slot 3,
                            ' ahead of the step-3 one. With no later step it takes the first free
                            ' slot (StepRiferimento 0).
                            If Array_StepIngredienti(i - 1).StepRiferimento > IndiceModifica_StepRicetta Or Array_StepIngredienti(i - 1).StepRiferimento = 0 Then
                                If Not bOk Then
                                    bOk = True

                                    ' Entries from the found slot onward move up one place. The
                                    ' loop works from the end so that no entry is overwritten
                                    ' before it is copied, and the entry that was in the last slot
                                    ' is dropped.
                                    For ii = 19 To i Step -1
                                        Array_StepIngredienti(ii) = Array_StepIngredienti(ii - 1)
                                    Next

                                    ' Position i is now free, and the ingredient is stored there
                                    ' against the step chosen with PictureBox6 and PictureBox3.
                                    MemorizzaStepIngrediente(i, IndiceModifica_StepRicetta)
                                    Exit For
                                End If
                            End If
                        Next

                        OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
                        FinestraSelezionata(GroupBox_Modify2)


                    Case EnumModificaRicetta.MODIFICA_INGREDIENTE
                        ' An edited ingredient keeps the step it was already attached to.
                        MemorizzaStepIngrediente(IndiceModifica_StepIngrediente, Array_StepIngredienti(IndiceModifica_StepIngrediente - 1).StepRiferimento)
                        OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
                        FinestraSelezionata(GroupBox_Modify2)


                    Case EnumModificaRicetta.ELIMINA_INGREDIENTE
                        ' Messages 55 and 54 must both be confirmed before the ingredient is
                        ' removed.
                        If vbYes = MsgBox(Array_TabellaLingue(LinguaSelezionata, 55), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then

                            If vbYes = MsgBox(Array_TabellaLingue(LinguaSelezionata, 54), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then
                                Try
                                    ' Later ingredients move down one slot and the last one is
                                    ' cleared; the counter drops only if the shift finished.
                                    For i = IndiceModifica_StepIngrediente To 19
                                        Array_StepIngredienti(i - 1) = Array_StepIngredienti(i)
                                    Next
                                    Array_StepIngredienti(19) = Nothing
                                    IndiceGenerale_StepIngrediente -= 1
                                Catch
                                End Try

                                OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
                                FinestraSelezionata(GroupBox_Modify2)

                            End If

                        End If


                    Case Else
                        ' While storing, a zero quantity needs confirmation through message 56.
                        ' The ingredient is then appended at the counter position and attached to
                        ' the newest step.
                        If Step_Quantita.Value = 0 Then
                            If vbYes <> MsgBox(Array_TabellaLingue(LinguaSelezionata, 56), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then
                                Exit Sub
                            End If

                        End If

                        MemorizzaStepIngrediente(IndiceGenerale_StepIngrediente, IndiceGenerale_StepRicetta)
                        FinestraSelezionata(GroupBox_Mem4)
                End Select
            Else
                Generic_Info_Message(Array_TabellaLingue(LinguaSelezionata, 81))
            End If
            Exit Sub
        End If

        '--------------------------------------------------------------------
        'Finestra che serve a confermare cancellazione ricetta esistente
        '--------------------------------------------------------------------

        If (GroupBox_Canc1.Visible) Then
            ' The list is rebuilt on each ENTER so it holds only the names checked now;
            ' CheckedListBox1 positions are 0-based, hence i - 1.
            Array_NomiRicetteDaCancellare.Clear()

            For i = 1 To CheckedListBox1.Items.Count
                If CheckedListBox1.GetItemChecked(i - 1) Then
                    Array_NomiRicetteDaCancellare.Add(CheckedListBox1.Items(i - 1).ToString)
                End If
            Next

            If Array_NomiRicetteDaCancellare.Count > 0 Then

                If vbYes = MsgBox(Array_TabellaLingue(LinguaSelezionata, 57), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then
                    If vbYes = MsgBox(Array_TabellaLingue(LinguaSelezionata, 54), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then


                        ' Only a successful deletion returns to the main screen, which resets the
                        ' state to ATTESA.
                        If (SD_card_CancellaRicette_Esistenti(PATH_SAVE_RICETTA)) Then
                            FinestraSelezionata(GroupBox_Principale)
                        End If

                    End If
                End If
            Else
                ' When nothing is checked, message 58 is shown and the screen stays.
                MsgBox(Array_TabellaLingue(LinguaSelezionata, 58), MsgBoxStyle.Information)
            End If
            Exit Sub
        End If

        '----------------------------------------------------
        'Finestra che serve a scegliere la ricetta da modificare
        '----------------------------------------------------

        If (GroupBox_Modify1.Visible) Then
            ' Does the same as double-clicking a name in ListBox1.
            Inizio_Modifica_Ricetta()
            Exit Sub
        End If

        '----------------------------------------------------
        'Finestra che serve a scegliere lo step da modificare oppure ad uscire dalla modifica della ricetta senza salvare nulla.
        '----------------------------------------------------

        If (GroupBox_Modify2.Visible) Then
            Gestione_SceltaModifica()

            Exit Sub
        End If
    End Sub

    Private Sub PictureBox7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox7.Click

    End Sub

    ''' <summary>
    ''' Backs out one level, depending on the state and the pending operation. Sub-screens of a
    ''' modify operation return to the modify menu without asking. Leaving a whole edited recipe, a
    ''' new recipe or a deletion asks first, with messages 59, 52 and 60. Entries already stored in
    ''' the tables are not undone; only counters raised for a screen still open are taken back.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

        Select Case StatoEsecuzioneProgramma
            Case EnumEsecuzioneProgramma.ATTESA
                FinestraSelezionata(GroupBox_Principale)

            Case EnumEsecuzioneProgramma.MEMORIZZAZIONE
                If vbYes = MsgBox(Array_TabellaLingue(LinguaSelezionata, 52), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then

                    FinestraSelezionata(GroupBox_Principale)
                End If


            Case EnumEsecuzioneProgramma.MODIFICA

                If OperazioneModificaRicetta = EnumModificaRicetta.NUOVO_STEP Then
                    ' Only what is still on its screen is dropped; a step confirmed with ENTER
                    ' stays, and so does the step when an ingredient after it is cancelled.
                    If GroupBox_Mem2.Visible Then IndiceGenerale_StepRicetta -= 1
                    If GroupBox_Mem3.Visible Then IndiceGenerale_StepIngrediente -= 1
                    OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
                    FinestraSelezionata(GroupBox_Modify2)
                Else
                    If OperazioneModificaRicetta = EnumModificaRicetta.NUOVO_INGREDIENTE Then
                        ' The ingredient counter was raised when the add began, and nothing has
                        ' been inserted yet.
                        IndiceGenerale_StepIngrediente -= 1
                        OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
                        FinestraSelezionata(GroupBox_Modify2)

                    Else
                        ' Browsing operations raised no counter, so they only return to the menu;
                        ' steps and ingredients already saved while browsing stay saved.
                        If (OperazioneModificaRicetta = EnumModificaRicetta.MODIFICA_STEP) Or (OperazioneModificaRicetta = EnumModificaRicetta.ELIMINA_STEP) Then
                            OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
                            FinestraSelezionata(GroupBox_Modify2)
                        Else
                            If (OperazioneModificaRicetta = EnumModificaRicetta.MODIFICA_INGREDIENTE) Or (OperazioneModificaRicetta = EnumModificaRicetta.ELIMINA_INGREDIENTE) Then
                                OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
                                FinestraSelezionata(GroupBox_Modify2)

                            Else
                                ' With no operation pending, the modify menu or the recipe list is
                                ' showing. Confirming goes to the main screen without writing the
                                ' edits to the card.
                                If vbYes = MsgBox(Array_TabellaLingue(LinguaSelezionata, 59), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then

                                    FinestraSelezionata(GroupBox_Principale)
                                End If
                            End If
                        End If
                    End If
                End If
            Case EnumEsecuzioneProgramma.CANCELLAZIONE

                If vbYes = MsgBox(Array_TabellaLingue(LinguaSelezionata, 60), MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question) Then

                    FinestraSelezionata(GroupBox_Principale)

                End If
        End Select

    End Sub

    ''' <summary>
    ''' Each image button swaps to its pressed picture (the _inv or _INV resource) on mouse down and
    ''' back on mouse up; the pairs below all follow this pattern.
    ''' </summary>
    Private Sub PictureBox7_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox7.MouseDown

        PictureBox7.Image = My.Resources.Pulse_inv
    End Sub

    Private Sub PictureBox7_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox7.MouseUp

        PictureBox7.Image = My.Resources.Pulse
    End Sub

    Private Sub PictureBox8_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox8.MouseDown

        PictureBox8.Image = My.Resources.ENTER_INV
    End Sub

    Private Sub PictureBox8_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox8.MouseUp

        PictureBox8.Image = My.Resources.ENTER
    End Sub


    Private Sub PictureBox6_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox6.MouseDown

        PictureBox6.Image = My.Resources.Piu_inv
    End Sub

    Private Sub PictureBox6_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox6.MouseUp

        PictureBox6.Image = My.Resources.Piu
    End Sub

    Private Sub PictureBox4_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox4.MouseDown

        PictureBox4.Image = My.Resources.Temp_inv
    End Sub
    Private Sub PictureBox4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox4.MouseUp

        PictureBox4.Image = My.Resources.Temp
    End Sub


    Private Sub PictureBox5_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox5.MouseDown

        PictureBox5.Image = My.Resources.Time_inv

    End Sub

    Private Sub PictureBox5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox5.MouseUp

        PictureBox5.Image = My.Resources.Time
    End Sub
    Private Sub PictureBox3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseDown

        PictureBox3.Image = My.Resources.Meno_inv
    End Sub

    Private Sub PictureBox3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseUp

        PictureBox3.Image = My.Resources.Meno
    End Sub

    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown

        PictureBox2.Image = My.Resources.Speed_inv
    End Sub

    Private Sub PictureBox2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseUp

        PictureBox2.Image = My.Resources.Speed
    End Sub
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        PictureBox1.Image = My.Resources.ESCAPE_INV

    End Sub
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp

        PictureBox1.Image = My.Resources.ESCAPE
    End Sub
    Private Sub PictureBox12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox12.Click
        ' Opens AboutBox1 modally, so the main form waits until it closes.
        AboutBox1.ShowDialog()

    End Sub

    ''' <summary>
    ''' Shared by all eight image buttons. Cursor.Current is set on every move because it lasts only
    ''' until Windows next sets the cursor, unlike a control's Cursor property.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox8.MouseMove, PictureBox7.MouseMove, PictureBox6.MouseMove, PictureBox5.MouseMove, PictureBox4.MouseMove, PictureBox3.MouseMove, PictureBox2.MouseMove, PictureBox1.MouseMove
        Cursor.Current = Cursors.Hand
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox8.MouseLeave, PictureBox7.MouseLeave, PictureBox6.MouseLeave, PictureBox5.MouseLeave, PictureBox4.MouseLeave, PictureBox3.MouseLeave, PictureBox2.MouseLeave, PictureBox1.MouseLeave
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub CheckState_Time_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckState_Time.CheckedChanged
        ' The time input follows its check box. The special mode, the reset and the step reader
        ' all uncheck this box, which fires this handler too.
        If CheckState_Time.CheckState = CheckState.Checked Then
            Step_Tempo.Enabled = True
        Else
            Step_Tempo.Enabled = False

        End If
    End Sub

    Private Sub CheckState_Temp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckState_Temp.CheckedChanged
        If CheckState_Temp.CheckState = CheckState.Checked Then
            Step_SetTemperatura.Enabled = True
        Else
            Step_SetTemperatura.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is the pulse speed and needs a temperature. Without one, the choice reverts to 1 and
    ''' message 82 is shown. Reverting raises this handler again with index 1, which makes
    ''' Combo_PULSE visible; while pulse speed is accepted, Combo_PULSE is hidden.
    ''' </summary>
    Private Sub ComboBox_Velocita_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Velocita.SelectedIndexChanged
        If ComboBox_Velocita.SelectedIndex = 0 Then 'PULSE SPEED
            If CheckState_Temp.CheckState = Windows.Forms.CheckState.Unchecked Then
                ComboBox_Velocita.SelectedIndex = 1
                Generic_Info_Message(Array_TabellaLingue(LinguaSelezionata, 82))
            Else
                Combo_PULSE.Visible = False
            End If
        Else
            If Not Combo_PULSE.Visible Then
                Combo_PULSE.Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' There is no limit check here, because FinestraSelezionata disables this button once 20 steps
    ''' exist. The screen is shown before the counter grows, and the reset then shows the new
    ''' number.
    ''' </summary>
    Private Sub btn_NewStep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_NewStep.Click
        FinestraSelezionata(GroupBox_Mem2)
        IndiceGenerale_StepRicetta += 1
        ResetSchermata_StepRicetta(IndiceGenerale_StepRicetta, IndiceGenerale_StepRicetta)
    End Sub

    ''' <summary>
    ''' The new ingredient is attached to the newest step, and the header shows that step number.
    ''' </summary>
    Private Sub btn_NewIngrediente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_NewIngrediente.Click
        FinestraSelezionata(GroupBox_Mem3)
        IndiceGenerale_StepIngrediente += 1
        ResetSchermata_StepIngrediente(IndiceGenerale_StepIngrediente, IndiceGenerale_StepIngrediente, IndiceGenerale_StepRicetta)
    End Sub


    ''' <summary>
    ''' While storing, the recipe is written as new, and the main screen returns only on success.
    ''' While modifying, this only leaves the add flow for the modify menu, where item 6 saves.
    ''' </summary>
    Private Sub btn_EndMemorizza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_EndMemorizza.Click
        Select Case StatoEsecuzioneProgramma
            Case EnumEsecuzioneProgramma.MEMORIZZAZIONE
                If (DriverFile_SD_Card.SD_card_SalvaNuovaRicetta(PATH_SAVE_RICETTA)) Then
                    FinestraSelezionata(GroupBox_Principale)
                End If

            Case EnumEsecuzioneProgramma.MODIFICA
                OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
                FinestraSelezionata(GroupBox_Modify2)
        End Select
    End Sub

    Private Sub btn_Cancella_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancella.Click
        ' The checklist is filled after the screen is shown, from the names the card load
        ' produced.
        If DriverFile_SD_Card.SD_Card_CaricaNomiRicette Then 'Controllo dello stato della SD-Card, che nel server seriale
            ResetTabelleRicetta()

            StatoEsecuzioneProgramma = EnumEsecuzioneProgramma.CANCELLAZIONE
            FinestraSelezionata(GroupBox_Canc1)
            CheckedListBox1.Items.Clear()
            For i = 1 To Array_NomiRicetteCard.Count
                CheckedListBox1.Items.Add(Array_NomiRicetteCard(i - 1))
            Next
        End If
    End Sub

    Private Sub btn_Modifica_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Modifica.Click
        If DriverFile_SD_Card.SD_Card_CaricaNomiRicette Then 'Controllo dello stato della SD-Card, che nel server seriale
            ResetTabelleRicetta()
            ' Starting at ATTESA keeps the operation blocks of the arrow handlers idle while the
            ' recipe list is showing.
            StatoEsecuzioneProgramma = EnumEsecuzioneProgramma.MODIFICA
            OperazioneModificaRicetta = EnumModificaRicetta.ATTESA
            FinestraSelezionata(GroupBox_Modify1)
            ListBox1.Items.Clear()
            For i = 1 To Array_NomiRicetteCard.Count
                ListBox1.Items.Add(Array_NomiRicetteCard(i - 1))
            Next

        End If
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        Inizio_Modifica_Ricetta()
    End Sub

    ''' <summary>
    ''' Moves forward through whatever the visible screen lists. The operation blocks do not fire on
    ''' the modify menu or the recipe list, because every path to those screens leaves
    ''' OperazioneModificaRicetta at ATTESA.
    ''' </summary>
    Private Sub PictureBox6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox6.Click

        Select Case StatoEsecuzioneProgramma

            Case EnumEsecuzioneProgramma.MODIFICA
                If GroupBox_Modify1.Visible Then
                    'Sono in scelta della ricetta 

                    If ListBox1.SelectedIndex + 1 < ListBox1.Items.Count Then
                        ListBox1.SelectedIndex = ListBox1.SelectedIndex + 1

                    End If
                End If

                If GroupBox_Modify2.Visible Then
                    'Sono in scelta della ricetta 

                    If ListSelMod.SelectedIndex + 1 < ListSelMod.Items.Count Then
                        ListSelMod.SelectedIndex = ListSelMod.SelectedIndex + 1

                    End If
                End If

                ' When modifying, the current screen is saved before moving, so edits survive
                ' browsing; deleting only browses. The cursor stops at the last step.
                If OperazioneModificaRicetta = EnumModificaRicetta.MODIFICA_STEP Then
                    If IndiceModifica_StepRicetta < IndiceGenerale_StepRicetta Then
                        MemorizzaStepRicetta(IndiceModifica_StepRicetta)
                        IndiceModifica_StepRicetta += 1

                        FinestraSelezionata(GroupBox_Mem2)
                        LeggiSchermata_StepRicetta(IndiceModifica_StepRicetta, IndiceGenerale_StepRicetta)

                    End If
                End If

                If OperazioneModificaRicetta = EnumModificaRicetta.ELIMINA_STEP Then
                    If IndiceModifica_StepRicetta < IndiceGenerale_StepRicetta Then
                        IndiceModifica_StepRicetta += 1

                        FinestraSelezionata(GroupBox_Mem2)
                        LeggiSchermata_StepRicetta(IndiceModifica_StepRicetta, IndiceGenerale_StepRicetta)

                    End If
                End If

                If OperazioneModificaRicetta = EnumModificaRicetta.MODIFICA_INGREDIENTE Then
                    If IndiceModifica_StepIngrediente < IndiceGenerale_StepIngrediente Then
                        ' As with steps, the shown ingredient is saved with its own step reference
                        ' before the cursor moves on.
                        MemorizzaStepIngrediente(IndiceModifica_StepIngrediente, Array_StepIngredienti(IndiceModifica_StepIngrediente - 1).StepRiferimento)
                        IndiceModifica_StepIngrediente += 1

                        FinestraSelezionata(GroupBox_Mem3)
                        LeggiSchermata_StepIngrediente(IndiceModifica_StepIngrediente, IndiceGenerale_StepIngrediente)

                    End If
                End If

                If OperazioneModificaRicetta = EnumModificaRicetta.ELIMINA_INGREDIENTE Then
                    If IndiceModifica_StepIngrediente < IndiceGenerale_StepIngrediente Then
                        IndiceModifica_StepIngrediente += 1

                        FinestraSelezionata(GroupBox_Mem3)
                        LeggiSchermata_StepIngrediente(IndiceModifica_StepIngrediente, IndiceGenerale_StepIngrediente)

                    End If
                End If

                ' Moves the target step of the new ingredient, up to the last step. The reset
                ' refreshes the header with the new step and also empties the name, quantity and
                ' unit fields.
                If OperazioneModificaRicetta = EnumModificaRicetta.NUOVO_INGREDIENTE Then
                    If IndiceModifica_StepRicetta < IndiceGenerale_StepRicetta Then
                        IndiceModifica_StepRicetta += 1
                        FinestraSelezionata(GroupBox_Mem3)
                        ResetSchermata_StepIngrediente(IndiceGenerale_StepIngrediente, IndiceGenerale_StepIngrediente, IndiceModifica_StepRicetta)
                    End If
                End If

            Case EnumEsecuzioneProgramma.CANCELLAZIONE
                If GroupBox_Canc1.Visible Then

                    ' In delete mode this only moves the highlight; checking a name is done on the
                    ' list itself.
                    If CheckedListBox1.SelectedIndex + 1 < CheckedListBox1.Items.Count Then
                        CheckedListBox1.SelectedIndex = CheckedListBox1.SelectedIndex + 1

                    End If
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Mirrors PictureBox6_Click in the backward direction: every cursor stops at 1, and every list
    ''' selection stops at index 0.
    ''' </summary>
    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click

        Select Case StatoEsecuzioneProgramma
            Case EnumEsecuzioneProgramma.MODIFICA
                If GroupBox_Modify1.Visible Then
                    'Sono in scelta della ricetta 

                    If ListBox1.SelectedIndex > 0 Then
                        ListBox1.SelectedIndex = ListBox1.SelectedIndex - 1

                    End If
                End If

                If GroupBox_Modify2.Visible Then
                    'Sono in scelta della ricetta 

                    If ListSelMod.SelectedIndex > 0 Then
                        ListSelMod.SelectedIndex = ListSelMod.SelectedIndex - 1

                    End If
                End If

                If OperazioneModificaRicetta = EnumModificaRicetta.MODIFICA_STEP Then
                    If IndiceModifica_StepRicetta > 1 Then
                        ' As going forward does, the current step is saved before the cursor moves
                        ' back.
                        MemorizzaStepRicetta(IndiceModifica_StepRicetta)
                        IndiceModifica_StepRicetta -= 1

                        FinestraSelezionata(GroupBox_Mem2)
                        LeggiSchermata_StepRicetta(IndiceModifica_StepRicetta, IndiceGenerale_StepRicetta)

                    End If
                End If

                If OperazioneModificaRicetta = EnumModificaRicetta.ELIMINA_STEP Then
                    If IndiceModifica_StepRicetta > 1 Then
                        IndiceModifica_StepRicetta -= 1

                        FinestraSelezionata(GroupBox_Mem2)
                        LeggiSchermata_StepRicetta(IndiceModifica_StepRicetta, IndiceGenerale_StepRicetta)

                    End If
                End If

                If OperazioneModificaRicetta = EnumModificaRicetta.MODIFICA_INGREDIENTE Then
                    If IndiceModifica_StepIngrediente > 1 Then
                        MemorizzaStepIngrediente(IndiceModifica_StepIngrediente, Array_StepIngredienti(IndiceModifica_StepIngrediente - 1).StepRiferimento)
                        IndiceModifica_StepIngrediente -= 1

                        FinestraSelezionata(GroupBox_Mem3)
                        LeggiSchermata_StepIngrediente(IndiceModifica_StepIngrediente, IndiceGenerale_StepIngrediente)

                    End If
                End If

                If OperazioneModificaRicetta = EnumModificaRicetta.ELIMINA_INGREDIENTE Then
                    If IndiceModifica_StepIngrediente > 1 Then
                        IndiceModifica_StepIngrediente -= 1

                        FinestraSelezionata(GroupBox_Mem3)
                        LeggiSchermata_StepIngrediente(IndiceModifica_StepIngrediente, IndiceGenerale_StepIngrediente)

                    End If
                End If

                If OperazioneModificaRicetta = EnumModificaRicetta.NUOVO_INGREDIENTE Then
                    If IndiceModifica_StepRicetta > 1 Then
                        IndiceModifica_StepRicetta -= 1
                        FinestraSelezionata(GroupBox_Mem3)
                        ResetSchermata_StepIngrediente(IndiceGenerale_StepIngrediente, IndiceGenerale_StepIngrediente, IndiceModifica_StepRicetta)
                    End If
                End If
            Case EnumEsecuzioneProgramma.CANCELLAZIONE
                If GroupBox_Canc1.Visible Then

                    If CheckedListBox1.SelectedIndex > 0 Then
                        CheckedListBox1.SelectedIndex = CheckedListBox1.SelectedIndex - 1

                    End If
                End If

        End Select

    End Sub

    Private Sub ListSelMod_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListSelMod.DoubleClick
        Gestione_SceltaModifica()
    End Sub

    ''' <summary>
    ''' Runs the escape logic first, and the options dialog opens only if that ended on the main
    ''' screen; an unconfirmed exit or a pending modify screen keeps it closed. Afterwards the
    ''' language in LinguaSelezionata is reapplied and the main screen is shown again, so headers
    ''' and lists are rebuilt.
    ''' </summary>
    Private Sub PictureBox13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox13.Click
        PictureBox1_Click(sender, e)
        If GroupBox_Principale.Visible Then
            frmOpzioni.ShowDialog()
            ChangeLanguage(LinguaSelezionata)
            FinestraSelezionata(GroupBox_Principale)
        End If


    End Sub

    ''' <summary>
    ''' Runs once after load, because it disables its own timer. It appends a suffix to the title,
    ''' lowers the temperature minimum to -24 and shows the special-function list. From then on, the
    ''' step reset and the temperature clamping both use -24.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        Me.Text = (Me.Text & " - CREATIVE")
        Step_SetTemperatura.Minimum = -24
        ComboBox_Special.Visible = True
    End Sub

    ''' <summary>
    ''' Index 1 is the special mode: speed, pulse, time, temperature, wait and next are cleared and
    ''' locked. Any other index unlocks the controls but leaves time and temperature unchecked, so
    ''' their inputs stay disabled until checked again.
    ''' </summary>
    Private Sub ComboBox_Special_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Special.SelectedIndexChanged
        Select Case ComboBox_Special.SelectedIndex
            Case 1
                Combo_PULSE.Enabled = False
                ComboBox_Velocita.Enabled = False
                CheckState_Time.CheckState = CheckState.Unchecked
                CheckState_Time.Enabled = False
                CheckState_Temp.CheckState = CheckState.Unchecked
                CheckState_Temp.Enabled = False
                Step_Tempo.Enabled = False
                Step_SetTemperatura.Enabled = False
                CheckState_WaitTemp.CheckState = CheckState.Unchecked
                CheckState_WaitTemp.Enabled = False
                CheckState_NEXT.CheckState = CheckState.Unchecked
                CheckState_NEXT.Enabled = False
            Case Else
                Combo_PULSE.Enabled = True
                ComboBox_Velocita.Enabled = True
                CheckState_Time.Enabled = True
                CheckState_Temp.Enabled = True
                CheckState_WaitTemp.Enabled = True
                CheckState_NEXT.Enabled = True
        End Select
    End Sub

    Private Sub lbl_HeaderIngrediente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_HeaderIngrediente.Click

    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click

    End Sub

    Private Sub Step_Utensile_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ListSelMod_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListSelMod.SelectedIndexChanged

    End Sub

    Private Sub lbl_HeaderRicetta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_HeaderRicetta.Click

    End Sub

    Private Sub PictureBox5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox5.Click

    End Sub

    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub

    Private Sub Label15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label15.Click

    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub

    Private Sub Label14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label14.Click

    End Sub

    Private Sub lbl_Header_TitoloRicetta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_Header_TitoloRicetta.Click

    End Sub

    Private Sub Label7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label7.Click

    End Sub
End Class
