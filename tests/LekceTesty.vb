''' <summary>
''' Runs whole lessons through spust_lekci against a text document in a fresh temporary folder made
''' by priprav. A task N counts as done when the document holds "lekce 1 ukol N", and the reached
''' task is read back from the log with get_stav_lekce(7). Dialogs that the lesson opens are
''' answered in advance with pri_dialogu. Each test disposes the global vyuka_form so the next spust
''' starts with a new window. The tests cover starting, resuming, checking, automatic tasks in IBM
''' mode, replay, closing and failed starts.
''' </summary>
Public Class LekceTesty
    ''' <summary>
    ''' Module types 2 and 102 must both open the same three-task lesson.
    ''' </summary>
    <Theory>
    <InlineData(2)>
    <InlineData(102)>
    Public Sub Lekce_se_spusti_z_odkazu(ByVal typ_modul As Integer)
        priprav(False)
        Dim vyuka As TVyukaOffice = spust(typ_modul)
        ' The label shows the lesson's order 1 from the link, current task 1 and task count 3.
        Assert.Equal("Lekce 1|1|3", vyuka_form.lLekce.Text & "|" & vyuka_form.lUkol.Text & "|" & vyuka_form.lPocet.Text)
        Assert.Equal(50, vyuka_form.ProgressBarValue.Width)
        Assert.False(vyuka_form.lock)
        ' The fresh log had no rows, so the first row got id Count + 1 = 1.
        Assert.Equal(1, vyuka.id_log)
        vyuka_form.Dispose()
    End Sub

    <Fact>
    Public Sub Bez_odkazu_ukaze_chybu()
        Dim zprava = pri_dialogu(Of FSplashErr)(Sub(f) f.DialogResult = DialogResult.OK)
        ' An empty array has length 0, which is less than 6, so the error is shown, Nothing is
        ' returned and no window is made.
        Assert.Null(spust_lekci(New String() {}))
        Assert.Contains("odkazem", zprava())
    End Sub

    <Fact>
    Public Sub Lekce_pokracuje_od_dosazeneho_ukolu()
        Dim dokument As String = priprav(False)
        ' A stored row with stav 3 makes the lesson resume at task 3, and tasks 1 and 2 are
        ' replayed into the empty document first.
        klient.insert_log_lekce(7, 3)
        spust(1)
        Assert.Equal(New String() {"lekce 1 ukol 1", "lekce 1 ukol 2"}, IO.File.ReadAllLines(dokument))
        Assert.Equal("3", vyuka_form.lUkol.Text)
        vyuka_form.Dispose()
    End Sub

    <Fact>
    Public Sub Kontrola_posune_hotovy_ukol_a_chybu_ukaze()
        ' Tasks 1 and 3 are already done, but task 2 is not.
        priprav(False, "lekce 1 ukol 1", "lekce 1 ukol 3")
        spust(2)
        vyuka_form.BKontrola.PerformClick()
        Assert.Equal("2", vyuka_form.lUkol.Text)
        Assert.Equal(2, klient.get_stav_lekce(7))
        Dim chyba = pri_dialogu(Of FChyba)(Sub(f) vyvolej(f.BOK, "OnClick", EventArgs.Empty))
        ' Task 2 fails: the error text is get_error's head for task 2 followed by the module's
        ' missing-line message, and the task stays at 2.
        vyuka_form.BKontrola.PerformClick()
        Assert.Contains("Chyba v úkolu 2: V dokumentu chybí řádek ""lekce 1 ukol 2""", chyba())
        Assert.Equal("2", vyuka_form.lUkol.Text)
        ' Clicks do nothing while the window is locked.
        vyuka_form.lock = True
        vyuka_form.BKontrola.PerformClick()
        Assert.Equal("2", vyuka_form.lUkol.Text)
        vyuka_form.Dispose()
    End Sub

    <Fact>
    Public Sub Hotova_lekce_uz_nic_nekontroluje()
        Dim dokument As String = priprav(False)
        Dim vyuka As TVyukaOffice = spust(2)
        ' Three performed tasks move the stored stav to 4, one past the last task.
        vyuka.proved_ukol()
        vyuka.proved_ukol()
        vyuka.proved_ukol()
        Assert.Equal(4, klient.get_stav_lekce(7))
        ' Once the lesson is finished, neither checking nor performing does anything: the document
        ' keeps 3 lines and the label stays at 3.
        vyuka.zkontroluj_ukol()
        vyuka.proved_ukol()
        Assert.Equal(3, IO.File.ReadAllLines(dokument).Length)
        Assert.Equal("3", vyuka_form.lUkol.Text)
        vyuka_form.Dispose()
    End Sub

    <Fact>
    Public Sub Ibm_provede_ukol_sam()
        Dim dokument As String = priprav(True)
        Assert.IsType(Of TVyukaIbm)(spust(1))
        ' IBM mode widens the left panel to 178 and gives the right panel a background image.
        Assert.Equal(178, vyuka_form.PanelLeft.Width)
        Assert.NotNull(vyuka_form.PanelRight.BackgroundImage)
        vyvolej(vyuka_form.BSupport, "OnMouseEnter", EventArgs.Empty)
        Assert.Equal("Automaticky provést úkol.", vyuka_form.ToolTip.GetToolTip(vyuka_form.BSupport))
        ' In IBM mode the help label performs the current task itself, so the lesson moves on to
        ' task 2.
        vyvolej(vyuka_form.BSupport, "OnClick", EventArgs.Empty)
        Assert.Equal("2", vyuka_form.lUkol.Text)
        ' The error dialog's help button does the task too.
        pri_dialogu(Of FChyba)(Sub(f) vyvolej(f.BSupport, "OnClick", EventArgs.Empty))
        vyuka_form.BKontrola.PerformClick()
        Assert.Equal("3", vyuka_form.lUkol.Text)
        Assert.Equal(New String() {"lekce 1 ukol 1", "lekce 1 ukol 2"}, IO.File.ReadAllLines(dokument))
        vyuka_form.Dispose()
    End Sub

    <Fact>
    Public Sub Reset_lekce_se_zepta_a_prehraje_ukoly()
        Dim dokument As String = priprav(False, "lekce 1 ukol 1")
        Dim vyuka As TVyukaOffice = spust(2)
        vyuka.zkontroluj_ukol()
        ' The check moved the lesson to task 2. Emptying the document means the reset has
        ' something to replay.
        IO.File.WriteAllText(dokument, "")
        pri_dialogu(Of FResetLekce)(Sub(f) f.DialogResult = DialogResult.No)
        vyvolej(vyuka_form.BSupport, "OnClick", EventArgs.Empty)
        Assert.Equal("", IO.File.ReadAllText(dokument))
        pri_dialogu(Of FResetLekce)(Sub(f) f.DialogResult = DialogResult.Yes)
        vyvolej(vyuka_form.BSupport, "OnClick", EventArgs.Empty)
        ' Answering Yes replays only the tasks before the current one, so the document holds task
        ' 1 and the lesson stays at 2.
        Assert.Equal(New String() {"lekce 1 ukol 1"}, IO.File.ReadAllLines(dokument))
        Assert.Equal("2", vyuka_form.lUkol.Text)
        ' A document that is no longer open cannot be replayed.
        modul(vyuka).CloseDocumentWithReleaseApp()
        pri_dialogu(Of FResetLekce)(Sub(f) f.DialogResult = DialogResult.Yes)
        Dim chyba = pri_dialogu(Of FChyba)(Sub(f) f.DialogResult = DialogResult.OK)
        ' With the document closed, even a Yes answer ends in an error dialog containing text 41.
        vyuka.BSupport_Click()
        Assert.Contains(get_localization_text(41), chyba())
        vyuka_form.Dispose()
    End Sub

    <Fact>
    Public Sub Zavreni_okna_ukonci_lekci()
        priprav(False, "lekce 1 ukol 1")
        Dim vyuka As TVyukaOffice = spust(2)
        vyuka.zkontroluj_ukol()
        Dim dll As Object = modul(vyuka)
        ' Closing the window closes the module and clears lekce_dll, while the log keeps the
        ' reached task 2.
        vyuka_form.Close()
        Assert.False(dll.IsOpened)
        Assert.Null(modul(vyuka))
        Assert.Equal(2, klient.get_stav_lekce(7))
    End Sub

    <Fact>
    Public Sub Chyby_podle_typu_modulu()
        Dim texty As New List(Of String)
        ' Two module types times three operations give six texts, expected to contain localization
        ' texts 36 to 41 in that order.
        For Each typ_modul As Integer In New Integer() {1, 5}
            Dim vyuka As New TVyukaOffice(1, typ_modul, 0, New TLekce)
            For operace As Integer = 1 To 3
                Dim chyba = pri_dialogu(Of FChyba)(Sub(f) f.DialogResult = DialogResult.OK)
                vyuka.ShowChybaDlg(operace)
                texty.Add(chyba())
            Next
        Next
        For i As Integer = 0 To 5
            Assert.Contains(get_localization_text(36 + i), texty(i))
        Next
    End Sub

    <Fact>
    Public Sub Lekce_se_neotevre_bez_dokumentu_nebo_logu()
        Dim dokument As String = priprav(False)
        ' Without the document Initialize fails, so spust returns Nothing and the error holds text
        ' 39.
        IO.File.Delete(dokument)
        Dim chyba = pri_dialogu(Of FChyba)(Sub(f) f.DialogResult = DialogResult.OK)
        Assert.Null(spust(2))
        Assert.Contains(get_localization_text(39), chyba())
        vyuka_form.Dispose()
        ' The log cannot be written where a file stands in place of its folder.
        dokument = priprav(False)
        ' This relies on priprav writing "appdata_path=.../app" followed by LF. The log folder now
        ' lies under a file, so writing the log fails, insert_log_lekce returns -1, a message box
        ' with text 18 appears and the start fails.
        IO.File.WriteAllText(AppPath & "/setup.ini", IO.File.ReadAllText(AppPath & "/setup.ini").Replace("/app" & vbLf, "/doc/edu-learning/lekce.txt" & vbLf))
        ' MsgBox is Mono's MessageBoxForm, which keeps its text in msgbox_text.
        Dim zprava As String = Nothing
        pri_dialogu(Of Form)(Sub(f)
                                 ' The "?." gives Nothing when the field is absent, so the Assert
                                 ' fails instead of throwing inside the timer.
                                 zprava = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)
                                 f.Close()
                             End Sub)
        chyba = pri_dialogu(Of FChyba)(Sub(f) f.DialogResult = DialogResult.OK)
        Assert.Null(spust(2))
        Assert.Equal(-1, vyuka_form.vyuka.id_log)
        Assert.Equal(get_localization_text(18), zprava)
        vyuka_form.Dispose()
    End Sub
End Class
