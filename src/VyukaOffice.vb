''' <summary>
''' Runs a lesson made of numbered tasks by loading a module assembly, chosen by typ_modul at run
''' time, and driving it through late-bound calls on lekce_dll. Initialize sets ukol from the saved
''' lesson state, opens the document with nahraj_dokument, replays earlier tasks with proved_ukoly
''' and then opens a log record whose id_log later gates update_log_lekce. TVyukaOffice adds doing
''' and checking the current task, which moves ukol forward and writes progress to the log.
''' TVyukaIbm makes the support button perform the task instead of resetting the lesson. konec
''' closes and releases the module.
''' </summary>
Public Class TVyuka
    Protected id_modul As Integer
    Protected id_help As Integer
    Protected typ_modul As Integer
    Public lekce As TLekce
    ''' <summary>
    ''' Stays 0 until the ukol property accepts a value, which must be in the range 1 to Pocet_Ukolu
    ''' + 1.
    ''' </summary>
    Private _ukol As Integer = 0
    ''' <summary>
    ''' Highest task reached. It only grows through the ukol setter, and proved_ukoly replays tasks
    ''' 1 to max_ukol - 1.
    ''' </summary>
    Public max_ukol As Integer

    ''' <summary>
    ''' Created by reflection and typed Object, so every member used on it is resolved at run time
    ''' and a missing member raises an exception only when called.
    ''' </summary>
    Protected lekce_dll As Object
    ''' <summary>
    ''' Stays -1 until log_zacatek_lekce stores a record id. Initialize fails on a negative value,
    ''' and update_log_lekce writes only when it is positive.
    ''' </summary>
    Public id_log As Integer = -1

    Public Sub New(ByVal _id_modul As Integer, ByVal _typ_modul As Integer, ByVal _id_help As Integer, ByVal _lekce As TLekce)
        id_modul = _id_modul
        typ_modul = _typ_modul
        id_help = _id_help
        lekce = _lekce
    End Sub
    ''' <summary>
    ''' Values outside 1..Pocet_Ukolu+1 are ignored. Pocet_Ukolu+1 marks the lesson as finished: it
    ''' is stored and raises max_ukol, but no task is shown and the bar is not changed.
    ''' </summary>
    Protected Property ukol() As Object
        Get
            Return _ukol
        End Get
        Set(ByVal ukol As Object)
            If (ukol > 0) And (ukol <= lekce.Pocet_Ukolu + 1) Then
                _ukol = ukol
                If _ukol > max_ukol Then max_ukol = _ukol
                If ukol <= lekce.Pocet_Ukolu Then
                    zobraz_ukol()
                    vyuka_form.lUkol.Text = _ukol.ToString
                    ' Bar width is proportional to the task number. For example, with a 200-pixel
                    ' bar and 10 tasks, task 4 gives (200/10)*4 = 80.
                    vyuka_form.ProgressBarValue.Width = CInt((vyuka_form.ProgressBar.Width / lekce.Pocet_Ukolu) * _ukol)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hook for subclasses to display the current task. The ukol setter calls it before updating
    ''' the label and bar.
    ''' </summary>
    Public Overridable Sub zobraz_ukol()
    End Sub
    ''' <summary>
    ''' operace 1 to 3 picks the message, and typ_modul 1 uses its own set of texts. Any other
    ''' operace shows nothing. Any failure is rethrown as MyException.
    ''' </summary>
    Public Sub ShowChybaDlg(ByVal operace As Integer)
        Try
            Dim fChyba As New FChyba
            Select Case typ_modul
                Case 1
                    Select Case operace
                        Case 1
                            fChyba.ShowDialog(oServices.get_localization_text(36), False)
                        Case 2
                            fChyba.ShowDialog(oServices.get_localization_text(37), False)
                        Case 3
                            fChyba.ShowDialog(oServices.get_localization_text(38), False)
                    End Select
                Case Else
                    Select Case operace
                        Case 1
                            fChyba.ShowDialog(oServices.get_localization_text(39), False)
                        Case 2
                            fChyba.ShowDialog(oServices.get_localization_text(40), False)
                        Case 3
                            fChyba.ShowDialog(oServices.get_localization_text(41), False)
                    End Select
            End Select
            fChyba.Dispose()
        Catch : Throw New MyException
        End Try
    End Sub
    Public Overridable Function get_lekce_text()
        Return oServices.get_localization_text(42) & " " & lekce.Poradi
    End Function
    Public Overridable Function Initialize() As Boolean
        ' Setting ukol first fixes max_ukol before loading. For example, Stav_Lekce 5 gives ukol
        ' 5, and tasks 1 to 4 are replayed. A state of 0 is rejected by the setter, so max_ukol
        ' stays 0 and nothing is replayed.
        ukol = lekce.Stav_Lekce
        If nahraj_dokument(True) = True Then
            Application.DoEvents()
            vyuka_form.lLekce.Text = get_lekce_text()
            vyuka_form.lPocet.Text = lekce.Pocet_Ukolu

            ' Tasks are replayed before the log record is created, so a replay failure leaves no
            ' record. The record then stores the state the lesson was opened with.
            proved_ukoly()
            log_zacatek_lekce()
            If id_log < 0 Then
                MsgBox(oServices.get_localization_text(18))
                Return False 'ke chybe dojilo uz pri zalozeni lekce
            End If

            ' The form is unlocked only after loading, replay and logging have all succeeded.
            vyuka_form.lock = False 'takhle vytvoru konflikt s progresem stahovani
            lekce_dll.SetFocus()
            Application.DoEvents()
            Return True
        Else
            Return False
        End If
    End Function
    Protected Overridable Sub proved_ukoly()
        ' With max_ukol 0 or 1 there is no earlier task to replay.
        If max_ukol <= 1 Then Exit Sub
        Dim fProgress As New FProgress

        fProgress.max = max_ukol - 1
        fProgress.position = 0
        fProgress.Show()

        Application.DoEvents()

        Dim ukol As Integer
        Try
            ' The module performs each earlier task in order, so the document reaches the state
            ' expected at task max_ukol. Collection and finalizers are forced after each step so
            ' objects the module dropped are released before the next task.
            For ukol = 1 To max_ukol - 1
                lekce_dll.ProvedUkol(lekce.Poradi, ukol)
                fProgress.position = ukol

                Application.DoEvents()

                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()

                Application.DoEvents()

            Next

            ' Setting ukol again displays the furthest task through zobraz_ukol once the replay is
            ' done.
            Me.ukol = max_ukol

        Finally
            fProgress.Close()
            fProgress.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' With TestOpened False, the open check is skipped and nahraj_dokument(True) creates a fresh
    ''' module instance. With True, the existing instance only reopens its document.
    ''' </summary>
    Protected Sub znovu_proved_ukoly(ByVal dotaz As Boolean, Optional ByVal TestOpened As Boolean = True)
        If dotaz AndAlso FResetLekce.ShowDialog() <> Windows.Forms.DialogResult.Yes Then Exit Sub
        If (TestOpened = False OrElse lekce_dll.IsOpened) Then
            Try
                lekce_dll.CloseDocumentWithReleaseApp()
                If nahraj_dokument(Not TestOpened) = True Then
                    ' Returns to the furthest task reached, then replays the tasks before it.
                    Me.ukol = Me.max_ukol
                    proved_ukoly()
                Else
                    ' If the document cannot be reopened, the lesson form is closed.
                    vyuka_form.Close()
                    Exit Sub
                End If
            Catch ex As Exception
                'chybu nezobrazuju, objevi se sama
            End Try
        Else
            'k tomuto by asi nemelo dojit
            ShowChybaDlg(3)
        End If
    End Sub
    ''' <summary>
    ''' With reload_lekce, a new instance is created from an assembly in the startup folder. An
    ''' unknown typ_modul leaves lekce_dll as Nothing, so the CreateApplication call throws and the
    ''' function returns False.
    ''' </summary>
    Protected Function nahraj_dokument(ByVal reload_lekce As Boolean) As Boolean
        Try
            If reload_lekce Then
                lekce_dll = Nothing 'uvolnim, jinak mi dalsi loadnuti dllka vrati vzdycky to same jako prve
                Application.DoEvents()
                Select Case typ_modul
                    Case 1 'excel
                        Dim modul As System.Reflection.Assembly
                        modul = System.Reflection.Assembly.LoadFile(Application.StartupPath & "\kod_excel.dll")
                        lekce_dll = modul.CreateInstance("kod_excel.DefiniceExcel")
                    Case 2 'word
                        Dim modul As System.Reflection.Assembly
                        modul = System.Reflection.Assembly.LoadFile(Application.StartupPath & "\kod_word.dll")
                        lekce_dll = modul.CreateInstance("kod_word.DefiniceWord")
                    Case 3 'powerpoint
                        Dim modul As System.Reflection.Assembly
                        modul = System.Reflection.Assembly.LoadFile(Application.StartupPath & "\kod_powerpoint.dll")
                        lekce_dll = modul.CreateInstance("kod_powerpoint.DefinicePowerPoint")
                    Case 4 'windows
                        Dim modul As System.Reflection.Assembly
                        modul = System.Reflection.Assembly.LoadFile(Application.StartupPath & "\kod_windows.dll")
                        lekce_dll = modul.CreateInstance("kod_windows.DefiniceWindows")
                    Case 5 'outlook
                        Dim modul As System.Reflection.Assembly
                        modul = System.Reflection.Assembly.LoadFile(Application.StartupPath & "\kod_outlook.dll")
                        lekce_dll = modul.CreateInstance("kod_outlook.DefiniceOutlook")
                    Case 101 'excel testing
                        Dim modul As System.Reflection.Assembly
                        modul = System.Reflection.Assembly.LoadFile(Application.StartupPath & "\testing_excel.dll")
                        lekce_dll = modul.CreateInstance("testing_excel.DefiniceExcel")
                    Case 102 'word testing
                        Dim modul As System.Reflection.Assembly
                        modul = System.Reflection.Assembly.LoadFile(Application.StartupPath & "\testing_word.dll")
                        lekce_dll = modul.CreateInstance("testing_word.DefiniceWord")
                End Select
                ' Each regional setting is assigned in its own Try, so a module that lacks one of
                ' these members still loads and receives the others.
                Try
                    lekce_dll.currency_symbol = currency_symbol
                Catch
                End Try
                Try
                    lekce_dll.date_separator = Definice.date_separator
                Catch
                End Try
                Try
                    lekce_dll.isMetric = isMetric
                Catch
                End Try
                Try
                    lekce_dll.date_format = Definice.date_format
                Catch
                End Try
                Try
                    lekce_dll.time_format = Definice.time_format
                Catch
                End Try
                Try
                    lekce_dll.group_separator = Definice.group_separator
                Catch
                End Try
            End If

            Dim Test As Boolean
            ' Codes of 100 and above also pass the current task to CreateApplication.
            If typ_modul < 100 Then
                Test = lekce_dll.CreateApplication(lekce.Soubor, lekce.Poradi, vyuka_form)
            Else
                Test = lekce_dll.CreateApplication(lekce.Soubor, lekce.Poradi, vyuka_form, Me.ukol)
            End If
            If Test = True Then
                ' The document counts as ready only when both the environment check and the open
                ' state are true.
                Test = lekce_dll.OverProstredi And lekce_dll.IsOpened
            End If

            If Test Then
                vyuka_form.Activate()
                lekce_dll.list_separator = list_separator
                lekce_dll.service_path = Definice.AppPath & "\services\documents"
                'updatuju cestu ke stazeným souborum
                lekce_dll.documents_path = oServices.GetDocumentsPath() & "\" & klient.GetDocFolder
                ' Called after the separator and paths are set, with the lesson order and current
                ' task.
                lekce_dll.aktualizuj(lekce.Poradi, ukol)
            End If
            Return Test
        Catch Ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Errors from closing the application are ignored, so releasing the instance and logging still
    ''' run.
    ''' </summary>
    Public Overridable Sub konec()
        Try
            lekce_dll.CloseApplication()
        Catch
        End Try
        lekce_dll = Nothing
        Application.DoEvents()
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
        Application.DoEvents()
        log_konec_lekce()
        Application.DoEvents()
    End Sub
    Public Overridable Sub log_zacatek_lekce()
        'ulozim si jeste id lekce->id_log, id_modul, id_lekce
        id_log = klient.insert_log_lekce(lekce.ID, lekce.Stav_Lekce)
    End Sub
    ''' <summary>
    ''' Stores max_ukol rather than the current task and copies it into Stav_Lekce, so the next
    ''' Initialize resumes from the furthest task.
    ''' </summary>
    Public Overridable Sub update_log_lekce()
        If id_log > 0 Then
            klient.update_log_lekce(max_ukol, id_log)
            lekce.Stav_Lekce = max_ukol
        End If
    End Sub
    Public Overridable Sub log_konec_lekce()
    End Sub
    Public Overridable Sub nacti_lokalizaci()
    End Sub
    Public Overridable Sub SetTemaMaxWidth()
    End Sub
    Public Overridable Sub SetTemaHeightAndPosition(ByVal SetHeight As Boolean)
    End Sub
    Public Overridable Sub VisibleChanged(ByVal visible As Boolean)
    End Sub
    Public Overridable Sub BSupport_Click()
        ' By default the support button offers to reset the lesson after confirmation, and checks
        ' first that the document is open.
        znovu_proved_ukoly(True, True)
    End Sub
    Public Overridable Sub BSupport_MouseEnter()
        ' Tag holds the base image index, and the next index is the hover image.
        vyuka_form.BSupport.ImageIndex = vyuka_form.BSupport.Tag + 1
    End Sub
    Public Overridable Function zavrit_vyuku() As Boolean
        Return True
    End Function
End Class
Public Class TVyukaOffice
    Inherits TVyuka
    Public Sub New(ByVal _id_modul As Integer, ByVal _typ_modul As Integer, ByVal _id_help As Integer, ByVal _lekce As TLekce)
        MyBase.New(_id_modul, _typ_modul, _id_help, _lekce)
    End Sub
    ' The module does the current task by itself, and the lesson moves on to the next one.
    Public Sub proved_ukol()
        ' Once past the last task there is nothing to perform. The increment can reach Pocet_Ukolu
        ' + 1, which finishes the lesson, and the log is written after it.
        If ukol > lekce.Pocet_Ukolu Then Exit Sub
        lekce_dll.ProvedUkol(lekce.Poradi, ukol)
        ukol = ukol + 1
        update_log_lekce()
    End Sub
    ' An empty answer of the module means the task is done; any other text tells what is wrong.
    Public Sub zkontroluj_ukol()
        If ukol > lekce.Pocet_Ukolu Then Exit Sub
        Dim vysledek As String = lekce_dll.ZkontrolujUkol(lekce.Poradi, ukol)
        If vysledek = "" Then
            ukol = ukol + 1
            update_log_lekce()
        Else
            ZobrazChybu(vysledek)
        End If
    End Sub
    Public Overridable Sub ZobrazChybu(ByVal vysledek As String)
        Try
            Dim fChyba As New FChyba
            ' The text shown is the prefix from klient.get_error followed by the module's own
            ' message.
            fChyba.ShowDialog(klient.get_error(lekce.ID, ukol, lekce_dll) & vysledek, False)
            fChyba.Dispose()
        Catch : Throw New MyException
        End Try
    End Sub
End Class
Public Class TVyukaIbm
    Inherits TVyukaOffice
    Public Sub New(ByVal _id_modul As Integer, ByVal _typ_modul As Integer, ByVal _id_help As Integer, ByVal _lekce As TLekce)
        MyBase.New(_id_modul, _typ_modul, _id_help, _lekce)
    End Sub

    Public Overrides Sub nacti_lokalizaci()
        ' Tag 12 is the base image index that BSupport_MouseEnter increments for hover.
        vyuka_form.BSupport.Tag = 12
        vyuka_form.BSupport.ImageIndex = vyuka_form.BSupport.Tag
        vyuka_form.BSupport.Left = 148
        vyuka_form.PanelLeft.Width = 178
        ' Errors in the image lines below are skipped, so a missing file leaves that panel's
        ' background unchanged.
        On Error Resume Next
        vyuka_form.PanelLeft.BackgroundImage = Image.FromFile(AppPath & "/services/left_tool.jpg")
        vyuka_form.PanelCenter.BackgroundImage = Image.FromFile(AppPath & "/services/center_tool.jpg")
        vyuka_form.PanelRight.BackgroundImage = Image.FromFile(AppPath & "/services/right_tool.jpg")
    End Sub
    Public Overrides Sub BSupport_MouseEnter()
        vyuka_form.BSupport.ImageIndex = vyuka_form.BSupport.Tag + 1
        vyuka_form.ToolTip.SetToolTip(vyuka_form.BSupport, "Automaticky provést úkol.")
    End Sub
    Public Overrides Sub BSupport_Click()
        ' Here the support button performs the current task instead of offering a reset.
        proved_ukol()
    End Sub
    Public Overrides Sub ZobrazChybu(ByVal vysledek As String)
        Try
            Dim fChyba As New FChyba
            fChyba.ToolTip.SetToolTip(fChyba.BSupport, "Automaticky provést úkol")
            ' If the dialog returns Retry, the current task is performed automatically, which also
            ' moves the lesson forward and updates the log.
            If fChyba.ShowDialog(klient.get_error(lekce.ID, ukol, lekce_dll) & vysledek, True) = Windows.Forms.DialogResult.Retry Then
                Me.proved_ukol()
            End If
            fChyba.Dispose()
        Catch : Throw New MyException
        End Try
    End Sub
End Class
