''' <summary>
''' Holds the in-memory tables for a recipe being built: a case-insensitive duplicate-name check
''' against the card's recipe names, a reset of the step and ingredient tables, and two routines
''' that copy Form1's current editor controls into one 1-based slot of each table.
''' ResetTabelleRicetta zeroes the shared counters and refills all 20 slots of both tables, using
''' the same temperature 255 and fixed time that MemorizzaStepRicetta stores when those checkboxes
''' are cleared. Ingredients point back to a recipe step through StepRiferimento.
''' </summary>
Module Funzioni_Ricetta

    Function ControllaPresenzaRicetta(ByVal NomeRicetta As String) As Boolean

        ' Returns True when the name is free; an empty name list also gives True.
        ControllaPresenzaRicetta = True

        For i = 1 To Array_NomiRicetteCard.Count
            ' Trimmed, upper-cased compare, so " Pane " matches "PANE" and returns False.
            If UCase(Trim(NomeRicetta)) = UCase(Trim(Array_NomiRicetteCard.Item(i - 1))) Then
                ControllaPresenzaRicetta = False
                Exit For
            End If
        Next

    End Function

    Sub ResetTabelleRicetta()

        IndiceGenerale_StepRicetta = 0
        IndiceGenerale_StepIngrediente = 0
        IndiceGenerale_Operazioni = 0

        NomeNuovaRicetta = ""
        DescrizioneNuovaRicetta = ""

        ' Slots 0 to 19 get the unset values, with StepATTIVO False on each.
        For i = 1 To 20

            Array_StepRicetta(i - 1).Pulse = 0
            Array_StepRicetta(i - 1).WaitTemp = False
            Array_StepRicetta(i - 1).FunzioneNext = False
            Array_StepRicetta(i - 1).Temperatura = 255
            Array_StepRicetta(i - 1).Tempo = "01/01/2010 00:00:00"
            Array_StepRicetta(i - 1).Utensile = ""
            Array_StepRicetta(i - 1).Velocita = 0
            Array_StepRicetta(i - 1).StepATTIVO = False
            Array_StepRicetta(i - 1).FunzioniSpeciali = 0

        Next

        For i = 1 To 20

            Array_StepIngredienti(i - 1).Descrizione = ""
            Array_StepIngredienti(i - 1).Ingrediente = ""
            Array_StepIngredienti(i - 1).Quantita = 0
            Array_StepIngredienti(i - 1).TipoMisura = 0
            Array_StepIngredienti(i - 1).StepRiferimento = 0
        Next

    End Sub

    Sub MemorizzaStepRicetta(Indice As Integer)

        ' Indice is 1-based, so Indice 1 writes slot 0.
        Array_StepRicetta(Indice - 1).StepATTIVO = True
        Array_StepRicetta(Indice - 1).Pulse = Form1.Combo_PULSE.SelectedIndex

        Array_StepRicetta(Indice - 1).Temperatura = Form1.Step_SetTemperatura.Value

        ' An unchecked temperature overwrites the spinner value with 255.
        If Form1.CheckState_Temp.Checked = False Then
            Array_StepRicetta(Indice - 1).Temperatura = 255
        End If

        Array_StepRicetta(Indice - 1).Tempo = Form1.Step_Tempo.Value

        If Form1.CheckState_Time.Checked = False Then
            Array_StepRicetta(Indice - 1).Tempo = "01/01/2010 00:00:00"
        End If

        ' A selected tool is needed, since SelectedIndex -1 makes Items fail.
        Array_StepRicetta(Indice - 1).Utensile = Form1.Step_Utensile.Items(Form1.Step_Utensile.SelectedIndex).ToString
        Array_StepRicetta(Indice - 1).Velocita = Form1.ComboBox_Velocita.SelectedIndex
        Array_StepRicetta(Indice - 1).WaitTemp = Form1.CheckState_WaitTemp.Checked
        Array_StepRicetta(Indice - 1).FunzioneNext = Form1.CheckState_NEXT.Checked

        ' Indices above 1 leave the stored value unchanged.
        If Form1.ComboBox_Special.SelectedIndex <= 0 Then Array_StepRicetta(Indice - 1).FunzioniSpeciali = 0
        If Form1.ComboBox_Special.SelectedIndex = 1 Then Array_StepRicetta(Indice - 1).FunzioniSpeciali = 1
    End Sub

    Sub MemorizzaStepIngrediente(Indice As Integer, MyStep As Integer)

        Array_StepIngredienti(Indice - 1).Ingrediente = Form1.Step_Ingrediente.Text
        Array_StepIngredienti(Indice - 1).Descrizione = ""
        Array_StepIngredienti(Indice - 1).Quantita = Form1.Step_Quantita.Value
        Array_StepIngredienti(Indice - 1).TipoMisura = Form1.Combobox_Step_Quantita.SelectedIndex
        ' MyStep ties this ingredient to a recipe step number.
        Array_StepIngredienti(Indice - 1).StepRiferimento = MyStep

    End Sub

End Module
