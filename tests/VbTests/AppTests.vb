Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports PriviZo.Windows.Controls
Imports selmevio.brireRo
Imports WindowsMobile

''' <summary>
''' What the tests of 008's Applications window share: the window opened as the main window opens
''' it, downloading into a folder of the test's own, its pages and tree, and the store on the web
''' stand-in (stubs/web) reached as the program reaches it through http_proxy.
''' </summary>
Friend Module AppKit
    ''' <summary>
    ''' A download from the store as AppStoreForm builds it: the page's url, then the package's
    ''' values and the signature.
    ''' </summary>
    Function StoreUrl(ByVal file As String, ByVal id As Integer, ByVal name As String, ByVal identifier As String, ByVal version As String, Optional ByVal psys As String = "ppc") As String
        Return String.Format("http://pc.store.example/soft/down/{0}?f_id={1}&f_name={2}&f_identifier={3}&f_version={4}&f_psys={5}&f_infoupt_time=1267401600&ext=cab&sign=YOUR_SIGN_HERE&return=fp", file, id, name, identifier, version, psys)
    End Function

    Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "vbapps-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Opens the Applications window with its downloads kept in folder; the phone's messages
    ''' (installer windows) are listened to, as the main window does on start.
    ''' </summary>
    Function OpenApps(ByVal folder As String) As AppForm
        SocketAgent.Instance.StartListen()
        Dim form As New AppForm()
        GetType(AppForm).GetField("m_DownloadPkg", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(form, folder)
        Return Open(form)
    End Function

    Function Tree(ByVal form As AppForm) As ndTreeView
        Return CType(Part(form, "tvwList"), ndTreeView)
    End Function

    Function Downloader(ByVal form As AppForm) As HttpDownloader
        Return CType(Part(form, "m_httpDownloader"), HttpDownloader)
    End Function

    ''' <summary>
    ''' Clicks the tree node with this key (a page, or a category's id).
    ''' </summary>
    Sub ShowPage(ByVal form As AppForm, ByVal key As String)
        CType(Tree(form).Nodes(key), RadioButton).Checked = True
        Application.DoEvents()
    End Sub

    Function NodeNames(ByVal parent As ndTreeNode) As String()
        Return Enumerable.Range(0, parent.ChildNodes.Count).Select(Function(i) parent.ChildNodes(i).Name).ToArray()
    End Function

    Function NodeTexts(ByVal parent As ndTreeNode) As String()
        Return Enumerable.Range(0, parent.ChildNodes.Count).Select(Function(i) parent.ChildNodes(i).Text).ToArray()
    End Function

    Function Texts(ByVal list As ListView, ByVal column As Integer) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(column).Text).ToArray()
    End Function

    Sub SelectRows(ByVal list As ListView, ParamArray texts As String())
        For Each item As ListViewItem In list.Items
            item.Selected = texts.Contains(item.SubItems(1).Text)
        Next
        Application.DoEvents()
    End Sub

    Function WaitUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 20) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > until Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Answers a message box with Yes/OK, a name dialog with the name, and closes the phone's
    ''' installer once it shows that it has finished.
    ''' </summary>
    Function Answer(ByVal f As Form, Optional ByVal name As String = "") As Boolean
        If IsMessageBox(f) Then
            f.DialogResult = If(f.Controls.OfType(Of Button)().Any(Function(b) b.Text = "Yes"), DialogResult.Yes, DialogResult.OK)
        ElseIf TypeOf f Is WindowsCommon.InstallForm Then
            Dim finish As Button = CType(Part(f, "btnSucceed"), Button)
            If Not finish.Visible Then Return False
            finish.PerformClick()
        ElseIf TypeOf f Is CategoryAddForm Then
            CType(Part(f, "txtName"), Control).Text = name
            Click(CType(Part(f, "nd_btn_save"), Control))
        ElseIf TypeOf f Is CategoryEditForm Then
            CType(Part(f, "txtRename"), Control).Text = name
            Click(CType(Part(f, "nd_btn_save"), Control))
        ElseIf TypeOf f Is NewDownloadForm Then
            If name <> "" Then CType(Part(f, "txt_Name"), Control).Text = name
            Click(CType(Part(f, "btn_confirm"), Control))
        Else
            ChooseFile(f, name)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Downloads these store packages (from stubs/web) into folder before the window opens, as
    ''' earlier runs of the program left them.
    ''' </summary>
    Sub Downloaded(ByVal folder As String, ParamArray urls As String())
        Dim store As HttpDownloader = HttpDownloader.GetInstance(folder)
        For Each url As String In urls
            Dim task As DownloadTask = store.StartDownload(Nothing, url, New AppFileItem(url).Name, "0", "", False, False, Nothing, Nothing)
            Assert.True(WaitUntil(Function() task.State = DownloadStates.Successful))
        Next
    End Sub
End Module

''' <summary>
''' A web server that answers every request with the head of a 1000-byte file and half of it,
''' then holds the connection: a download that stays at 50%.
''' </summary>
Friend Class HalfServer
    Implements IDisposable

    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly clients As New List(Of TcpClient)

    Public Sub New()
        listener.Start()
        Dim accept As New Threading.Thread(Sub()
                                                Try
                                                    Do
                                                        Dim client As TcpClient = listener.AcceptTcpClient()
                                                        SyncLock clients
                                                            clients.Add(client)
                                                        End SyncLock
                                                        Dim stream As NetworkStream = client.GetStream()
                                                        Dim head As New Text.StringBuilder
                                                        Do Until head.ToString().EndsWith(vbCrLf & vbCrLf)
                                                            head.Append(ChrW(stream.ReadByte()))
                                                        Loop
                                                        Dim answer() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 1000" & vbCrLf & vbCrLf & New String("x"c, 500))
                                                        stream.Write(answer, 0, answer.Length)
                                                    Loop
                                                Catch ex As Exception
                                                End Try
                                            End Sub)
        accept.IsBackground = True
        accept.Start()
    End Sub

    Public ReadOnly Property Proxy As IWebProxy
        Get
            Return New WebProxy("http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
        SyncLock clients
            clients.ForEach(Sub(c) c.Close())
        End SyncLock
    End Sub
End Class

''' <summary>
''' The Applications window (008 AppForm) and its installed-software page (AppListForm) on a copy
''' of the sample phone, which has Contoso Weather and PriviZo Panda Reader installed.
''' </summary>
Public Class AppTests
    Implements IDisposable

    Private ReadOnly phone As String = Connect()
    Private ReadOnly folder As String = NewFolder()
    Private ReadOnly displayMode As Boolean = WindowsComputer.Config.DisplayInstallMode
    Private ReadOnly autoInstall As Boolean = WindowsComputer.Config.AutoInstall

    Public Sub New()
        WindowsComputer.Config.DisplayInstallMode = False
        WindowsComputer.Config.AutoInstall = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WindowsComputer.Config.DisplayInstallMode = displayMode
        WindowsComputer.Config.AutoInstall = autoInstall
        Disconnect(phone)
        Directory.Delete(folder, True)
    End Sub

    Private Function Installed(ByVal form As AppForm) As ListView
        Return CType(Part(Part(form, "m_AppListForm"), "lvwList"), ListView)
    End Function

    <Fact>
    Public Sub TreeSwitchesBetweenThePagesAndTheSearchFiltersTheInstalledList()
        Dim form As AppForm = OpenApps(folder)
        Assert.Equal({"downloading", "downloaded"}, NodeNames(Tree(form).Nodes("label_download")))
        ' The store page opens first; each node shows its own page only.
        Dim pages() As String = {"m_AppStoreForm", "m_AppListForm", "m_DownloadForm", "m_DownloadHistoryForm", "m_IsvForm"}
        Dim keys() As String = {"store", "appList", "downloading", "downloaded", "SoftwareDelivery"}
        For i As Integer = 0 To keys.Length - 1
            If i > 0 Then ShowPage(form, keys(i))
            Dim shown As Integer = i
            Assert.Equal(pages.Select(Function(p, n) n = shown).ToArray(), pages.Select(Function(p) CType(Part(form, p), Form).Visible).ToArray())
        Next
        ShowPage(form, "appList")
        Assert.Equal({"Contoso Weather", "PriviZo Panda Reader"}, Texts(Installed(form), 0))
        Assert.Equal("2010-01-10 10:00:00", Installed(form).Items(1).SubItems(3).Text)
        Dim search As ndSearch = CType(Part(form, "ndSearch"), ndSearch)
        search.SearchText = "PANDA"
        Fire(form, "ndSearch_TextChangedByTimer", search, EventArgs.Empty)
        Assert.Equal({"PriviZo Panda Reader"}, Texts(Installed(form), 0))
        ' The page keeps its filter: it is back in the search box when the page is shown again.
        ShowPage(form, "store")
        Assert.Equal("", search.SearchText)
        ShowPage(form, "appList")
        Assert.Equal("PANDA", search.SearchText)
    End Sub

    <Fact>
    Public Sub UninstallsOneOrSeveralAfterAsking()
        AddRecords(phone, "apps.txt", {"id=3" & vbLf & "AppName=Contoso Notes" & vbLf & "Name=Notes" & vbLf & "Version=1.0" & vbLf & "InstallDir=\Program Files\Notes" & vbLf & "Uninstall=Contoso Notes"})
        Dim form As AppForm = OpenApps(folder)
        ShowPage(form, "appList")
        ' Half a second after the switch, the page's search box reloads the list and selects its first row.
        Pump(700)
        Dim list As ListView = Installed(form)
        Dim page As Form = CType(Part(form, "m_AppListForm"), Form)
        Using asked As New Answerer(Function(f)
                                        f.DialogResult = DialogResult.No
                                        Return True
                                    End Function)
            SelectRows(list, "Weather")
            Click(CType(Part(page, "btn_UnInstall"), Control))
            Assert.Equal(1, asked.Seen.Count)
        End Using
        Assert.Equal(3, AppDevice.GetApps().Count)
        Using New Answerer(Function(f) Answer(f))
            Click(CType(Part(page, "btn_UnInstall"), Control))
            Assert.Equal({"Contoso Notes", "PriviZo Panda Reader"}, Texts(list, 0))
            list.Items(0).Selected = True
            list.Items(1).Selected = True
            Click(CType(Part(page, "btn_UnInstall"), Control))
        End Using
        Assert.Empty(AppDevice.GetApps())
        Assert.Empty(list.Items)
    End Sub

    <Fact>
    Public Sub BackupOfTheListIsReadBackForTheStore()
        Dim file As String = Path.Combine(folder, "apps.xml")
        Dim form As AppForm = OpenApps(folder)
        ShowPage(form, "appList")
        Dim page As Form = CType(Part(form, "m_AppListForm"), Form)
        Using New Answerer(Function(f) Answer(f, file))
            Click(CType(Part(page, "btnBackupList"), Control))
        End Using
        Dim backup As New DataSet()
        backup.ReadXml(file)
        Assert.Equal({"Contoso Weather|2088|1.0.3", "PriviZo Panda Reader|1021|2.1"}, backup.Tables("Apps").Rows.Cast(Of DataRow)().Select(Function(r) r("AppName") & "|" & r("AppID") & "|" & r("Version")).OrderBy(Function(t) t).ToArray())

        ' Restoring posts the list to the store (a WebBrowser page) and shows the store.
        ShowPage(form, "appList")
        Using New Answerer(Function(f) Answer(f, file))
            Click(CType(Part(page, "btnRestoreList"), Control))
        End Using
        Assert.True(CType(Part(form, "m_AppStoreForm"), Form).Visible)
    End Sub

    <Fact>
    Public Sub AddedLocalPackageIsInstalledAndListed()
        Dim cab As String = Path.Combine(folder, "chess.cab")
        IO.File.Copy(Path.Combine(StubsFolder("web"), "pc.store.example", "soft", "down", "chess.cab"), cab)
        Dim form As AppForm = OpenApps(folder)
        ShowPage(form, "appList")
        Using New Answerer(Function(f) Answer(f, cab))
            Click(CType(Part(form, "btn_add"), Control))
        End Using
        Assert.Equal({"Contoso Chess", "Contoso Weather", "PriviZo Panda Reader"}, Texts(Installed(form), 0))
        Assert.Equal("\Program Files\Contoso Chess", AppDevice.GetApps().Single(Function(a) a.AppName = "Contoso Chess").InstallDir)
    End Sub
End Class
