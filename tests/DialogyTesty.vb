''' <summary>
''' Tests the error dialog FChyba and the ShowError, ShowOK and ShowYesNo helpers by answering each
''' modal dialog from a timer set up with pri_dialogu before the blocking call. The timer has to be
''' started first because the dialog call returns only after the timer's action closes it. The first
''' test checks that OK, Enter and Escape give OK and that the help button gives Retry, in both IBM
''' and normal mode. The second checks that a dragged dialog reopens where it was left, through the
''' shared chybaPos. The third checks that each message box shows its text and returns the answer
''' chosen.
''' </summary>
Public Class DialogyTesty
    <Fact>
    Public Sub FChyba_dava_OK_a_s_napovedou_Retry()
        For Each ibm As Boolean In New Boolean() {False, True}
            priprav(ibm)
            Dim vysledky As New List(Of Object)
            Dim sirka As Integer
            ' There are four actions, one per ShowDialog call, and the results are expected in the
            ' same order at the Assert below.
            For Each akce As Action(Of FChyba) In New Action(Of FChyba)() {
                    Sub(f) vyvolej(f.BOK, "OnClick", EventArgs.Empty),
                    Sub(f) vyvolej(f, "OnKeyDown", New KeyEventArgs(Keys.Enter)),
                    Sub(f) vyvolej(f, "OnKeyDown", New KeyEventArgs(Keys.Escape)),
                    Sub(f)
                        ' The width is read before the click closes the dialog. The check below
                        ' requires 130 in IBM mode and any other width otherwise.
                        sirka = f.BSupport.Width
                        vyvolej(f.BSupport, "OnClick", EventArgs.Empty)
                    End Sub}
                pri_dialogu(akce)
                Using fChyba As New FChyba
                    vysledky.Add(fChyba.ShowDialog("text", True))
                End Using
            Next
            Assert.Equal(New Object() {DialogResult.OK, DialogResult.OK, DialogResult.OK, DialogResult.Retry}, vysledky)
            Assert.Equal(ibm, sirka = 130)
        Next
    End Sub

    <Fact>
    Public Sub FChyba_se_otevre_kde_ji_uzivatel_nechal()
        priprav(False)
        Dim zacatek, konec, dalsi As Point
        ' The cursor moves from (300,300) to (340,320) while the left button is held on TitleBar,
        ' so the dialog should move by (40,20).
        pri_dialogu(Of FChyba)(Sub(f)
                                   zacatek = f.Location
                                   Cursor.Position = New Point(300, 300)
                                   vyvolej(f.TitleBar, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                   Cursor.Position = New Point(340, 320)
                                   vyvolej(f.TitleBar, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 0, 0, 0))
                                   vyvolej(f.TitleBar, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                   konec = f.Location
                                   ' Setting DialogResult closes the modal dialog.
                                   f.DialogResult = DialogResult.OK
                               End Sub)
        Using fChyba As New FChyba
            fChyba.ShowDialog("prvni")
        End Using
        ' priprav reset chybaPos only before the first dialog, so this one must open where the
        ' first was left.
        pri_dialogu(Of FChyba)(Sub(f)
                                   dalsi = f.Location
                                   f.DialogResult = DialogResult.OK
                               End Sub)
        Using fChyba As New FChyba
            fChyba.ShowDialog("druha")
        End Using
        Assert.Equal(zacatek + New Size(40, 20), konec)
        Assert.Equal(konec, dalsi)
    End Sub

    <Fact>
    Public Sub Zpravy_ukazou_text_a_vrati_odpoved()
        ' The returned function is read after the call. It gives the dialog's control texts joined
        ' with "|", so Contains finds the message.
        Dim zprava = pri_dialogu(Of FSplashErr)(Sub(f) f.Controls.OfType(Of Button).First.PerformClick())
        ShowError("chyba")
        Assert.Contains("chyba", zprava())
        zprava = pri_dialogu(Of FSplashOK)(Sub(f) f.Controls.OfType(Of Button).First.PerformClick())
        ShowOK("hotovo")
        Assert.Contains("hotovo", zprava())
        For Each odpoved As DialogResult In New DialogResult() {DialogResult.Yes, DialogResult.No}
            pri_dialogu(Of FSplashYesNo)(Sub(f) f.Controls.OfType(Of Button).First(Function(b) b.Text = If(odpoved = DialogResult.Yes, "Ano", "Ne")).PerformClick())
            Assert.Equal(odpoved, ShowYesNo("dotaz"))
        Next
    End Sub
End Class
