' Stand-in for the lesson modules (kod_*.dll, testing_*.dll), which drive Office programs that
' these machines lack. The lesson's document is a text file: task N of lesson P is done when a
' line "lekce P ukol N" stands in it.
Public Class Modul
    ' Settings handed over by the program.
    Public currency_symbol, date_separator, date_format, time_format, group_separator, list_separator As String
    Public isMetric As Boolean
    Public service_path, documents_path As String
    Private soubor As String
    Private otevren As Boolean

    ' Opens the document when it exists.
    Public Function CreateApplication(ByVal _soubor As String, ByVal poradi As Integer, ByVal form As Object, Optional ByVal ukol As Integer = 0) As Boolean
        soubor = _soubor
        otevren = IO.File.Exists(soubor)
        Return otevren
    End Function

    ' The environment is right when the document can be written.
    Public Function OverProstredi() As Boolean
        Try
            IO.File.Open(soubor, IO.FileMode.Open, IO.FileAccess.ReadWrite).Close()
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function IsOpened() As Boolean
        Return otevren
    End Function

    ' A text document has nothing to bring to the task or to focus.
    Public Sub aktualizuj(ByVal poradi As Integer, ByVal ukol As Integer)
    End Sub

    Public Sub SetFocus()
    End Sub

    Private Function radek(ByVal poradi As Integer, ByVal ukol As Integer) As String
        Return "lekce " & poradi & " ukol " & ukol
    End Function

    Public Sub ProvedUkol(ByVal poradi As Integer, ByVal ukol As Integer)
        If ZkontrolujUkol(poradi, ukol) <> "" Then IO.File.AppendAllText(soubor, radek(poradi, ukol) & vbCrLf)
    End Sub

    ' "" when the task is done, else which line is missing.
    Public Function ZkontrolujUkol(ByVal poradi As Integer, ByVal ukol As Integer) As String
        If Array.IndexOf(IO.File.ReadAllLines(soubor), radek(poradi, ukol)) >= 0 Then Return ""
        Return "V dokumentu chybí řádek """ & radek(poradi, ukol) & """."
    End Function

    Public Sub CloseDocumentWithReleaseApp()
        otevren = False
    End Sub

    Public Sub CloseApplication()
        otevren = False
    End Sub
End Class

Namespace kod_excel
    Public Class DefiniceExcel
        Inherits Modul
    End Class
End Namespace
Namespace kod_word
    Public Class DefiniceWord
        Inherits Modul
    End Class
End Namespace
Namespace kod_powerpoint
    Public Class DefinicePowerPoint
        Inherits Modul
    End Class
End Namespace
Namespace kod_windows
    Public Class DefiniceWindows
        Inherits Modul
    End Class
End Namespace
Namespace kod_outlook
    Public Class DefiniceOutlook
        Inherits Modul
    End Class
End Namespace
Namespace testing_excel
    Public Class DefiniceExcel
        Inherits Modul
    End Class
End Namespace
Namespace testing_word
    Public Class DefiniceWord
        Inherits Modul
    End Class
End Namespace
