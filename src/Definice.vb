Imports System.Globalization

Module Definice
    Public AppPath As String = Application.StartupPath
    Public IBM As Boolean = (GetINIString("setup", "ibm", "0", AppPath & "\setup.ini") = "1")
    ' Last place of the error dialog; empty until the first one is shown.
    Public chybaPos As Point
    Public klient As New TKlient
    Public vyuka_form As FVyuka

    ' Regional settings handed to the lesson module.
    Public currency_symbol As String = RegionInfo.CurrentRegion.CurrencySymbol
    Public isMetric As Boolean = RegionInfo.CurrentRegion.IsMetric
    Public list_separator As String = CultureInfo.CurrentCulture.TextInfo.ListSeparator
    Public date_separator As String = CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
    Public date_format As String = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
    Public time_format As String = CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
    Public group_separator As String = CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator

    Public Sub Main()
        ' The form's message loop runs only when spust_lekci returned a lesson; otherwise Main
        ' ends once the error dialog is closed.
        If spust_lekci(GetUrlParams()) IsNot Nothing Then Application.Run(vyuka_form)
    End Sub

    ' Starts the lesson of a link edu-learning:<id_modul>/<typ_modul>/<id_lekce>/<poradi>/<pocet_ukolu>/<soubor>/
    ' and returns it, or Nothing when there is no full link or the lesson could not be opened.
    Public Function spust_lekci(ByVal parametry() As String) As TVyukaOffice
        ' A link such as "1/2/7/1/3/lekce.txt/" splits on "/" into seven parts, the last one
        ' empty, so it passes this check; fewer than six parts means there is no file name at
        ' index 5.
        If parametry.Length < 6 Then
            ShowError("Lekci lze spustit jen odkazem edu-learning.")
            Return Nothing
        End If
        Dim lekce As New TLekce
        ' The text parts are converted to Integer on assignment, so a non-numeric part raises an
        ' exception here instead of showing the error dialog.
        lekce.ID = parametry(2)
        lekce.Poradi = parametry(3)
        lekce.Pocet_Ukolu = parametry(4)
        lekce.Soubor = GetDocumentsPath() & "\" & klient.GetDocFolder & "\" & parametry(5)
        ' The lesson resumes at the last task stored in the client's log for this lesson id, or at
        ' task 1 when the log has no row for it.
        lekce.Stav_Lekce = klient.get_stav_lekce(lekce.ID)

        ' The form is created and stored globally before its lesson object, because the form's
        ' handlers reach the lesson through vyuka.
        vyuka_form = New FVyuka
        If IBM Then
            vyuka_form.vyuka = New TVyukaIbm(parametry(0), parametry(1), 0, lekce)
        Else
            vyuka_form.vyuka = New TVyukaOffice(parametry(0), parametry(1), 0, lekce)
        End If
        ' The window is shown before Initialize runs. When Initialize fails, error dialog 1 is
        ' shown and Nothing is returned, but vyuka_form stays set, which is why the tests dispose
        ' it.
        vyuka_form.vyuka.nacti_lokalizaci()
        vyuka_form.Show()
        If vyuka_form.vyuka.Initialize() Then Return vyuka_form.vyuka
        vyuka_form.vyuka.ShowChybaDlg(1)
        Return Nothing
    End Function
End Module

Public Class TLekce
    Public ID As Integer
    Public Poradi As Integer
    Public Soubor As String
    Public Pocet_Ukolu As Integer
    Public Stav_Lekce As Integer
End Class

Public Class MyException
    Inherits Exception
End Class
