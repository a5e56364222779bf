Imports System.IO
Imports System.Net
Imports PriviZo.Windows.Controls
Imports selmevio.brireRo
Imports WindowsMobile

''' <summary>
''' Downloads from the store (008 DownloadListForm, DownloadHistoryForm and HttpDownloader) on the
''' web stand-in serving stubs/web, installed on a copy of the sample phone (a Pocket PC with
''' Contoso Weather 1.0.3 and PriviZo Panda Reader 2.1).
''' </summary>
Public Class DownloadTests
    Implements IDisposable

    ''' <summary>
    ''' Field initializers run in declaration order before the constructor body. The phone, the
    ''' scratch folder and the server therefore exist before New starts the server. The proxy and
    ''' the two install settings are process-wide, so their current values are kept here for Dispose
    ''' to put back.
    ''' </summary>
    Private ReadOnly phone As String = Connect()
    Private ReadOnly folder As String = NewFolder()
    Private ReadOnly web As New Stubs.Web.WebServer(StubsFolder("web"))
    Private ReadOnly proxy As IWebProxy = WebRequest.DefaultWebProxy
    Private ReadOnly displayMode As Boolean = WindowsComputer.Config.DisplayInstallMode
    Private ReadOnly autoInstall As Boolean = WindowsComputer.Config.AutoInstall
    ''' <summary>
    ''' Most tests share this address. Its ID 3001, name Chess, identifier and version 1.0 are the
    ''' values the install, history and category assertions compare against.
    ''' </summary>
    Private ReadOnly chess As String = StoreUrl("chess.cab", 3001, "Chess", "com.contoso.chess", "1.0")

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own server. All WebRequest
    ''' traffic goes through that server, and installs run silently and automatically until Dispose.
    ''' </summary>
    Public Sub New()
        web.Start(0)
        ' The proxy address is built only after Start, because the port is read back from web.Port
        ' and so follows whatever port the server took.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & web.Port)
        WindowsComputer.Config.DisplayInstallMode = False
        WindowsComputer.Config.AutoInstall = True
    End Sub

    ''' <summary>
    ''' Dispose undoes the constructor in reverse. It restores the global proxy and the two install
    ''' settings, stops the server, disconnects the phone and deletes the scratch folder
    ''' recursively. Tests that swap the proxy to a HalfServer rely on this to get the original
    ''' proxy back.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        WebRequest.DefaultWebProxy = proxy
        web.Stop()
        WindowsComputer.Config.DisplayInstallMode = displayMode
        WindowsComputer.Config.AutoInstall = autoInstall
        Disconnect(phone)
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Queue and History reach the page list views through two levels of named members. Renaming
    ''' m_DownloadForm, m_DownloadHistoryForm or either list view breaks every test that uses these
    ''' helpers.
    ''' </summary>
    Private Shared Function Queue(ByVal form As AppForm) As ListView
        Return CType(Part(Part(form, "m_DownloadForm"), "lvw_Download"), ListView)
    End Function

    Private Shared Function History(ByVal form As AppForm) As ListView
        Return CType(Part(Part(form, "m_DownloadHistoryForm"), "lvw_History"), ListView)
    End Function

    ''' <summary>
    ''' FromStore fires the download page's DownloadFileFromWeb handler directly, with the url, an
    ''' AppFileItem built from that same url, and the dialog flag. With True, a naming dialog is
    ''' expected and must be answered.
    ''' </summary>
    Private Shared Sub FromStore(ByVal form As AppForm, ByVal url As String, ByVal dialog As Boolean)
        Fire(Part(form, "m_DownloadForm"), "DownloadFileFromWeb", url, New AppFileItem(url), dialog)
    End Sub

    Private Shared Sub Press(ByVal page As Object, ByVal button As String)
        Click(CType(Part(page, button), Control))
    End Sub

    ''' <summary>
    ''' With the dialog on, the answerer's name replaces the Chess name carried in the url. The test
    ''' then checks the task, the queue and the phone, and finally that a repeated request only
    ''' prompts.
    ''' </summary>
    <Fact>
    Public Sub StoreDownloadIsNamedInTheDialogAndInstalledWhenDone()
        Dim form As AppForm = OpenApps(folder)
        Using New Answerer(Function(f) Answer(f, "Chess Deluxe"))
            FromStore(form, chess, True)
            Assert.True(WaitUntil(Function() AppDevice.GetApps().Exists(Function(a) a.AppName = "Contoso Chess")))
            ' The second wait lets the history page finish its installing state before the task
            ' list and queue are read. The app can already appear on the phone while BlnInstalling
            ' is still set.
            Assert.True(WaitUntil(Function() Not CType(Part(Part(form, "m_DownloadHistoryForm"), "BlnInstalling"), Boolean)))
        End Using
        ' A finished download leaves the queue and sits in DownloadedTaskList. Single proves it
        ' was recorded exactly once, and the empty queue list below confirms it moved.
        Dim task As DownloadTask = Downloader(form).DownloadedTaskList.Single()
        ' The fields are compared as one array so a failure shows them all. The name comes from
        ' the dialog answer, while the ID and version come from the store url.
        Assert.Equal({"Chess Deluxe", "3001", "1.0", "ppc", "259"}, {task.Name, task.ID, task.Version, task.Fitto, task.Size.ToString()})
        Assert.True(File.Exists(task.Destination))
        Assert.Empty(Queue(form).Items)
        Dim app As AppItem = AppDevice.GetApps().Single(Function(a) a.AppName = "Contoso Chess")
        ' The installed app keeps the store ID, version and identifier from the url. Its name on
        ' the phone differs from the task name chosen in the dialog.
        Assert.Equal({"3001", "1.0", "com.contoso.chess"}, {app.ID.ToString(), app.Version, app.Identifier})
        ' A second click on the same package offers to install the copy already downloaded.
        Using asked As New Answerer(Function(f)
                                        ' Every dialog is answered No. Seen holding only
                                        ' "Information" shows that no naming dialog appears for a
                                        ' package already downloaded.
                                        f.DialogResult = DialogResult.No
                                        Return True
                                    End Function)
            FromStore(form, chess, True)
            Assert.Equal({"Information"}, asked.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub QueueShowsProgressAndIsReorderedStoppedRestartedAndDeleted()
        ' Downloads through the HalfServer are expected to reach 50.0% and stay there, so all
        ' three stay queued long enough to be reordered. The class Dispose still restores the
        ' original proxy afterwards.
        Using half As New HalfServer()
            WebRequest.DefaultWebProxy = half.Proxy
            Dim form As AppForm = OpenApps(folder)
            For Each name As String In {"Alpha", "Beta", "Gamma"}
                ' Each package gets a distinct ID from its first letter, so the three tasks never
                ' collide. For example, 4000 + AscW("A") = 4065 for Alpha, 4066 for Beta and 4071
                ' for Gamma.
                FromStore(form, StoreUrl(name & ".cab", 4000 + AscW(name(0)), name, "com.contoso." & name, "1.0"), False)
            Next
            Dim list As ListView = Queue(form)
            Dim page As Object = Part(form, "m_DownloadForm")
            Assert.Equal({"Alpha", "Beta", "Gamma"}, Texts(list, 1))
            ' Only the first row is running. Column 5 holds its percentage and column 3 its size,
            ' and the tree label combines the queue count with that running percentage.
            Assert.True(WaitUntil(Function() list.Items(0).SubItems(5).Text = "50.0%"))
            Assert.Equal("1000 bytes", list.Items(0).SubItems(3).Text)
            Assert.StartsWith("Downloading(3 - 50.0%)", Tree(form).Nodes("downloading").Text)

            ' Gamma moves before Beta, so it is the next to download once Alpha is stopped.
            SelectRows(list, "Gamma")
            Press(page, "btn_MoveUp")
            Assert.Equal({"Alpha", "Gamma", "Beta"}, Texts(list, 1))
            ' The list order and DownloadingTaskList are checked together because the move must
            ' reorder the underlying queue, not just the rows on screen.
            Assert.Equal({"Alpha", "Gamma", "Beta"}, Downloader(form).DownloadingTaskList.Select(Function(t) t.Name).ToArray())
            Using New Answerer(Function(f) Answer(f))
                SelectRows(list, "Alpha")
                Press(page, "btn_Stop")
                ' Stopping Alpha marks it Cancelled but keeps its row at index 0. The next waiting
                ' task, Gamma at index 1, then starts and reaches 50.0%, while Beta at index 2
                ' stays Waitting.
                Assert.Equal(DownloadStates.Cancelled, CType(list.Items(0).Tag, DownloadTask).State)
                Assert.True(WaitUntil(Function() list.Items(1).SubItems(5).Text = "50.0%"))
                Assert.Equal(DownloadStates.Waitting, CType(list.Items(2).Tag, DownloadTask).State)

                Press(page, "btn_Start")
                ' Start on the still-selected Alpha puts it back to Waitting rather than running
                ' it, while Gamma keeps downloading.
                Assert.Equal(DownloadStates.Waitting, CType(list.Items(0).Tag, DownloadTask).State)
                SelectRows(list, "Beta")
                Press(page, "btn_MoveDown")
                ' Beta is already last, so MoveDown leaves the order unchanged.
                Assert.Equal({"Alpha", "Gamma", "Beta"}, Texts(list, 1))
                Press(page, "btn_Delete")
            End Using
            ' Delete removes Beta from the rows, from DownloadingTaskList and from the tree count.
            ' The tree label now shows only the count, with no percentage part.
            Assert.Equal({"Alpha", "Gamma"}, Texts(list, 1))
            Assert.Equal({"Alpha", "Gamma"}, Downloader(form).DownloadingTaskList.Select(Function(t) t.Name).ToArray())
            Assert.Equal("Downloading(2)", Tree(form).Nodes("downloading").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWhileDownloadingAsksAndStopsTheDownloads()
        Using half As New HalfServer()
            WebRequest.DefaultWebProxy = half.Proxy
            Dim form As AppForm = OpenApps(folder)
            FromStore(form, chess, False)
            Dim task As DownloadTask = Downloader(form).DownloadingTaskList.Single()
            ' Waiting for 50 ensures the form is closed in the middle of a running download.
            Assert.True(WaitUntil(Function() task.Percentage = 50))
            Using New Answerer(Function(f)
                                   f.DialogResult = DialogResult.No
                                   Return True
                               End Function)
                ' Answering No to the close prompt keeps the form open. The second Close, given
                ' the default answer, disposes the form and leaves the running task Cancelled.
                form.Close()
            End Using
            Assert.False(form.IsDisposed)
            Using New Answerer(Function(f) Answer(f))
                form.Close()
            End Using
            Assert.True(form.IsDisposed)
            Assert.Equal(DownloadStates.Cancelled, task.State)
        End Using
    End Sub

    <Fact>
    Public Sub HistoryInstallsDownloadsAgainShowsDetailsAndDeletes()
        ' The history starts with chess already downloaded but not installed, as the single row
        ' and the Downloaded(1) count show.
        Downloaded(folder, chess)
        Dim form As AppForm = OpenApps(folder)
        ShowPage(form, "downloaded")
        Dim list As ListView = History(form)
        Dim page As Object = Part(form, "m_DownloadHistoryForm")
        Assert.Equal({"Chess"}, Texts(list, 1))
        Assert.Equal("Downloaded(1)", Tree(form).Nodes("downloaded").Text)
        Using New Answerer(Function(f) Answer(f))
            SelectRows(list, "Chess")
            Press(page, "btn_Install")
            Assert.True(WaitUntil(Function() AppDevice.GetApps().Exists(Function(a) a.AppName = "Contoso Chess")))
            ' Installed now, it is hidden by the not-installed filter.
            Assert.True(WaitUntil(Function() list.Items.Count = 0))
            ' Firing tsmItem_Click with the UnInstall item switches the not-installed filter so
            ' the installed row shows again. Its task is then taken from the row's Tag.
            Fire(page, "tsmItem_Click", Part(page, "tsmItem_UnInstall"), EventArgs.Empty)
            Dim task As DownloadTask = CType(list.Items(0).Tag, DownloadTask)
            ' BeginTicks is kept so the test can prove that Start downloads the same task object
            ' again rather than leaving the old record in place.
            Dim first As Long = task.BeginTicks

            SelectRows(list, "Chess")
            Press(page, "btn_Start")
            ' The wait checks both the state and the row count, because the row has to reappear
            ' once the new download succeeds.
            Assert.True(WaitUntil(Function() task.State = DownloadStates.Successful AndAlso list.Items.Count = 1))
            Assert.True(task.BeginTicks > first)

            SelectRows(list, "Chess")
            Press(page, "btn_Info")
            ' Info shows m_AppStoreForm, so the history page is shown again before the row is
            ' selected for Delete.
            Assert.True(CType(Part(form, "m_AppStoreForm"), Form).Visible)

            ShowPage(form, "downloaded")
            SelectRows(list, "Chess")
            Press(page, "btn_Delete")
            Assert.Empty(list.Items)
            ' Delete removes the row and the package file, and the task leaves DownloadedTaskList.
            Assert.False(File.Exists(task.Destination))
        End Using
        Assert.Empty(Downloader(form).DownloadedTaskList)
    End Sub

    <Fact>
    Public Sub HistoryFiltersByDeviceTypeNotInstalledNewestAndName()
        ' There are four downloads. Chess comes in versions 1.0 and 1.2 with IDs 3001 and 3002,
        ' the Weather version is already installed, and Maps carries the extra "sp" argument,
        ' which the Version filter below removes.
        Downloaded(folder, chess, StoreUrl("chess.cab", 3002, "Chess", "com.contoso.chess", "1.2"), StoreUrl("weather.cab", 2088, "Weather", "com.contoso.weather", "1.0.3"), StoreUrl("chess.cab", 5001, "Maps", "com.contoso.maps", "2.0", "sp"))
        Dim form As AppForm = OpenApps(folder)
        ShowPage(form, "downloaded")
        Dim list As ListView = History(form)
        Dim page As Object = Part(form, "m_DownloadHistoryForm")
        ' shown sorts "name version" strings so the assertions do not depend on row order.
        Dim shown As Func(Of String()) = Function() list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text & " " & i.SubItems(2).Text).OrderBy(Function(t) t).ToArray()
        ' At first: not installed (Weather 1.0.3 is) and newest (Chess 1.2 over 1.0).
        Assert.Equal({"Chess 1.2", "Maps 2.0"}, shown())
        ' The label counts all four downloads and the two hidden at first: Chess 1.0, which is
        ' older, and Weather, which is installed.
        Assert.Equal("4 in all, 2 hidden", CType(Part(page, "lbl_State"), Control).Text)
        ' Only software for this phone (a Pocket PC).
        Fire(page, "tsmItem_Click", Part(page, "tsmItem_Version"), EventArgs.Empty)
        Assert.Equal({"Chess 1.2"}, shown())
        Fire(page, "tsmItem_Click", Part(page, "tsmItem_UnInstall"), EventArgs.Empty)
        ' Switching off the not-installed and newest filters brings back Chess 1.0 and Weather.
        ' Maps stays hidden by the Version filter.
        Fire(page, "tsmItem_Click", Part(page, "tsmItem_LastVersion"), EventArgs.Empty)
        Assert.Equal({"Chess 1.0", "Chess 1.2", "Weather 1.0.3"}, shown())
        ' Switching the Version filter back off would show Maps again, but the search that follows
        ' narrows the rows to names containing CHE regardless of case.
        Fire(page, "tsmItem_Click", Part(page, "tsmItem_Version"), EventArgs.Empty)
        Dim search As ndSearch = CType(Part(form, "ndSearch"), ndSearch)
        search.SearchText = "CHE"
        ' The timer handler is fired directly, so the search applies without waiting for the
        ' timer. The tree count then follows the filtered rows.
        Fire(form, "ndSearch_TextChangedByTimer", search, EventArgs.Empty)
        Assert.Equal({"Chess 1.0", "Chess 1.2"}, shown())
        Assert.Equal("Downloaded(2)", Tree(form).Nodes("downloaded").Text)
    End Sub

    <Fact>
    Public Sub SoftwareIsAddedToNewAndExistingCategoriesAndRemoved()
        Downloaded(folder, chess, StoreUrl("weather.cab", 2089, "Weather", "com.contoso.weather", "1.1"))
        Dim form As AppForm = OpenApps(folder)
        ShowPage(form, "downloaded")
        Dim list As ListView = History(form)
        Dim page As Object = Part(form, "m_DownloadHistoryForm")
        Dim menu As ToolStripMenuItem = CType(Part(page, "tsmItem_Category"), ToolStripMenuItem)
        ' Adding a category with both rows selected creates Games. Its tree node is named by the
        ' new category ID, 1, and sits after the downloading and downloaded nodes.
        Using New Answerer(Function(f) Answer(f, "Games"))
            SelectRows(list, "Chess", "Weather")
            Fire(page, "tsmItem_Add_Click", Nothing, EventArgs.Empty)
        End Using
        Assert.Equal({"downloading", "downloaded", "1"}, NodeNames(Tree(form).Nodes("label_download")))
        Assert.Equal("Games(2)", Tree(form).Nodes("1").Text)
        ' Tools becomes category 2. Chess joins it through the add dialog, and Weather through the
        ' existing Tools entry in the tsmItem_Category drop-down, passed as the sender to
        ' AddCategoryToDb.
        Using New Answerer(Function(f) Answer(f, "Tools"))
            SelectRows(list, "Chess")
            Fire(page, "tsmItem_Add_Click", Nothing, EventArgs.Empty)
            ' The existing category's entry in the menu adds to it.
            SelectRows(list, "Weather")
            Fire(page, "AddCategoryToDb", menu.DropDownItems.Cast(Of ToolStripItem)().Single(Function(i) i.Text = "Tools"), EventArgs.Empty)
        End Using
        Assert.Equal("Tools(2)", Tree(form).Nodes("2").Text)

        ShowPage(form, "2")
        Assert.Equal({"Chess", "Weather"}, Texts(list, 1).OrderBy(Function(t) t).ToArray())
        Using New Answerer(Function(f) Answer(f))
            SelectRows(list, "Chess")
            ' DeleteSoftware takes Chess out of the shown category only; both downloads still
            ' exist at the end. DeleteCategory then removes node 2 and checks the downloaded node
            ' again, while Games stays.
            Fire(page, "tsmItem_DeleteSoftware_Click", Nothing, EventArgs.Empty)
            Assert.Equal({"Weather"}, Texts(list, 1))
            Fire(page, "tsmItem_DeleteCategory_Click", Nothing, EventArgs.Empty)
        End Using
        Assert.Equal({"downloading", "downloaded", "1"}, NodeNames(Tree(form).Nodes("label_download")))
        Assert.True(Tree(form).Nodes("downloaded").Checked)
        Assert.Equal({"Games"}, Downloader(form).GetAllCategory().Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("name"))).ToArray())
        Assert.Equal(2, Downloader(form).DownloadedTaskList.Count)
    End Sub

    <Fact>
    Public Sub ManageDialogAddsRenamesEmptiesAndDeletesCategories()
        Downloaded(folder, chess)
        Dim store As HttpDownloader = HttpDownloader.GetInstance(folder)
        ' With True, the category is created together with the entry. The store test below shows
        ' that the same call returns -1 when the name already exists.
        store.InsertTaskByCategory("3001", "Games", True)
        Dim form As AppForm = OpenApps(folder)
        Dim manage As New CategoryManageForm()
        ' The dialog needs the app form in its private m_AppForm field, set here by reflection
        ' before Open. This is how its changes reach the form's tree and history menu in the
        ' asserts below.
        manage.GetType().GetField("m_AppForm", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(manage, form)
        Open(manage)
        Dim cats As ndTreeView = CType(Part(manage, "tvwList"), ndTreeView)
        Dim list As ListView = CType(Part(manage, "lv_Manage"), ListView)
        Assert.Equal({"Games"}, NodeTexts(cats.Nodes("label_category")))
        Assert.Equal({"Chess"}, Texts(list, 1))
        Using New Answerer(Function(f) Answer(f, "Tools"))
            Press(manage, "btn_add")
        End Using
        Assert.Equal({"Games", "Tools"}, NodeTexts(cats.Nodes("label_category")))
        ' The new category reaches the app form as tree node 2 and as an entry in the history
        ' page's category menu.
        Assert.Equal("Tools", Tree(form).Nodes("2").Text)
        Assert.Contains("Tools", CType(Part(Part(form, "m_DownloadHistoryForm"), "tsmItem_Category"), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
        ' A name in use is refused: the dialog comes back until another is given.
        Dim names As New Queue(Of String)({"Tools", "Fun"})
        ' Only CategoryEditForm takes names from the queue, and any other dialog gets "". The
        ' first name, Tools, collides, so the edit dialog opens again and takes Fun, which keeps
        ' ID 1.
        Using New Answerer(Function(f) Answer(f, If(TypeOf f Is CategoryEditForm, names.Dequeue(), "")))
            Press(manage, "btn_Edit")
        End Using
        Assert.Equal({"Fun", "Tools"}, NodeTexts(cats.Nodes("label_category")))
        Assert.Equal("Fun", Tree(form).Nodes("1").Text)
        Using New Answerer(Function(f) Answer(f, "Chess Pro"))
            list.Items(0).Selected = True
            ' Renaming the software also changes the task name in the store. DeleteFile empties
            ' the category's list, and Delete removes category 1, leaving only Tools and no
            ' software mapped to ID 1.
            Press(manage, "btn_EditSofeware")
            Assert.Equal({"Chess Pro"}, Texts(list, 1))
            Assert.Equal("Chess Pro", store.DownloadedTaskList.Single().Name)
            list.Items(0).Selected = True
            Press(manage, "btn_DeleteFile")
            Assert.Empty(list.Items)
            Press(manage, "btn_Delete")
        End Using
        Assert.Equal({"Tools"}, NodeTexts(cats.Nodes("label_category")))
        Assert.Equal({"downloading", "downloaded", "2"}, NodeNames(Tree(form).Nodes("label_download")))
        Assert.Empty(store.GetAllTaskIDByID("1"))
    End Sub

    <Fact>
    Public Sub CategoryStoreKeepsNamesUniqueAndEachSoftwareOnceAcrossRuns()
        Downloaded(folder, chess)
        Dim store As HttpDownloader = HttpDownloader.GetInstance(folder)
        ' AddCategory returns the new ID, or -1 for a name in use. InsertTaskByCategory returns -1
        ' when True meets an existing name, when software is already in the category, or when the
        ' software or category is unknown. Otherwise it returns the category ID, such as 2 for the
        ' new Tools.
        Assert.Equal(1, store.AddCategory("Games"))
        Assert.Equal(-1, store.AddCategory("Games"))
        Assert.Equal(-1, store.InsertTaskByCategory("3001", "Games", True))
        Assert.Equal(1, store.InsertTaskByCategory("3001", "Games", False))
        Assert.Equal(-1, store.InsertTaskByCategory("3001", "Games", False))
        Assert.Equal(-1, store.InsertTaskByCategory("9999", "Games", False))
        Assert.Equal(-1, store.InsertTaskByCategory("3001", "Nothing", False))
        Assert.Equal(2, store.InsertTaskByCategory("3001", "Tools", True))
        ' UpdateCategory gives "" when the new name is taken and the category ID as text on
        ' success. A target that is not a category ID, such as "downloaded", removes nothing and
        ' gives "".
        Assert.Equal("", store.UpdateCategory("Games", "Tools"))
        Assert.Equal("1", store.UpdateCategory("Games", "Fun"))
        Assert.Equal("", store.DeleteTaskFromCategoryByID("downloaded", "3001"))

        ' The next run reads the same store back.
        HttpDownloader.GetInstance(Path.Combine(folder, "other"))
        store = HttpDownloader.GetInstance(folder)
        Assert.Equal({"1 Fun", "2 Tools"}, store.GetAllCategory().Rows.Cast(Of DataRow)().Select(Function(r) r(0) & " " & r(1)).ToArray())
        Assert.Equal({"Chess"}, store.GetCategoryInfo("Fun").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("name"))).ToArray())
        ' The delete calls return the category name when something was removed and "" when it was
        ' already gone.
        Assert.Equal("Fun", store.DeleteTaskFromCategoryByID("1", "3001"))
        Assert.Equal("", store.DeleteTaskFromCategoryByID("1", "3001"))
        Assert.Equal("Tools", store.DeleteCategoryByID("2"))
        Assert.Equal("", store.DeleteCategoryByID("2"))
        Assert.True(store.IsContainCategory("Fun"))
        Assert.False(store.IsContainCategory("Tools"))
        ' Removing a download takes it out of its categories too.
        store.InsertTaskByCategory("3001", "Fun", False)
        ' Remove also clears the download's entries in every category, here category 1.
        store.Remove("3001")
        Assert.Empty(store.GetAllTaskIDByID("1"))
        Assert.Empty(store.DownloadedTaskList)
    End Sub

    <Fact>
    Public Sub ContainsTellsDownloadedFromQueuedFromUnknown()
        Dim store As HttpDownloader = HttpDownloader.GetInstance(folder)
        ' Contains gives Exist for a finished download whose file is still present, and NotExist
        ' once that file is deleted. It gives Downloaded for a task still in the queue, which the
        ' HalfServer keeps unfinished, and NotExist again after Cancel.
        Assert.Equal(ContainsOptions.NotExist, store.Contains(chess))
        Downloaded(folder, chess)
        Assert.Equal(ContainsOptions.Exist, store.Contains(chess))
        Assert.Same(store.DownloadedTaskList(0), store.GetDownloadTaskBySource(chess))
        ' The package was deleted from the computer: it can be downloaded again.
        File.Delete(store.DownloadedTaskList(0).Destination)
        Assert.Equal(ContainsOptions.NotExist, store.Contains(chess))
        Using half As New HalfServer()
            WebRequest.DefaultWebProxy = half.Proxy
            Dim task As DownloadTask = store.StartDownload(Nothing, chess, "Chess", "0", "", False, False, Nothing, Nothing)
            Assert.Equal(ContainsOptions.Downloaded, store.Contains(chess))
            store.Cancel(task.ID)
            Assert.Equal(ContainsOptions.NotExist, store.Contains(chess))
        End Using
    End Sub

    <Fact>
    Public Sub RequestValueIsReadFromTheLowercasedQueryAndDecoded()
        ' The whole query is lowercased, so values come back lowercased, and a "+" decodes to a
        ' space. A key with a trailing "=" still matches, and "ext" is not confused with "next".
        Assert.Equal("chess deluxe", AppCommon.GetRequestValue("http://s/d.cab?f_id=1&f_name=Chess+Deluxe&ext=cab", "f_name"))
        Assert.Equal("1", AppCommon.GetRequestValue("http://s/d.cab?F_ID=1", "f_id="))
        Assert.Equal("cab", AppCommon.GetRequestValue("http://s/d.cab?f_id=1&next=2&ext=cab", "ext"))
        ' A missing key, an empty key, or a string that starts with the query mark all give "".
        Assert.Equal("", AppCommon.GetRequestValue("http://s/d.cab?f_id=1", "ext"))
        Assert.Equal("", AppCommon.GetRequestValue("?f_id=1", "f_id"))
        Assert.Equal("", AppCommon.GetRequestValue("http://s/d.cab?f_id=1", ""))
    End Sub

    <Fact>
    Public Sub NewCategoryNameMustNotBeBlankOrHoldSpecialCharactersAndAtMostTwentyAreMade()
        For Each form As Form In {CType(New CategoryAddForm(), Form), New CategoryEditForm()}
            Open(form)
            Dim box As Control = CType(Part(form, If(TypeOf form Is CategoryAddForm, "txtName", "txtRename")), Control)
            ' A blank name and each special character in this list are refused with exactly one
            ' message, and the dialog result stays None. "Games (new)" shows that spaces and
            ' brackets are allowed.
            For Each name As String In {"   ", "a\b", "a/b", "a;b", "a""b", "a*b", "a?b", "a<b", "a>b", "a|b", "a'b", "a&b"}
                box.Text = name
                Using asked As New Answerer(Function(f) Answer(f))
                    Press(form, "nd_btn_save")
                    Assert.Single(asked.Seen)
                End Using
                Assert.Equal(DialogResult.None, form.DialogResult)
            Next
            box.Text = "Games (new)"
            Press(form, "nd_btn_save")
            Assert.Equal(DialogResult.OK, form.DialogResult)
        Next

        Downloaded(folder, chess)
        Dim apps As AppForm = OpenApps(folder)
        ShowPage(apps, "downloaded")
        Dim page As Object = Part(apps, "m_DownloadHistoryForm")
        ' m_CategoryNum is set to 20 by reflection to put the page at its limit. The next add only
        ' shows an Information message, and no category is stored.
        page.GetType().GetField("m_CategoryNum", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(page, 20)
        Using asked As New Answerer(Function(f) Answer(f, "Games"))
            SelectRows(History(apps), "Chess")
            Fire(page, "tsmItem_Add_Click", Nothing, EventArgs.Empty)
            Assert.Equal({"Information"}, asked.Seen)
        End Using
        Assert.Equal(0, Downloader(apps).GetAllCategory().Rows.Count)
    End Sub

    <Fact>
    Public Sub ExcelToolWritesCellsAndReadsThemBack()
        Dim file As String = Path.Combine(folder, "book.txt")
        ' Not disposed: Marshal.ReleaseComObject refuses the stand-in's managed objects.
        Dim excel As New ExcelTool()
        Assert.True(excel.CreateSheet())
        excel.SetCell(2, 1, "Name")
        excel.SetCell(2, 2, "Number")
        excel.SetCell(3, 1, "Zhang, Wei")
        ' The text format "@" is set before the value is written, so the leading zero survives the
        ' save and the reload.
        excel.SetCellsNumberFormatLocal(3, 2, 3, 2, "@")
        excel.SetCell(3, 2, "013912345678")
        excel.SetFont(2, 1, 2, 2, 12, True, 3)
        excel.MergeCell(1, 1, 1, 2)
        Assert.Equal(2, excel.GetCount())
        Assert.True(excel.Save(file))
        ' A fresh ExcelTool needs CreateSheet before Open can read the saved file.
        excel = New ExcelTool()
        excel.CreateSheet()
        Assert.True(excel.Open(file))
        Assert.Equal("013912345678", excel.GetCell(3, 2))
        Assert.Equal("Zhang, Wei", excel.GetCell(3, 1))
    End Sub
End Class
