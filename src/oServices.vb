' Shared helpers for the application: recursive folder copying that can skip files whose target is
' not older, folder paths with overrides read from setup.ini beside the application, text lookups
' in localization.ini, rewriting of image and stylesheet paths in report HTML, modal message
' dialogs, a form-encoded mail post, and small string and number utilities. CopyDir drives
' CopyFiles once per folder level, and both report progress through the same label. Most routines
' catch every exception and fall back to an empty or default result instead of raising.
Imports System.IO
Imports System.Net
Imports System.Text

Module oServices
    ''' <summary>
    ''' Declares the ANSI Win32 user-name call; the caller must pass a pre-sized string buffer and
    ''' its length, which the call updates by reference.
    ''' </summary>
    Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer

    Public Sub inc(ByRef i As Integer)
        i = i + 1
    End Sub

    Public Sub dec(ByRef i As Integer)
        i = i - 1
    End Sub

    ' zkopiruje pouze soubory !!!!!
    Public Sub CopyFiles(ByVal odkud As String, ByVal kam As String, ByRef progress As Label, ByVal OnlyActual As Boolean)
        ' vr decides whether the current file is copied: always when OnlyActual is False,
        ' otherwise only when the target is missing or the source was written later.
        Dim vr As Boolean
        Dim list_soubory As ArrayList
        list_soubory = New ArrayList
        Try
            Dim soubor As String
            ' Dir keeps state: this call starts a listing that includes system, hidden and
            ' read-only files, and each later parameterless Dir() returns the next match until it
            ' yields an empty string.
            soubor = Dir(odkud & "\*.*", FileAttribute.System + FileAttribute.Archive + FileAttribute.Hidden + FileAttribute.ReadOnly)
            While soubor <> ""
                ' Directories are left out here because CopyDir handles them.
                If (GetAttr(odkud & "\" & soubor) And FileAttribute.Directory) <> FileAttribute.Directory Then
                    list_soubory.Add(soubor)
                End If
                soubor = Dir()
            End While
            Dim i As Integer
            For i = 0 To list_soubory.Count - 1
                ' Each file has its own handler, so one failed copy is skipped silently and the
                ' loop goes on.
                Try
                    If OnlyActual = True Then
                        Dim FI1, FI2 As IO.FileInfo
                        FI1 = New IO.FileInfo(kam & "\" & list_soubory(i))
                        vr = Not FI1.Exists
                        If vr = False Then
                            FI2 = New IO.FileInfo(odkud & "\" & list_soubory(i))
                            ' Example: a source written at 10:05 and a target written at 10:00
                            ' gives True and the file is recopied; equal times leave the target
                            ' alone.
                            vr = (FI2.LastWriteTime > FI1.LastWriteTime)
                        End If
                    Else
                        vr = True
                    End If
                    If vr Then
                        FileCopy(odkud & "\" & list_soubory(i), kam & "\" & list_soubory(i))
                        ' The label shows the file just copied, and Refresh repaints it
                        ' immediately so the name updates while the loop is still running.
                        progress.Text = list_soubory(i)
                        progress.Refresh()
                    End If
                Catch
                End Try
            Next
        Catch
        End Try
    End Sub
    ' kopiruje vcetne zanoreni
    Public Sub CopyDir(ByVal odkud As String, ByVal kam As String, ByRef progress As Label, ByVal OnlyActual As Boolean)

        Dim list_adresare As ArrayList
        list_adresare = New ArrayList
        Try
            Dim DI As DirectoryInfo
            DI = New DirectoryInfo(odkud)
            ' A missing source ends the copy without error; files at this level are copied before
            ' any subfolder.
            If Not DI.Exists Then Exit Sub
            CopyFiles(odkud, kam, progress, OnlyActual)
            Dim adresar As String
            ' Subfolder names are collected into a list before recursing because each recursive
            ' call makes its own Dir calls, which would restart this enumeration.
            adresar = Dir(odkud & "\", FileAttribute.Directory)
            While adresar <> ""
                If (GetAttr(odkud & "\" & adresar) And FileAttribute.Directory) = FileAttribute.Directory Then
                    list_adresare.Add(adresar)
                End If
                adresar = Dir()
            End While

            Dim i As Integer
            'projde vsechny podadresare
            For i = 0 To list_adresare.Count - 1
                Try
                    Dim DI1 As DirectoryInfo
                    DI1 = New DirectoryInfo(kam & "\" & list_adresare(i))
                    ' If creating the target subfolder fails, the error is ignored and the
                    ' recursive call still runs; copies into the missing folder then fail one by
                    ' one.
                    If Not DI1.Exists Then
                        Directory.CreateDirectory(kam & "\" & list_adresare(i))
                    End If
                Catch
                End Try
                CopyDir(odkud & "\" & list_adresare(i), kam & "\" & list_adresare(i), progress, OnlyActual)
            Next
        Catch
        End Try
    End Sub
    ' ziska cestu k Desktopu
    Public Function GetDesktopPath() As String
        Dim adr As String
        adr = ""
        Try
            ' The system desktop folder is the default; a desktop_path value in the setup section
            ' of setup.ini in AppPath replaces it, and any failure while reading returns the
            ' system folder.
            adr = System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory)

            'v globalnim setup.ini muzu povinne upresnit cestu
            Try
                Return GetINIString("setup", "desktop_path", adr, AppPath & "\setup.ini")
            Catch
                Return adr
            End Try
        Catch
            Return adr
        End Try

    End Function

    ' ziska cestu k Documents
    Public Function GetDocumentsPath() As String
        Dim adr As String
        adr = ""
        Try
            adr = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)
            Try
                ' Same pattern as GetDesktopPath, with the key documents_path; Personal resolves
                ' to the user's Documents folder.
                Return GetINIString("setup", "documents_path", adr, AppPath & "\setup.ini")
            Catch
                Return adr
            End Try


        Catch
            Return adr
        End Try

    End Function
    ' ziska cestu k AppData
    Public Function GetAppDataPath() As String
        Dim adr As String
        adr = ""
        Try
            ' CommonApplicationData is the machine-wide data folder shared by all users;
            ' appdata_path in setup.ini overrides it.
            adr = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)

            'v globalnim setup.ini muzu povinne upresnit cestu
            Try
                Return GetINIString("setup", "appdata_path", adr, AppPath & "\setup.ini")
            Catch
                Return adr
            End Try
        Catch
            Return adr
        End Try
    End Function
    Public Sub navigate_bririrex()
    End Sub
    ' vrati text na zaklade ID

    Public Function get_localization_text(ByVal id As Integer) As String
        ' The numeric id is the key in the edu-learning section of localization.ini; an unknown id
        ' yields the empty default.
        Return GetINIString("edu-learning", id.ToString, "", AppPath & "\localization.ini")
    End Function

    ' vloz style k html
    Public Function nastav_styl(ByVal html As String, ByVal _style_path As String)
        ' Prefixes every stylesheet href with the style folder and a backslash. Only links written
        ' exactly as rel then href, with double quotes, match; e.g. href="r.css" becomes
        ' href="C:\s\r.css".
        Return html.Replace("<link rel=""stylesheet"" href=""", "<link rel=""stylesheet"" href=""" & _style_path & "\")
    End Function

    ' na zaklade html zmeni cesty k obrazkum, a v kazdem reportu zabudovat styl
    Public Function nastav_cesty(ByVal html As String, ByVal _img_path As String, ByVal _style_path As String) As String
        Dim pos, pos_end As Object
        pos = 1
        ' Finds each src case-insensitively and inserts the image folder and a backslash just
        ' after the next double quote. pos moves to that quote, so the next search starts past it.
        ' Example: src="a.png" with C:\img becomes src="C:\img\a.png".
        While InStr(pos, LCase(html), "src") > 0
            pos = InStr(pos, LCase(html), "src")
            pos_end = InStr(pos, LCase(html), """")
            If pos_end > 0 Then
                pos = pos_end
                html = Mid(html, 1, pos) & _img_path & "\" & Mid(html, pos + 1)
            Else
                ' No quote follows, so no later "src" has one either.
                Exit While
            End If
        End While
        Return nastav_styl(html, _style_path)
    End Function


    'vrati zaklad hashe licence
    Public Function get_licence_hash_base(ByVal l As ArrayList) As String
        Dim hash As String
        hash = "edu2000"
        Dim i, n As Integer
        ' Concatenates every element from index 1 onward of each inner list and skips element 0.
        ' l(i) is late-bound, so each item needs Count and an indexer. Example:
        ' {{x,"A","B"},{y,"C"}} gives edu2000ABClearning.
        For i = 0 To l.Count - 1
            For n = 1 To l(i).Count - 1
                hash &= l(i)(n).ToString
            Next
        Next
        hash &= "learning"
        Return hash
    End Function

    ''' <summary>
    ''' All three dialog helpers block until the form closes and then dispose it, so the caller gets
    ''' only the result.
    ''' </summary>
    Public Sub ShowError(ByVal msg As String)
        Dim frm As FSplashErr
        frm = New FSplashErr
        frm.message.Text = msg
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Public Sub ShowOK(ByVal msg As String)
        Dim frm As FSplashOK
        frm = New FSplashOK
        frm.message.Text = msg
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Public Function ShowYesNo(ByVal msg As String) As DialogResult
        Dim tmp As DialogResult
        Dim frm As FSplashYesNo
        frm = New FSplashYesNo
        frm.message.Text = msg
        tmp = frm.ShowDialog()
        frm.Dispose()
        Return tmp
    End Function

    ''' <summary>
    ''' Only the ASCII digits 0 to 9 count; unlike Char.IsDigit, other Unicode digits return False.
    ''' </summary>
    Public Function IsNum(ByVal n As Char) As Boolean
        Select Case n
            Case "1", "2", "3", "4", "5", "6", "7", "8", "9", "0"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ' odesleje mail
    Public Sub send_mail(ByVal odesilatel As String, ByVal adresa As String, ByVal predmet As String, ByVal text As String)
        Try
            Dim data() As Byte
            Dim odpoved() As Byte
            Dim klient As New System.Net.WebClient
            klient.Headers.Add("Content-Type", "application/x-www-form-urlencoded")
            Dim kodovani1250 As System.Text.Encoding
            ' Code page 1250 is used both for percent-encoding each field and for turning the body
            ' into bytes, so non-ASCII characters go out as single bytes of that code page.
            kodovani1250 = System.Text.Encoding.GetEncoding(1250)
            data = kodovani1250.GetBytes("odesilatel=" & HttpUtility.UrlEncode(odesilatel, kodovani1250) & "&adresa=" & HttpUtility.UrlEncode(adresa, kodovani1250) & "&predmet=" & HttpUtility.UrlEncode(predmet, kodovani1250) & "&text=" & HttpUtility.UrlEncode(text, kodovani1250))
            ' The response is never read and every exception is swallowed, so the caller cannot
            ' tell whether sending succeeded.
            odpoved = klient.UploadData("http://info.example/mail.php", "POST", data)
        Catch
        End Try
    End Sub

    Public Function new_line() As String
        Return vbCrLf
    End Function
    ' vrati nahodne cislo v rozsahu
    Public Function My_Rand(ByVal lowerbound As Integer, ByVal upperbound As Integer)
        Randomize()
        ' Int truncates range size times Rnd plus lowerbound, with Rnd in [0,1), so both bounds
        ' are inclusive. Example: 1 and 6 give Int(6·Rnd+1), one of 1 to 6. Randomize reseeds on
        ' every call.
        Return CInt(Int((upperbound - lowerbound + 1) * Rnd() + lowerbound))
    End Function

    'vyhleda string pokud text existuje vrati cast mezi Start - Finish
    'nenajde-li vrati false a Res= prazdny retezec
    Public Function MyFind(ByVal Text As String, ByVal StartStr As String, ByVal FinishStr As String, ByRef Res As String) As Boolean
        Res = ""
        MyFind = False
        Dim Ps1, Ps2 As Integer
        ' Res spans from just after the first StartStr to just before the first FinishStr that
        ' follows it. For example, a[b]c with [ and ] gives b.
        Ps1 = Text.IndexOf(StartStr)
        If Ps1 < 0 Then Exit Function
        Ps1 = Ps1 + StartStr.Length
        Ps2 = Text.IndexOf(FinishStr, Ps1)
        If Ps2 < 0 Then Exit Function
        Res = Text.Substring(Ps1, Ps2 - Ps1)
        MyFind = True
    End Function

    ' vrati url parametry spustene aplikace
    Public Function GetUrlParams() As String()
        Dim tmp() As String
        tmp = New String() {}
        Try
            ' Index 0 of GetCommandLineArgs is the program itself, so the first real argument is
            ' used. Its edu-learning: prefix is removed and the rest is split on slashes, e.g.
            ' edu-learning:a/b gives {a, b}. With no argument, the empty array is returned.
            tmp = System.Environment.GetCommandLineArgs(1).Replace("edu-learning:", "").Split(New [Char]() {"/"c})
        Catch
        End Try
        Return tmp
    End Function
End Module
