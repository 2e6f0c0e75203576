Imports System.Reflection

' The tests share the program's globals (Definice), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Pomoc
    ' A fresh documents and appdata folder named by setup.ini, with the lesson document
    ' edu-learning\lekce.txt holding the given lines.
    Public Function priprav(ByVal ibm As Boolean, ByVal ParamArray radky() As String) As String
        Dim koren As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(koren & "/doc/edu-learning")
        IO.File.WriteAllText(AppPath & "/setup.ini", "[setup]" & vbLf & "documents_path=" & koren & "/doc" & vbLf & "appdata_path=" & koren & "/app" & vbLf)
        IO.File.WriteAllLines(koren & "/doc/edu-learning/lekce.txt", radky)
        Definice.IBM = ibm
        chybaPos = Point.Empty
        Return koren & "/doc/edu-learning/lekce.txt"
    End Function

    ' Starts lesson 1 (id 7) of three tasks with the module of typ_modul, as the link does.
    Public Function spust(ByVal typ_modul As Integer) As TVyukaOffice
        Return spust_lekci(("1/" & typ_modul & "/7/1/3/lekce.txt/").Split("/"c))
    End Function

    ' Runs akce on the modal dialog of type T once it is shown, and gives back what the
    ' dialog showed.
    Public Function pri_dialogu(Of T As Form)(ByVal akce As Action(Of T)) As Func(Of String)
        Dim text As String = Nothing
        Dim casovac As New Timer
        casovac.Interval = 50
        AddHandler casovac.Tick, Sub()
                                     For Each f As Form In Application.OpenForms
                                         If TypeOf f Is T AndAlso f.Modal Then
                                             casovac.Dispose()
                                             text = String.Join("|", f.Controls.Cast(Of Control).Select(Function(c) c.Text))
                                             akce(f)
                                             Exit For
                                         End If
                                     Next
                                 End Sub
        casovac.Start()
        Return Function() text
    End Function

    ' Raises a control's own event (OnClick, OnKeyDown, ...) as a user's action would.
    Public Sub vyvolej(ByVal c As Control, ByVal udalost As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(udalost, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {e})
    End Sub

    Public Function modul(ByVal vyuka As TVyuka) As Object
        Return GetType(TVyuka).GetField("lekce_dll", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(vyuka)
    End Function
End Module
