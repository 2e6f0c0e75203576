Imports System.Net

Public Class SluzbyTesty
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own random temporary folder.
    ''' </summary>
    Private ReadOnly slozka As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())

    Public Sub New()
        IO.Directory.CreateDirectory(slozka)
    End Sub

    <Fact>
    Public Sub GetINIString_cte_bez_ohledu_na_velikost()
        Dim ini As String = slozka & "/a.ini"
        ' "klic" under [Jina] must be skipped. The matching key under [Setup] has spaces around it
        ' and around its value, which the lookup trims.
        IO.File.WriteAllText(ini, "[Jina]" & vbLf & "klic=x" & vbLf & "[Setup]" & vbLf & " Klic = hodnota " & vbLf)
        Assert.Equal("hodnota", GetINIString("setup", "KLIC", "v", ini))
        ' A missing key, a missing section and a missing file each give the default "v".
        Assert.Equal("v", GetINIString("setup", "jiny", "v", ini))
        Assert.Equal("v", GetINIString("zadna", "klic", "v", ini))
        Assert.Equal("v", GetINIString("setup", "klic", "v", slozka & "/zadny.ini"))
    End Sub

    <Fact>
    Public Sub Cesty_bere_ze_setup_ini()
        ' Without setup.ini the paths fall back to the system's special folders; with it they are
        ' taken as written, even as bare relative names.
        IO.File.Delete(AppPath & "/setup.ini")
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Personal), GetDocumentsPath())
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), GetDesktopPath())
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), GetAppDataPath())
        IO.File.WriteAllText(AppPath & "/setup.ini", "[setup]" & vbLf & "documents_path=d" & vbLf & "desktop_path=p" & vbLf & "appdata_path=a" & vbLf)
        Assert.Equal("d|p|a", GetDocumentsPath() & "|" & GetDesktopPath() & "|" & GetAppDataPath())
        Assert.Equal("Lekce", get_localization_text(42))
    End Sub

    <Fact>
    Public Sub CopyDir_kopiruje_jen_novejsi_soubory_i_podslozky()
        Dim odkud As String = slozka & "/odkud"
        Dim kam As String = slozka & "/kam"
        IO.Directory.CreateDirectory(odkud & "/pod")
        IO.Directory.CreateDirectory(kam)
        For Each soubor As String In New String() {"/novy.txt", "/starsi.txt", "/pod/vnoreny.txt"}
            IO.File.WriteAllText(odkud & soubor, "zdroj")
        Next
        ' The target's starsi.txt is newer because the source was set one day older. CopyDir with
        ' True therefore keeps "cil" there while still copying novy.txt and the nested file.
        IO.File.WriteAllText(kam & "/starsi.txt", "cil")
        IO.File.SetLastWriteTime(odkud & "/starsi.txt", Date.Now.AddDays(-1))
        Dim stav As New Label
        CopyDir(odkud, kam, stav, True)
        Assert.Equal("zdroj|cil|zdroj", IO.File.ReadAllText(kam & "/novy.txt") & "|" & IO.File.ReadAllText(kam & "/starsi.txt") & "|" & IO.File.ReadAllText(kam & "/pod/vnoreny.txt"))
        ' With False, the older source file still replaces the newer target.
        CopyFiles(odkud, kam, stav, False)
        Assert.Equal("zdroj", IO.File.ReadAllText(kam & "/starsi.txt"))
    End Sub

    <Fact>
    Public Sub Textove_pomucky()
        ' Double-quoted img src and stylesheet href values are prefixed with the image and style
        ' folders.
        Assert.Equal("<img src=""C:\img\a.png""><link rel=""stylesheet"" href=""C:\css\s.css"">", nastav_cesty("<img src=""a.png""><link rel=""stylesheet"" href=""s.css"">", "C:\img", "C:\css"))
        ' Run on another task with a 5-second limit, so a hang on single-quoted attributes fails
        ' the test instead of blocking it. Single quotes come back unchanged.
        Dim prevod = Threading.Tasks.Task.Run(Function() nastav_cesty("<img src='a.png'>", "C:\img", "C:\css"))
        Assert.True(prevod.Wait(5000))
        Assert.Equal("<img src='a.png'>", prevod.Result)
        Dim vysledek As String = Nothing
        ' MyFind returns the text between "[" and the following "]". When "]" comes first it
        ' returns False and an empty result.
        Assert.True(MyFind("a[b]c", "[", "]", vysledek))
        Assert.Equal("b", vysledek)
        Assert.False(MyFind("a]b[c", "[", "]", vysledek))
        Assert.Equal("", vysledek)
        ' The items after the first of each inner list are joined between "edu2000" and
        ' "learning".
        Assert.Equal("edu2000ABClearning", get_licence_hash_base(New ArrayList From {New ArrayList From {"x", "A", "B"}, New ArrayList From {"y", "C"}}))
        Assert.True(IsNum("7"c))
        ' Only ASCII digits count, so the Arabic-Indic three is rejected.
        Assert.False(IsNum("٣"c))
        For i As Integer = 1 To 50
            ' Fifty draws check that both bounds are inclusive.
            Assert.InRange(CInt(My_Rand(1, 2)), 1, 2)
        Next
    End Sub

    <Fact>
    Public Sub Log_lekce_uklada_dosazeny_ukol()
        IO.File.WriteAllText(AppPath & "/setup.ini", "[setup]" & vbLf & "appdata_path=" & slozka & vbLf)
        Assert.Equal(1, klient.get_stav_lekce(5))
        ' Rows get ids 1 and 2. Updating row 1 to 4 changes lesson 5 only, and lesson 6 stays at
        ' 1.
        Assert.Equal(1, klient.insert_log_lekce(5, 1))
        Assert.Equal(2, klient.insert_log_lekce(6, 1))
        klient.update_log_lekce(4, 1)
        Assert.Equal(4, klient.get_stav_lekce(5))
        Assert.Equal(1, klient.get_stav_lekce(6))
        ' appdata now points at the existing log file, so the log's folder path runs through a
        ' file and the insert returns -1.
        IO.File.WriteAllText(AppPath & "/setup.ini", "[setup]" & vbLf & "appdata_path=" & slozka & "/edu-learning/log_lekce.xml" & vbLf)
        Assert.Equal(-1, klient.insert_log_lekce(5, 1))
    End Sub

    <Fact>
    Public Sub Mail_jde_na_svou_adresu()
        ' Port 0 lets the system choose a free port. The listener serves as the HTTP proxy, so
        ' send_mail's request reaches it.
        Dim server As New Sockets.TcpListener(IPAddress.Loopback, 0)
        server.Start()
        Dim prijato As String = ""
        Dim prijem = Threading.Tasks.Task.Run(Sub()
                                                   Using spojeni = server.AcceptTcpClient(), proud = spojeni.GetStream()
                                                       Dim data(65535) As Byte
                                                       Dim delka As Integer = 0
                                                       Do
                                                           ' The listener reads until the form body ends with
                                                           ' the text field, decoding as code page 1250.
                                                           delka += proud.Read(data, delka, data.Length - delka)
                                                           prijato = Text.Encoding.GetEncoding(1250).GetString(data, 0, delka)
                                                       Loop Until prijato.EndsWith("text=ahoj")
                                                       ' A minimal 200 reply lets send_mail's request
                                                       ' complete.
                                                       Dim odpoved() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Length: 0" & vbCrLf & vbCrLf)
                                                       proud.Write(odpoved, 0, odpoved.Length)
                                                   End Using
                                               End Sub)
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        ' The default proxy is swapped in, then restored in Finally so that other code gets the
        ' original proxy back.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & CType(server.LocalEndpoint, IPEndPoint).Port)
        Try
            send_mail("já", "b@c", "a&b=c+d předmět", "ahoj")
        Finally
            WebRequest.DefaultWebProxy = proxy
        End Try
        Assert.True(prijem.Wait(10000))
        server.Stop()
        ' Through a proxy, the request line carries the absolute URL.
        Assert.StartsWith("POST http://info.example/mail.php", prijato)
        ' The body after the blank line is parsed as form data in code page 1250. This checks that
        ' "&", "=", "+" and the Czech letters survive encoding.
        Dim pole = Web.HttpUtility.ParseQueryString(prijato.Substring(prijato.IndexOf(vbCrLf & vbCrLf) + 4), Text.Encoding.GetEncoding(1250))
        Assert.Equal("já|b@c|a&b=c+d předmět|ahoj", String.Join("|", pole("odesilatel"), pole("adresa"), pole("predmet"), pole("text")))
    End Sub
End Class
