''' <summary>
''' Drives whole recipe operations, either through Form1's controls clicked by Premi or through the
''' Aiuti helpers, and then reads the card file back. Each test first calls NuovaCard to point
''' SD_CARDS at a new empty folder, then Avvia to return to the main panel, because all state lives
''' in shared modules. Reading a recipe by name refills the global step and ingredient tables and
''' their counts, which the asserts then inspect. PictureBox8 confirms like ENTER and PictureBox1
''' backs out like ESC.
''' </summary>
Public Class RicetteTest

    <Fact>
    Sub NuovaRicetta_SiSalvaSullaCardESiRileggeCampoPerCampo()
        ' The folder is empty, so this recipe is the first in a new file.
        Dim Card As String = NuovaCard()
        Dim F As Form1 = Avvia()

        Premi(F.btn_Memorizza)
        F.TextBox1.Text = "Pasta"
        F.TextBox2.Text = "Al pomodoro"
        Premi(F.PictureBox8)

        ' Step 1: a time, no temperature, pulse 2, wait and next.
        F.Step_Utensile.SelectedIndex = 1
        ' Tool index 1 is stored as LAMA, and speed index 5 as Velocita 5, as the read-back shows.
        F.ComboBox_Velocita.SelectedIndex = 5
        F.CheckState_Time.Checked = True
        ' 1 h 2 min 3 s on today's date; the read-back compares only TimeOfDay.
        F.Step_Tempo.Value = Today.Add(New TimeSpan(1, 2, 3))
        F.Combo_PULSE.SelectedIndex = 2
        F.CheckState_WaitTemp.Checked = True
        F.CheckState_NEXT.Checked = True
        Premi(F.PictureBox8)
        Premi(F.btn_NewIngrediente)
        F.Step_Ingrediente.Text = "Farina"
        F.Step_Quantita.Value = 500
        ' Measure index 1 reads back as TipoMisura 1. The text returns upper-cased, as FARINA.
        F.Combobox_Step_Quantita.SelectedIndex = 1
        ' Entered right after step 1, so the ingredient's StepRiferimento reads back as 1.
        Premi(F.PictureBox8)

        ' Step 2: PULSE SPEED, which needs a temperature, here a negative one.
        Premi(F.btn_NewStep)
        ' Tool index 2 is stored as FRUSTA.
        F.Step_Utensile.SelectedIndex = 2
        F.CheckState_Time.Checked = True
        F.Step_Tempo.Value = Today.AddSeconds(30)
        F.CheckState_Temp.Checked = True
        F.Step_SetTemperatura.Value = -10
        ' Speed index 0 reads back as Velocita 0.
        F.ComboBox_Velocita.SelectedIndex = 0
        ' Pulse, wait and next, set in step 1, are not carried over: they read back as 0, False
        ' and False, and the -10 keeps its sign.
        Premi(F.PictureBox8)

        ' Step 3: special function 1, with an ingredient counted in pieces.
        Premi(F.btn_NewStep)
        ' Tool index 6 is stored as VAPORIERA.
        F.Step_Utensile.SelectedIndex = 6
        F.ComboBox_Special.SelectedIndex = 1
        Premi(F.PictureBox8)
        Premi(F.btn_NewIngrediente)
        F.Step_Ingrediente.Text = "Uova"
        F.Step_Quantita.Value = 2
        F.Combobox_Step_Quantita.SelectedIndex = 2
        ' Entered after step 3, so StepRiferimento is 3; measure index 2 gives TipoMisura 2.
        Premi(F.PictureBox8)

        ' Ending the recipe writes the file and returns to the main panel.
        Premi(F.btn_EndMemorizza)
        Assert.True(F.GroupBox_Principale.Visible)
        Assert.Equal("<H><U>001", RigheFile(Card)(0))

        ' The name is passed upper-cased, as it is stored.
        SD_card_LeggiRicetta_da_File(PATH_SAVE_RICETTA, "PASTA")
        Assert.Equal("AL POMODORO", DescrizioneNuovaRicetta)
        ' Three steps and two ingredients, in the order entered.
        Assert.Equal((3, 2), (IndiceGenerale_StepRicetta, IndiceGenerale_StepIngrediente))
        With Array_StepRicetta(0)
            Assert.Equal(("LAMA", 5, New TimeSpan(1, 2, 3), 255), (.Utensile, .Velocita, .Tempo.TimeOfDay, .Temperatura))
            Assert.Equal((2, True, True, 0), (.Pulse, .WaitTemp, .FunzioneNext, .FunzioniSpeciali))
        End With
        With Array_StepRicetta(1)
            Assert.Equal(("FRUSTA", 0, -10, 0, False, False), (.Utensile, .Velocita, .Temperatura, .Pulse, .WaitTemp, .FunzioneNext))
        End With
        Assert.Equal(("VAPORIERA", 1), (Array_StepRicetta(2).Utensile, Array_StepRicetta(2).FunzioniSpeciali))
        Assert.Equal(("FARINA", 500, 1, 1), (Array_StepIngredienti(0).Ingrediente, Array_StepIngredienti(0).Quantita, Array_StepIngredienti(0).TipoMisura, Array_StepIngredienti(0).StepRiferimento))
        Assert.Equal(("UOVA", 2, 2, 3), (Array_StepIngredienti(1).Ingrediente, Array_StepIngredienti(1).Quantita, Array_StepIngredienti(1).TipoMisura, Array_StepIngredienti(1).StepRiferimento))
    End Sub

    <Fact>
    Sub NuovaRicetta_PrendeIlPrimoPostoLiberoPoiSiAccodaEContaLeRicette()
        Dim Card As String = NuovaCard()
        Avvia()
        Directory.CreateDirectory(Path.Combine(Card, "USER"))
        ' Record 0 has no name, so it is the free place that SECONDA takes. PRIMA is record 1, so
        ' TERZA goes after it.
        File.WriteAllLines(Path.Combine(Card, "USER", "USER.XML"), {"<H><U>001", "<R>0<Y>__#<K>__#<W>00<Z>00<O>00", "<S>0<L>__#", "<R>1<Y>PRIMA__#<K>__#<W>00<Z>00<O>00"})

        SalvaRicetta("SECONDA")
        SalvaRicetta("TERZA")

        Assert.Equal({"SECONDA", "PRIMA", "TERZA"}, NomiSullaCard())
        ' The count includes the hand-written PRIMA.
        Assert.Equal(3, IndiceGenerale_Ricette)
        ' 84 lines = the header and PRIMA's single hand-written line, plus 41 lines for each of
        ' the two recipes the program wrote. Record 0's two lines are replaced by SECONDA.
        Assert.Equal(2 + 41 * 2, RigheFile(Card).Length)
    End Sub

    <Fact>
    Sub UnNomeGiaSullaCard_ERifiutato()
        NuovaCard()
        Avvia()
        ' Saved as Pizza and listed as PIZZA, because names are stored upper-cased.
        SalvaRicetta("Pizza")

        Assert.Equal({"PIZZA"}, NomiSullaCard())
        ' False means the name is already on the card; the match ignores surrounding spaces and
        ' case, while a different name gives True.
        Assert.False(ControllaPresenzaRicetta(" pizza "))
        Assert.True(ControllaPresenzaRicetta("Pizze"))
    End Sub

    <Fact>
    Sub ModificaRicetta_SalvaLaRicettaCambiataAlSuoPosto()
        NuovaCard()
        Dim F As Form1 = Avvia()
        SalvaRicetta("PRIMA")
        ' Only SECONDA gets speed 0 and temperature 80, so its edit can be told apart from the
        ' others.
        SalvaRicetta("SECONDA", 0, 80)
        SalvaRicetta("TERZA")

        Premi(F.btn_Modifica)
        Premi(F.PictureBox6)
        Premi(F.PictureBox6)
        ' After two presses of PictureBox6, ENTER opens SECONDA, as its description shows.
        Premi(F.PictureBox8)
        Assert.Equal("DI SECONDA", F.TextBox2.Text)
        F.TextBox2.Text = "Cambiata"
        Premi(F.PictureBox8)

        ' Modify step: the stored PULSE SPEED comes back as it was.
        F.ListSelMod.SelectedIndex = 1
        ' ListSelMod entry 1 modifies a step. The entries used in these tests are 0 new step, 1
        ' modify step, 3 new ingredient and 6 save recipe.
        Premi(F.PictureBox8)
        ' The stored Velocita 0 maps back to list index 0.
        Assert.Equal(0, F.ComboBox_Velocita.SelectedIndex)
        F.Step_SetTemperatura.Value = 90
        ' Only the temperature changes, and speed 0 is saved again with it.
        Premi(F.PictureBox8)

        ' New ingredient on the only step.
        F.ListSelMod.SelectedIndex = 3
        ' The recipe has one step, so the new ingredient refers to step 1.
        Premi(F.PictureBox8)
        F.Step_Ingrediente.Text = "Sale"
        F.Step_Quantita.Value = 5
        Premi(F.PictureBox8)

        F.ListSelMod.SelectedIndex = 6
        Premi(F.PictureBox8)
        Assert.True(F.GroupBox_Principale.Visible)

        ' The edit is written in place: order and count stay the same.
        Assert.Equal({"PRIMA", "SECONDA", "TERZA"}, NomiSullaCard())
        Assert.Equal(3, IndiceGenerale_Ricette)
        SD_card_LeggiRicetta_da_File(PATH_SAVE_RICETTA, "SECONDA")
        Assert.Equal(("SECONDA", "CAMBIATA"), (NomeNuovaRicetta, DescrizioneNuovaRicetta))
        Assert.Equal((0, 90), (Array_StepRicetta(0).Velocita, Array_StepRicetta(0).Temperatura))
        ' One ingredient, where the saved recipe had none.
        Assert.Equal(1, IndiceGenerale_StepIngrediente)
        Assert.Equal(("SALE", 5, 1), (Array_StepIngredienti(0).Ingrediente, Array_StepIngredienti(0).Quantita, Array_StepIngredienti(0).StepRiferimento))
    End Sub

    <Fact>
    Sub ModificaRicetta_UtensileIgnotoMostraIlPrimoEUnNuovoStepConfermatoRestaDopoEsc()
        NuovaCard()
        Dim F As Form1 = Avvia()
        ' MACINA is not one of the tool list entries.
        SalvaRicetta("IGNOTO", Utensile:="MACINA")

        Premi(F.btn_Modifica)
        F.ListBox1.SelectedIndex = 0
        Premi(F.PictureBox8)
        Premi(F.PictureBox8)

        ' The stored tool is not in the list: the first tool replaces the one left on screen.
        F.Step_Utensile.SelectedIndex = 2
        F.ListSelMod.SelectedIndex = 1
        Premi(F.PictureBox8)
        ' Loading the step set index 1 over the 2 chosen just before.
        Assert.Equal(1, F.Step_Utensile.SelectedIndex)
        ' ESC returns to the action list for the next choice.
        Premi(F.PictureBox1)

        ' A new step confirmed with ENTER, then ESC on the panel that follows.
        F.ListSelMod.SelectedIndex = 0
        Premi(F.PictureBox8)
        F.Step_Utensile.SelectedIndex = 3
        F.CheckState_Time.Checked = True
        F.Step_Tempo.Value = Today.AddSeconds(60)
        Premi(F.PictureBox8)
        ' ESC after a confirmed step keeps that step: the count goes from 1 to 2, and the step is
        ' last, at index 1.
        Premi(F.PictureBox1)
        Assert.True(F.GroupBox_Modify2.Visible)
        Assert.Equal(2, IndiceGenerale_StepRicetta)
        ' Tool index 3 is stored as MESCOLATORE.
        Assert.Equal("MESCOLATORE", Array_StepRicetta(1).Utensile)
    End Sub

    <Fact>
    Sub ModificaRicetta_ConVentiStepEVentiIngredientiNonNeApreAltri()
        NuovaCard()
        Dim F As Form1 = Avvia()
        ' Fills all 20 step slots and all 20 ingredient slots of the fixed tables.
        SalvaRicetta("PIENA", Passi:=20, Ingredienti:=20)

        Premi(F.btn_Modifica)
        F.ListBox1.SelectedIndex = 0
        Premi(F.PictureBox8)
        Premi(F.PictureBox8)
        ' Both new step (0) and new ingredient (3) stay on the action panel when the tables are
        ' full.
        For Each Azione In {0, 3}
            F.ListSelMod.SelectedIndex = Azione
            Premi(F.PictureBox8)
            Assert.True(F.GroupBox_Modify2.Visible)
        Next
        ' Nothing was added, and the last ingredient slot is untouched.
        Assert.Equal((20, 20), (IndiceGenerale_StepRicetta, IndiceGenerale_StepIngrediente))
        Assert.Equal("INGREDIENTE 20", Array_StepIngredienti(19).Ingrediente)
    End Sub

    <Fact>
    Sub CancellaRicette_TogliLeSpuntateEAbbassaIlConteggio()
        Dim Card As String = NuovaCard()
        Dim F As Form1 = Avvia()
        SalvaRicetta("PRIMA")
        SalvaRicetta("SECONDA")
        SalvaRicetta("TERZA")

        Premi(F.btn_Cancella)
        ' Indices 0 and 2 are PRIMA and TERZA, in save order.
        F.CheckedListBox1.SetItemChecked(0, True)
        F.CheckedListBox1.SetItemChecked(2, True)
        ' What ENTER does once both questions are answered Yes.
        Array_NomiRicetteDaCancellare.Clear()
        Array_NomiRicetteDaCancellare.AddRange(F.CheckedListBox1.CheckedItems)
        ' The routine rewrites the file without the listed names and returns True on success.
        Assert.True(SD_card_CancellaRicette_Esistenti(PATH_SAVE_RICETTA))

        Assert.Equal({"SECONDA"}, NomiSullaCard())
        Assert.Equal(1, IndiceGenerale_Ricette)
        ' The header line plus SECONDA's 41 lines.
        Assert.Equal(1 + 41, RigheFile(Card).Length)
    End Sub

    <Fact>
    Sub FrmSel_SDCard_OkSceglieLaCardEAnnullaNonConferma()
        Dim Prima As String = NuovaCard()
        Dim Seconda As String = NuovaCard()
        ' Two folders act as two cards and are listed in this order.
        Environment.SetEnvironmentVariable("SD_CARDS", Prima & ":" & Seconda)
        ' Fills Array_DriveRemovibili, which the dialog lists when it becomes visible.
        Assert.True(SD_card_TabellaDrive_Removibili(False))

        Conferma_SDCard = False
        Dim Dialogo As New FrmSel_SDCard
        Dialogo.Show()
        Premi(Dialogo.btn_Annulla)
        Assert.False(Conferma_SDCard)

        ' A new dialog is needed because Close on the first, shown modeless, disposed it.
        Dialogo = New FrmSel_SDCard
        Dialogo.Show()
        Assert.Equal(2, Dialogo.Lista.Items.Count)
        Dialogo.Lista.SelectedIndex = 1
        Premi(Dialogo.btn_OK)
        Assert.True(Conferma_SDCard)
        ' The chosen root ends in the separator, as DriveInfo.Name does.
        Assert.Equal(Seconda & Path.DirectorySeparatorChar, Drive_Card_Select)
    End Sub

End Class
