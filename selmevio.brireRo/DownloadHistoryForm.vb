' Shows the tasks the shared downloader has finished and lets the user install, re-download,
' delete and file them into categories. It also keeps the count suffixes on the parent form's tree
' nodes in step with what is shown. LoadList is the hub: it starts from the downloader's
' downloaded list and applies, in order, the device-fit, not-installed and newest-version toggles,
' the name filter and an optional category. It then fills the list view, writes counts, re-sorts
' and resets the buttons. Almost every action ends by calling LoadList again, so it relies on
' m_AppForm, which InitControls sets from the parent form before the first load. Install requests
' pass through m_downloadedQueue, and InstallCAB drains it behind the m_BlnInstall guard.
Imports System
Imports System.Windows.Forms
Imports WindowsMobile
Imports WindowsCommon
Imports PriviZo.SDK.Utility

Public Class DownloadHistoryForm
    Inherits selmevio.ndWin32.GuiBaseForm

    Private Delegate Sub CrossThreadCallback()

    ''' <summary>
    ''' Tasks waiting to be installed. btn_Install_Click enqueues each selected task once (it skips
    ''' tasks already queued), and InstallCAB dequeues until the queue is empty, so anything left
    ''' after a failed install is picked up by the next call.
    ''' </summary>
    Friend m_downloadedQueue As New Queue(Of DownloadTask)
    ''' <summary>
    ''' Name filter passed to every LoadList call made from this form; an empty value skips the
    ''' search stage entirely, otherwise GetUserSearchTask keeps only names containing it, ignoring
    ''' case.
    ''' </summary>
    Friend m_Filter As String = ""
    ''' <summary>
    ''' Number of user categories: seeded from the downloader's category table in InitControls,
    ''' raised when AddToCategory creates a category, lowered (never below zero) when one is
    ''' deleted; tsmItem_Add_Click refuses to create more once it reaches 20.
    ''' </summary>
    Friend m_CategoryNum As Integer = 0
    ''' <summary>
    ''' Index of the column last sorted by the user; LoadList reapplies it after every reload. The
    ''' default 5 is the download-time column, the sixth column added in InitControls (0 icon, 1
    ''' name, 2 version, 3 size, 4 type, 5 time).
    ''' </summary>
    Private m_sortIndex As Integer = 5
    ''' <summary>
    ''' Parent form that owns the downloader, the category tree, the image list and the other panes;
    ''' assigned in InitControls, and nearly every method here dereferences it.
    ''' </summary>
    Private m_AppForm As AppForm = Nothing

    ''' <summary>
    ''' True only while InstallCAB is draining the queue; a second call during that time does
    ''' nothing, and both the success and the exception paths set it back to False.
    ''' </summary>
    Private m_BlnInstall As Boolean = False
    ''' <summary>
    ''' True while AddToCategory or DeletSofewareByCategory is running with the form disabled; each
    ''' of their exits, including the exception path, clears it again.
    ''' </summary>
    Private m_BlnCategoryOperation As Boolean = False

    ''' <summary>
    ''' Lets other code see whether an install pass is in progress.
    ''' </summary>
    Friend ReadOnly Property BlnInstalling() As Boolean
        Get
            Return m_BlnInstall
        End Get
    End Property

    ''' <summary>
    ''' Lets other code see whether a category add or remove is in progress.
    ''' </summary>
    Friend ReadOnly Property BlnCategoryOperation() As Boolean
        Get
            Return m_BlnCategoryOperation
        End Get
    End Property

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the list view and filter defaults and then loads the data. The parent must be
    ''' captured first because the image list, the downloader and the tree all come from it. For
    ''' each stored category it adds a menu entry wired to AddCategoryToDb and calls LoadList for
    ''' that category, which writes the category's count onto its tree node. Each of those calls
    ''' clears and refills the list. The final LoadList with no category leaves all downloaded tasks
    ''' on screen and updates the Downloaded node.
    ''' </summary>
    Protected Overrides Sub InitControls()
        MyBase.InitControls()

        ' Turns off closing by the Escape key, a switch provided by the base form.
        Me.PressEscCanClose = False

        ''''设置窗体操作
        m_AppForm = Me.ParentForm

        ''''设置listview
        With Me.lvw_History
            .Columns.Clear()
            .View = View.Details
            .GridLines = True
            .FullRowSelect = True 'list中每一行整行选中
            .HideSelection = False   'list失去焦点后是否保留选中项目.True:保持,False:不保持
            .MultiSelect = True  'item可以多选
            .LabelEdit = False
            .SmallImageList = m_AppForm.ImageList2
            .CheckBoxes = False

            ' Column 0 is an unnamed 24-pixel slot for the row icon. The others get keys that
            ' SetInterface uses to replace the header text with localized strings, so a key rename
            ' here must be matched there.
            .Columns.Add("", 24)
            .Columns.Add("name", "#软件名称", 180)
            .Columns.Add("version", "#软件版本", 85)
            ' Column 3 holds the formatted size; it is the column ColumnClick sorts with the flag
            ' set to True, and AddItemToListview keeps the raw size in that sub-item's Tag.
            .Columns.Add("size", "#软件大小", 100).TextAlign = HorizontalAlignment.Right
            .Columns.Add("type", "#软件类型", 70)
            .Columns.Add("downloadTime", "#下载时间", 140).TextAlign = HorizontalAlignment.Right
        End With

        ' Default filters: the device-fit filter starts off, while the not-installed and
        ' newest-only filters start on, so the first load already hides installed and superseded
        ' tasks.
        Me.tsmItem_Version.Checked = False
        Me.tsmItem_UnInstall.Checked = True
        Me.tsmItem_LastVersion.Checked = True

        ''''设置分类
        Dim dtCategory As DataTable = m_AppForm.m_httpDownloader.GetAllCategory
        ' Column 1 of each category row is used as the name and column 0 as the ID; the ID later
        ' becomes the key of the category's tree node.
        If (Not (dtCategory Is Nothing)) AndAlso dtCategory.Rows.Count > 0 Then
            Dim dr As DataRow
            For Each dr In dtCategory.Rows
                ' Appending "" turns the cell value into a string for the menu text; clicking the
                ' entry later adds the selected tasks to this category by that text.
                Me.tsmItem_Category.DropDownItems.Add(dr(1) & "", Nothing, New EventHandler(AddressOf AddCategoryToDb))
                Me.LoadList(Me.m_Filter, dr(1) & "", dr(0) & "")
            Next
            m_CategoryNum = dtCategory.Rows.Count
        End If
        ' Run last so that the visible list is the unfiltered-by-category view regardless of how
        ' many categories were loaded above.
        Me.LoadList(Me.m_Filter)
    End Sub

    ''' <summary>
    ''' Applies localized text to the column headers by the keys set in InitControls, to the bottom
    ''' buttons and to the filter and context menu entries.
    ''' </summary>
    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()

        Me.lvw_History.Columns("name").Text = MyResource.GetString("Common.Columns.SoftName")
        Me.lvw_History.Columns("version").Text = MyResource.GetString("Application.Columns.Version") ' "#版本"
        Me.lvw_History.Columns("size").Text = MyResource.GetString("Book.Columns.BookSize") ' "#大小"
        Me.lvw_History.Columns("type").Text = MyResource.GetString("Common.Columns.Type") ' "#类型"
        Me.lvw_History.Columns("downloadTime").Text = MyResource.GetString("Common.Columns.DownloadTime") ' "#下载时间"
        Me.btn_Install.ndText = MyResource.GetString("Applications.Button.Install") ' "#安装选中项"
        Me.btn_Start.ndText = MyResource.GetString("Applications.Button.ReDownload") ' "#重新下载"
        Me.btn_Delete.ndText = MyResource.GetString("Common.Button.Delete") ' "#删除"
        Me.btn_Info.Text = MyResource.GetString("Application.Button.Detail")
        Me.btnSelectAll.ndText = MyResource.GetString("Common.Button.SelectAll") ' "#全选"
        Me.btnSelectNone.ndText = MyResource.GetString("Common.Button.SelectNone") ' "#不选"
        Me.btnReSelect.ndText = MyResource.GetString("Common.Button.ReSelect") ' "#反选"
        Me.btn_Filter.ndText = MyResource.GetString("Applications.Button.Filter") ' "#过滤"
        Me.btn_Manage.ndText = MyResource.GetString("CategoryManage.Text")


        Me.tsmItem_Version.Text = MyResource.GetString("Applications.MenuItem.OnlyVersion")
        Me.tsmItem_UnInstall.Text = MyResource.GetString("Applications.MenuItem.UnInstall")
        Me.tsmItem_LastVersion.Text = MyResource.GetString("Applications.MenuItem.ShowNew")

        Me.tsmItem_Install.Text = MyResource.GetString("Applications.Button.Install") ' "#安装"
        Me.tsmItem_ReDownload.Text = MyResource.GetString("Applications.Button.ReDownload") ' "#重新下载"
        Me.tsmItem_Delete.Text = MyResource.GetString("Common.Button.Delete") ' "#删除"
        Me.tsmItem_Category.Text = MyResource.GetString("Applications.Button.Category") ' "#软件分类"
        Me.tsmItem_Info.Text = MyResource.GetString("Applications.Button.Info") ' "#详细资料"

        Me.tsmItem_AddCategory.Text = MyResource.GetString("Applications.Button.AddCategory") ' "#添加到新的分类"
        Me.tsmItem_DeleteSoftware.Text = MyResource.GetString("CategoryManage.Button.RemoveFile") ' "#从分类中删除该软件"
        Me.tsmItem_DeleteCategory.Text = MyResource.GetString("CategoryManage.Button.DeleteCategory") ' "#删除分类"
        Me.tsmItem_Manage.Text = MyResource.GetString("CategoryManage.Text") ' "#分类管理"
    End Sub

    ''' <summary>
    ''' Gives each bottom button its icon and a shared background for the hover and pressed states,
    ''' with no image at rest. The info button instead uses three images of its own for its three
    ''' states and no icon.
    ''' </summary>
    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()

        Me.NdPanel1.ndBackgroundImage = MyResourceDLL.GetImage("BottomPanel_Background")

        Me.btn_Install.ndIconImage = MyResourceDLL.GetImage("f_Install") ' "#安装
        Me.btn_Install.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg") ' "#安装
        Me.btn_Install.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg") ' "#安装
        Me.btn_Install.ndImageMouseLeave = Nothing

        Me.btn_Start.ndIconImage = MyResourceDLL.GetImage("f_Warning") ' "#重新下载"
        Me.btn_Start.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg") ' "#重新下载"
        Me.btn_Start.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg") ' "#重新下载"
        Me.btn_Start.ndImageMouseLeave = Nothing

        Me.btn_Delete.ndIconImage = MyResourceDLL.GetImage("f_del") ' "#删除"
        Me.btn_Delete.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg") ' "#删除"
        Me.btn_Delete.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg") ' "#删除"
        Me.btn_Delete.ndImageMouseLeave = Nothing

        Me.btnSelectAll.ndIconImage = MyResourceDLL.GetImage("SelectAll")
        Me.btnSelectAll.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg")
        Me.btnSelectAll.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg")
        Me.btnSelectAll.ndImageMouseLeave = Nothing

        Me.btnReSelect.ndIconImage = MyResourceDLL.GetImage("SelectInv")
        Me.btnReSelect.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg")
        Me.btnReSelect.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg")
        Me.btnReSelect.ndImageMouseLeave = Nothing

        Me.btnSelectNone.ndIconImage = MyResourceDLL.GetImage("SelectNone")
        Me.btnSelectNone.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg")
        Me.btnSelectNone.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg")
        Me.btnSelectNone.ndImageMouseLeave = Nothing

        Me.btn_Manage.ndIconImage = MyResourceDLL.GetImage("fav")
        Me.btn_Manage.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_Manage.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_Manage.ndImageMouseLeave = Nothing

        Me.btn_Filter.ndIconImage = MyResourceDLL.GetImage("f_Filter") ' "#过滤"
        Me.btn_Filter.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg") ' "#过滤"
        Me.btn_Filter.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg") ' "#过滤"
        Me.btn_Filter.ndImageMouseLeave = Nothing

        Me.btn_Info.ndImageMouseDown = MyResourceDLL.GetImage("btninfo_d")
        Me.btn_Info.ndImageMouseHover = MyResourceDLL.GetImage("btninfo_h")
        Me.btn_Info.ndImageMouseLeave = MyResourceDLL.GetImage("btninfo")
    End Sub

    ''' <summary>
    ''' Passes the cancel flag to the base form by reference, so the base class alone decides
    ''' whether closing goes ahead.
    ''' </summary>
    Protected Overrides Sub BeforeFormClose(ByRef pblnCancelClose As Boolean)
        MyBase.BeforeFormClose(pblnCancelClose)
    End Sub

    ''''' 事件
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        SelectAll(Me.lvw_History)
    End Sub

    Private Sub btnSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectNone.Click
        SelectNone(Me.lvw_History)
    End Sub

    Private Sub btnReSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReSelect.Click
        ReSelect(Me.lvw_History)
    End Sub

    ''' <summary>
    ''' Enables or disables the three task actions together; the selection handler turns them on
    ''' when something is selected, while LoadList and InstallCAB turn them off.
    ''' </summary>
    Private Sub SetControlState(ByVal blnValue As Boolean)
        Me.btn_Install.Enabled = blnValue
        Me.btn_Delete.Enabled = blnValue
        Me.btn_Start.Enabled = blnValue
    End Sub

    Private Sub SelectAll(ByVal lv As ListView)
        ' Setting Selected on each item raises the list view's selection change, which refreshes
        ' the buttons and the note label.
        For Each item As ListViewItem In lv.Items
            item.Selected = True
        Next
    End Sub

    Private Sub SelectNone(ByVal lv As ListView)
        For Each item As ListViewItem In Me.lvw_History.Items
            item.Selected = False
        Next
    End Sub

    Private Sub ReSelect(ByVal lv As ListView)
        For Each item As ListViewItem In Me.lvw_History.Items
            ' Flips each row: with rows A selected and B not, the result is B selected and A not.
            item.Selected = Not item.Selected
        Next
    End Sub

    ''' <summary>
    ''' Keeps the tasks that do not match an installed app in m_AppForm.appInfoList by both
    ''' identifier and version, compared without regard to case. For example, a task "x.y" at "1.0"
    ''' is dropped when "X.Y" at "1.0" is installed, but kept when only "1.1" is. Tasks with an
    ''' empty identifier are always kept, a Nothing list gives an empty list, and any exception ends
    ''' the scan and returns the tasks gathered so far.
    ''' </summary>
    Private Function GetUnInstallTask(ByVal list As List(Of DownloadTask)) As List(Of DownloadTask)
        Dim temp As New List(Of DownloadTask)
        Try
            If (Not (list Is Nothing)) Then
                For Each p As DownloadTask In list
                    Dim blnSame As Boolean = False
                    If (Not (m_AppForm.appInfoList Is Nothing)) Then
                        For Each p2 As WindowsMobile.AppItem In m_AppForm.appInfoList
                            If (Not String.IsNullOrEmpty(p.Identifier)) AndAlso (p.Identifier.ToLower.Equals(p2.Identifier.ToLower)) Then
                                ' The version is compared only after the identifier has matched,
                                ' so an identifier match with a different version leaves blnSame
                                ' False and the scan goes on.
                                If p.Version.ToLower.Equals(p2.Version.ToLower) Then
                                    blnSame = True
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    If Not blnSame Then
                        temp.Add(p)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return temp
    End Function

    ''' <summary>
    ''' Drops a task when another task with the same identifier, or an installed app with that
    ''' identifier, wins the version comparison. A loss counts when VersionAnalyzer.CompareVersion
    ''' returns the other side's version string. For tasks X 1.0 and X 2.0: if the call on ("1.0",
    ''' "2.0") returns "2.0", the 1.0 task is dropped, and the 2.0 task stays if the reverse call
    ''' does not return "1.0".
    ''' </summary>
    Private Function GetLastVersionTask(ByVal list As List(Of DownloadTask)) As List(Of DownloadTask)
        Dim temp As New List(Of DownloadTask)
        If Not (list Is Nothing) Then
            For i As Integer = 0 To list.Count - 1
                Dim blnSame As Boolean = False
                If Not (list(i) Is Nothing) Then
                    For j As Integer = 0 To list.Count - 1
                        ' Identifiers are compared here with a case-sensitive Equals, unlike
                        ' GetUnInstallTask, which lowercases both sides.
                        If i <> j AndAlso Not (list(j) Is Nothing) AndAlso (list(i).Identifier.Equals(list(j).Identifier)) Then
                            Dim result As String = VersionAnalyzer.CompareVersion(list(i).Version, list(j).Version)
                            If result.Equals(list(j).Version) Then
                                blnSame = True
                                Exit For
                            End If
                        End If
                    Next

                    ' Second pass against installed apps: a task is also hidden when an installed
                    ' copy's version wins, so only tasks newer than what is on the device survive.
                    For Each p2 As WindowsMobile.AppItem In m_AppForm.appInfoList
                        If (Not String.IsNullOrEmpty(p2.Identifier)) AndAlso (p2.Identifier.Equals(list(i).Identifier)) Then
                            Dim result2 As String = VersionAnalyzer.CompareVersion(list(i).Version, p2.Version)
                            If (result2.Equals(p2.Version)) Then
                                blnSame = True
                                Exit For
                            End If
                        End If
                    Next
                    If Not blnSame Then
                        temp.Add(list(i))
                    End If
                End If
            Next
        End If
        Return temp
    End Function

    ''' <summary>
    ''' Keeps tasks whose name contains the filter, ignoring case; InStr is 1-based and returns 0
    ''' when absent, so filter "map" keeps "CityMaps" (position 5). An empty filter matches every
    ''' name because InStr returns 1 for an empty search string.
    ''' </summary>
    Private Function GetUserSearchTask(ByVal list As List(Of DownloadTask), Optional ByVal filter As String = "") As List(Of DownloadTask)
        Dim tasklist As New List(Of DownloadTask)
        If (Not list Is Nothing) Then
            For Each task As DownloadTask In list
                If InStr(task.Name.ToLower, filter.ToLower) > 0 Then
                    tasklist.Add(task)
                End If
            Next
        End If
        Return tasklist
    End Function

    ''' <summary>
    ''' Removes the given task IDs from the category whose ID is the Name of the tree node selected
    ''' in the parent. A wait form shows the category name, the total and the number processed. It
    ''' disables this form meanwhile, reloads the category view if at least one removal succeeded,
    ''' and then reports successes and failures in one message box. Returns True when it ran
    ''' through, and False after any exception, with the form re-enabled in both cases.
    ''' </summary>
    Private Function DeletSofewareByCategory(ByVal strList As List(Of String)) As Boolean
        Try
            Dim categoryName As String = String.Empty
            Dim successCount As Integer = 0
            Dim wf As New selmevio.ndWin32.WaitForm()
            Dim categoryID As String = String.Empty
            Dim everySuccessCount As Integer = 0
            Me.m_BlnCategoryOperation = True
            Me.Enabled = False
            ' Read before any checks, so a selected tree node is a precondition; without one the
            ' exception path returns False.
            categoryID = Me.m_AppForm.tvwList.SelectedNode.Name.Trim
            If (Not strList Is Nothing) AndAlso (Not m_AppForm Is Nothing) AndAlso (Not m_AppForm.m_httpDownloader Is Nothing) Then
                wf.ProgressMaxValue = 100
                For Each id As String In strList
                    ' A non-empty return means the task was removed, and the returned text is the
                    ' category name used in the messages; an empty string counts as a failure.
                    Dim tempName As String = m_AppForm.m_httpDownloader.DeleteTaskFromCategoryByID(categoryID, id)
                    If tempName <> String.Empty Then
                        categoryName = tempName
                        successCount += 1
                    End If
                    ' Counts every processed ID, success or not, for the progress text.
                    everySuccessCount += 1
                    If Not wf.IsDisposed Then
                        wf.ShowAndSetText(String.Format(MyResource.GetString("CategoryManage.Message.Deleting"), categoryName, strList.Count, everySuccessCount))
                        ' Pumps pending messages so the wait form repaints inside this tight loop
                        ' on the UI thread.
                        System.Windows.Forms.Application.DoEvents()
                    End If
                Next
                ' The reload is skipped when nothing succeeded, because categoryName then stays
                ' empty.
                If categoryName <> String.Empty AndAlso Not (m_AppForm Is Nothing) AndAlso Not (m_AppForm.tvwList Is Nothing) AndAlso Not (m_AppForm.tvwList.SelectedNode Is Nothing) Then
                    LoadList(m_Filter, categoryName, categoryID)
                End If
                If Not wf.IsDisposed Then
                    wf.ProgressValue = wf.ProgressMaxValue
                    wf.Close()
                End If
            End If

            ' Example: 5 IDs with 3 successes gives the success text filled with (name, 5, 3)
            ' followed by the failure text filled with 2.
            Dim message As String = String.Format(MyResource.GetString("CategoryManage.Message.DeleteSuccess"), categoryName, strList.Count, successCount)
            If (strList.Count - successCount) > 0 Then
                message = message + String.Format(MyResource.GetString("CategoryManage.Message.DeleteFail"), strList.Count - successCount)
            End If
            MessageBox.Show(message, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.m_BlnCategoryOperation = False
            Me.Enabled = True
            Return True
        Catch ex As Exception
            Me.m_BlnCategoryOperation = False
            Me.Enabled = True
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Click handler shared by every category entry under tsmItem_Category. The clicked entry's
    ''' text is the target category name, and the selected tasks' IDs are added to that existing
    ''' category. The ID is read from the Tag by late binding, and errors are ignored.
    ''' </summary>
    Friend Sub AddCategoryToDb(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tsmItemDate As ToolStripItem = CType(sender, ToolStripItem)
        Dim strList As New List(Of String)

        Try
            Dim item As ListViewItem
            If Me.lvw_History.SelectedItems.Count > 0 Then
                For Each item In Me.lvw_History.SelectedItems
                    strList.Add(item.Tag.ID)
                Next
                Me.AddToCategory(tsmItemDate.Text.Trim, strList, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds task IDs to a category, creating it when isNewCategory is True; a new name that already
    ''' exists shows a message and adds nothing. Only the first insert passes isNewCategory, so the
    ''' category is created once and the later IDs join it. A return above -1 from
    ''' InsertTaskByCategory is taken as the category ID and as success. Returns True when at least
    ''' one ID was added. If the parent or its downloader is Nothing, no Return is reached and the
    ''' function gives the default False.
    ''' </summary>
    Private Function AddToCategory(ByVal strName As String, ByVal strList As List(Of String), Optional ByVal isNewCategory As Boolean = True) As Boolean
        Dim categoryID As Integer = -1
        Dim successCount As Integer = 0
        Dim blnAdd As Boolean = True
        Dim wf As New selmevio.ndWin32.WaitForm()
        Dim everySuccessCount As Integer = 0
        Dim existList As New List(Of String)
        Try
            Me.m_BlnCategoryOperation = True
            Me.Enabled = False
            If (Not m_AppForm Is Nothing) AndAlso (Not m_AppForm.m_httpDownloader Is Nothing) Then
                If isNewCategory Then
                    If m_AppForm.m_httpDownloader.IsContainCategory(strName) Then
                        MessageBox.Show(String.Format(MyResource.GetString("Application.Message.CategoryExist"), strName), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        blnAdd = False
                    End If
                End If

                wf.ProgressMaxValue = 100

                If Not strList Is Nothing Then
                    If blnAdd Then
                        For i As Integer = 0 To strList.Count - 1
                            Dim categoryIDTemp As Integer = 0
                            If i = 0 Then
                                ' The first task of the batch carries the create flag, so the
                                ' downloader can create the category together with its first
                                ' member.
                                categoryIDTemp = m_AppForm.m_httpDownloader.InsertTaskByCategory(strList(i), strName, isNewCategory)
                            Else
                                categoryIDTemp = m_AppForm.m_httpDownloader.InsertTaskByCategory(strList(i), strName, False)
                            End If
                            If categoryIDTemp > -1 Then
                                categoryID = categoryIDTemp
                                successCount += 1
                            End If
                            everySuccessCount += 1
                            If Not wf.IsDisposed Then
                                wf.ShowAndSetText(String.Format(MyResource.GetString("Applications.Message.Adding"), strList.Count, strName, everySuccessCount))
                                System.Windows.Forms.Application.DoEvents()
                            End If
                        Next

                        ' A new category gets its menu entry and a tree node keyed by its ID
                        ' (image index 9) only after a real insert, so a failed batch leaves no
                        ' empty category behind in the UI.
                        If successCount > 0 Then
                            If isNewCategory Then
                                Me.tsmItem_Category.DropDownItems.Add(strName, Nothing, New EventHandler(AddressOf AddCategoryToDb))
                                m_AppForm.tvwList.Nodes("label_download").ChildNodes.Add(categoryID.ToString, strName, 9)
                                m_CategoryNum = m_CategoryNum + 1
                            End If
                            ' The node's current count is parsed from the text after its last "(":
                            ' for "Tools(4)", "4)" is trimmed to 4, and adding 3 new members
                            ' writes "Tools(7)". A node without a suffix, such as a newly created
                            ' one, counts from 0.
                            Dim node As PriviZo.Windows.Controls.ndTreeNode = m_AppForm.tvwList.Nodes("label_download").ChildNodes(categoryID.ToString)
                            Dim tempDownloadCount As Integer = 0
                            Dim tempStr As String = node.Text
                            Dim strIndex As Integer = tempStr.LastIndexOf("(")
                            If strIndex > -1 Then
                                Integer.TryParse(tempStr.Substring(strIndex + 1).TrimEnd(")"c), tempDownloadCount)
                            Else
                                tempDownloadCount = 0
                            End If
                            SetDownloadedCount(tempDownloadCount + successCount, strName, categoryID.ToString)
                            blnAdd = True
                        Else
                            blnAdd = False
                        End If
                        If Not wf.IsDisposed Then
                            wf.ProgressValue = wf.ProgressMaxValue
                            wf.Close()
                        End If
                        Dim message As String = String.Format(MyResource.GetString("Applications.Message.AddSuccess"), strList.Count, strName, successCount)
                        ' Any shortfall is reported with the Exist message, so IDs the downloader
                        ' would not insert are shown as already present.
                        If (strList.Count - successCount) > 0 Then
                            message += String.Format(MyResource.GetString("Applications.Message.Exist"), strList.Count - successCount)
                        End If
                        MessageBox.Show(message, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
                Me.m_BlnCategoryOperation = False
                Me.Enabled = True
                Return blnAdd
            End If
        Catch ex As Exception
            Me.m_BlnCategoryOperation = False
            Me.Enabled = True
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Device type used for filtering: LoadList and btn_Filter_Click treat 1 as "ppc" and 0 as
    ''' "sp", and any other value applies no device filter.
    ''' </summary>
    Private Function GetSystemType() As Integer
        Return DeviceInformation.Param
    End Function

    ''' <summary>
    ''' Rebuilds the list from the downloader's downloaded tasks. Each stage after the first runs
    ''' only while tasks remain: device fit, not installed, newest only, name filter, then category
    ''' membership. It writes the count to the matching tree node and shows a status row when a
    ''' toggle hid tasks. Finally it re-sorts, selects the first row and resets the action buttons
    ''' and note label.
    ''' </summary>
    Friend Sub LoadList(Optional ByVal filter As String = "", Optional ByVal categoryName As String = "", Optional ByVal categoryID As String = "")
        Dim historyCount As Integer = 0
        Dim totalCount As Integer = 0
        Dim state As Boolean = False
        Dim taskList As List(Of DownloadTask) = Me.m_AppForm.m_httpDownloader.DownloadedTaskList
        Dim tempTaskList As New List(Of DownloadTask)
        Me.lvw_History.Items.Clear()
        If categoryName <> String.Empty Then
            ' Strips a count suffix so "Tools(7)" becomes "Tools" before it is used as a name;
            ' this uses the first "(", whereas AddToCategory parses from the last one.
            Dim strIndex As Integer = categoryName.IndexOf("("c)
            If strIndex > -1 Then
                categoryName = categoryName.Remove(strIndex)
            End If
        End If

        If (Not taskList Is Nothing) AndAlso (taskList.Count > 0) Then
            '------------安装版本过滤------------
            If Me.tsmItem_Version.Checked = True Then
                ' state records that at least one of the three toggles applied; the name filter
                ' does not set it, so typing a filter alone never shows the status row.
                state = True
                Select Case GetSystemType() 'DeviceInformation.Param
                    Case 1
                        ' The device filter replaces the working list with the downloader's own
                        ' fit-to query, so it is the base for the stages that follow.
                        taskList = m_AppForm.m_httpDownloader.GetDownloadedTaskFitTo("ppc")
                    Case 0
                        taskList = m_AppForm.m_httpDownloader.GetDownloadedTaskFitTo("sp")
                End Select
            End If

            '------------未安装过------------
            If taskList.Count > 0 AndAlso Me.tsmItem_UnInstall.Checked = True Then
                state = True
                taskList = GetUnInstallTask(taskList)
            End If

            '-----------仅显示最新-------------
            If taskList.Count > 0 AndAlso Me.tsmItem_LastVersion.Checked = True Then
                state = True
                taskList = GetLastVersionTask(taskList)
            End If

            '-----------过滤-------------
            If taskList.Count > 0 AndAlso Not filter = String.Empty Then
                taskList = GetUserSearchTask(taskList, filter)
            End If

            '-----------目录--------------
            If categoryID <> "" AndAlso Not m_AppForm Is Nothing AndAlso Not m_AppForm.m_httpDownloader Is Nothing Then
                ' Category membership comes from the downloader as task IDs, and only filtered
                ' tasks whose ID is in that set survive; a category with no IDs leaves the list
                ' empty.
                Dim taskIDList As List(Of String) = m_AppForm.m_httpDownloader.GetAllTaskIDByID(categoryID)
                If Not (taskIDList Is Nothing) And taskIDList.Count > 0 Then
                    For Each task As DownloadTask In taskList
                        If taskIDList.Contains(task.ID) Then
                            tempTaskList.Add(task)
                        End If
                    Next
                End If
            Else
                ' Without a category the filtered list is shown as it is.
                tempTaskList = taskList
            End If

            If tempTaskList.Count > 0 Then
                historyCount = tempTaskList.Count
                ' AddItemToListview inserts each row at the top, so rows arrive in reverse order
                ' until the sort below reorders them.
                For Each task As DownloadTask In tempTaskList
                    AddItemToListview(task)
                Next
            End If
        End If

        If categoryName = String.Empty Then
            SetDownloadedCount(historyCount)
        Else
            SetDownloadedCount(historyCount, categoryName, categoryID)
        End If

        ' Total before any filtering. The status row (row 2) opens to 24 pixels only when a toggle
        ' ran and the shown count differs. Example: 10 downloaded with 7 shown gives the text
        ' filled with (10, 3); in a category view the hidden figure also counts tasks outside the
        ' category.
        totalCount = Me.m_AppForm.m_httpDownloader.DownloadedTaskList.Count
        If state Then
            If totalCount > 0 AndAlso totalCount <> historyCount Then
                Me.TableLayoutPanel1.RowStyles(2).SizeType = SizeType.Absolute
                Me.TableLayoutPanel1.RowStyles(2).Height = 24
                Me.lbl_State.Text = String.Format(MyResource.GetString("Applications.MenuItem.TotalAndFilter"), totalCount, totalCount - historyCount)
            Else
                Me.TableLayoutPanel1.RowStyles(2).SizeType = SizeType.Absolute
                Me.TableLayoutPanel1.RowStyles(2).Height = 0
            End If
        Else
            Me.TableLayoutPanel1.RowStyles(2).SizeType = SizeType.Absolute
            Me.TableLayoutPanel1.RowStyles(2).Height = 0
        End If

        Try
            ' An index outside the current columns falls back to 5, the download-time column;
            ' sorting errors are ignored so the reload still finishes.
            If m_sortIndex >= 0 AndAlso m_sortIndex < Me.lvw_History.Columns.Count Then
                PriviZo.SDK.Utility.Common.ListViewSort(m_sortIndex, Me.lvw_History, False)
                PriviZo.SDK.Utility.Common.ListViewSort(m_sortIndex, Me.lvw_History, False)
            Else
                m_sortIndex = 5
                PriviZo.SDK.Utility.Common.ListViewSort(m_sortIndex, Me.lvw_History, False)
                PriviZo.SDK.Utility.Common.ListViewSort(m_sortIndex, Me.lvw_History, False)
            End If
        Catch ex As Exception

        End Try
        If Me.lvw_History.Items.Count > 0 Then
            Me.lvw_History.Items(0).Selected = True
        End If


        ' Runs after the first row is selected, so the list always comes back with the action
        ' buttons, info button and note label reset.
        SetControlState(False)
        lbl_Description.Text = String.Empty
        btn_Info.Enabled = False
    End Sub

    ''' <summary>
    ''' Writes a count suffix onto a tree node, or removes it when the count is 0. With no
    ''' categoryName the target is the Downloaded node. With a name but no ID it is the currently
    ''' selected node, using that node's own text. With both it is the category node keyed by the
    ''' ID, whose text is rebuilt from the given name. Example: "Tools(4)" with 7 becomes
    ''' "Tools(7)", and with 0 becomes "Tools".
    ''' </summary>
    Friend Sub SetDownloadedCount(ByVal intCount As Integer, Optional ByVal categoryName As String = "", Optional ByVal categoryID As String = "")
        If categoryName = String.Empty Then
            If intCount > 0 Then
                Me.m_AppForm.tvwList.Nodes("label_download").ChildNodes("downloaded").Text = String.Format(MyResource.GetString("Applications.Button.Downloaded") & "({0})", intCount.ToString)
            Else
                Me.m_AppForm.tvwList.Nodes("label_download").ChildNodes("downloaded").Text = String.Format(MyResource.GetString("Applications.Button.Downloaded"))
            End If
            Return
        End If

        If categoryID = String.Empty Then
            Dim index As Integer = 0
            Dim tempStr As String = Me.m_AppForm.tvwList.SelectedNode.Text.Trim
            index = tempStr.IndexOf("("c)
            ' Checks for index > 0, so text that begins with "(" is treated as having no suffix
            ' and keeps its whole text.
            If index > 0 Then
                tempStr = tempStr.Substring(0, index)
                If intCount > 0 Then
                    Me.m_AppForm.tvwList.SelectedNode.Text = String.Format(tempStr & "({0})", intCount)
                Else
                    Me.m_AppForm.tvwList.SelectedNode.Text = String.Format(tempStr)
                End If
            Else
                If intCount > 0 Then
                    Me.m_AppForm.tvwList.SelectedNode.Text = String.Format(tempStr & "({0})", intCount)
                Else
                    Me.m_AppForm.tvwList.SelectedNode.Text = String.Format(tempStr)
                End If
            End If
        Else
            Dim index As Integer = 0
            Dim tempStr As String = categoryName
            index = tempStr.IndexOf("("c)
            If index > 0 Then
                tempStr = tempStr.Substring(0, index)
                If intCount > 0 Then
                    Me.m_AppForm.tvwList.Nodes("label_download").ChildNodes(categoryID).Text = String.Format(tempStr & "({0})", intCount)
                Else
                    Me.m_AppForm.tvwList.Nodes("label_download").ChildNodes(categoryID).Text = String.Format(tempStr)
                End If
            Else
                If intCount > 0 Then
                    Me.m_AppForm.tvwList.Nodes("label_download").ChildNodes(categoryID).Text = String.Format(tempStr & "({0})", intCount)
                Else
                    Me.m_AppForm.tvwList.Nodes("label_download").ChildNodes(categoryID).Text = String.Format(tempStr)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one row in column order (icon, name, version, size, type, time) and tags it with the
    ''' task, which every handler reads back. A negative size shows the unknown label. The raw size
    ''' goes into the size sub-item's Tag. Any failure while building skips the row silently.
    ''' </summary>
    Friend Sub AddItemToListview(ByVal task As DownloadTask)
        Dim item As ListViewItem
        Try
            item = New ListViewItem
            item.Text = String.Empty
            item.SubItems.Add(task.Name)
            item.SubItems.Add(task.Version)
            If task.Size > -1 Then
                item.SubItems.Add(PriviZo.SDK.Utility.Common.FormatFileSize(task.Size)).Tag = task.Size
            Else
                item.SubItems.Add(MyResource.GetString("Restore.Label.Unknow")) ' "#未知")
            End If
            item.SubItems.Add(task.Fitto)

            Try
                ' PastTicks is scaled by 10,000,000, the number of 100-nanosecond ticks in a
                ' second, so it is added as seconds: 90 adds 900,000,000 ticks. A result outside
                ' DateTime's range throws and shows the unknown label instead.
                Dim lngTicks As Long = task.BeginTicks + task.PastTicks * 10000000L
                Dim dd As New System.DateTime(lngTicks)
                item.SubItems.Add(dd.ToString("yyyy-MM-dd HH:mm:ss"))
            Catch ex As Exception
                item.SubItems.Add(MyResource.GetString("Restore.Label.Unknow"))
            End Try
            item.ImageIndex = 5
            item.Tag = task
            ' Inserting at index 0 puts the newest addition on top until LoadList re-sorts.
            Me.lvw_History.Items.Insert(0, item)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Installs everything in m_downloadedQueue, one item at a time, with the form and task buttons
    ''' disabled; a call made while a pass is running does nothing. Each app item is built from the
    ''' query parameters of the task's Source URL plus its Destination path. Afterwards it reloads
    ''' the installed-apps list and this list. When a restart was requested it may also post to the
    ''' store form. Both the normal and the exception path re-enable the form and clear the guard.
    ''' </summary>
    Friend Sub InstallCAB(ByVal task As DownloadTask, ByVal blnRestart As Boolean)
        Try
            If Not Me.m_BlnInstall Then
                Dim blnNeedRestart As Boolean = blnRestart
                Me.SetControlState(False)
                Me.Enabled = False
                m_BlnInstall = True
                While Me.m_downloadedQueue.Count > 0
                    Dim item As New AppFileItem
                    Dim appTask As DownloadTask = Me.m_downloadedQueue.Dequeue
                    item.ID = AppCommon.GetRequestValue(appTask.Source, "f_id")
                    item.FilePath = appTask.Destination
                    item.Name = AppCommon.GetRequestValue(appTask.Source, "f_name")
                    item.Version = AppCommon.GetRequestValue(appTask.Source, "f_version")
                    item.Param = AppCommon.GetRequestValue(appTask.Source, "f_psys")
                    ' IIf evaluates both branches; an empty timestamp gives 0, otherwise the text
                    ' is converted implicitly, so "1700" becomes 1700.
                    item.UpdateTime = IIf(AppCommon.GetRequestValue(appTask.Source, "timestamp") = String.Empty, 0, AppCommon.GetRequestValue(appTask.Source, "timestamp"))
                    item.Ext = AppCommon.GetRequestValue(appTask.Source, "ext")
                    item.Identifier = AppCommon.GetRequestValue(appTask.Source, "f_identifier")

                    If Not (appTask Is Nothing) Then
                        WindowsCommon.AppInstall.Install(item, True)
                    End If
                End While
                m_AppForm.m_AppListForm.LoadList()
                If Not (m_AppForm Is Nothing) AndAlso Not (m_AppForm.tvwList Is Nothing) AndAlso Not (m_AppForm.tvwList.SelectedNode Is Nothing) Then
                    ' The category-less load refreshes the Downloaded count first; a selected node
                    ' whose name is not one of the fixed pane names is a category, so it is
                    ' reloaded by its text and ID to leave that view and its count current.
                    LoadList(m_AppForm.m_DownloadHistoryForm.m_Filter)
                    Select Case CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Name.ToLower
                        Case "applist"
                        Case "store"
                        Case "installer"
                        Case "downloading"
                        Case "downloaded"
                        Case Else
                            LoadList(m_AppForm.m_DownloadHistoryForm.m_Filter, CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Text.Trim, CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Name.Trim)
                    End Select
                End If

                ' The store form is told to post unless the store pane is selected while its page
                ' address lacks "softupdate"; when another pane is selected the address is not
                ' checked at all.
                If blnNeedRestart Then
                    If Not CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Name.ToLower.Equals("store") OrElse m_AppForm.m_AppStoreForm.wbWebSite.Url.ToString.Contains("softupdate") Then
                        m_AppForm.m_AppStoreForm.PostInformation(False)
                    End If
                End If

                Me.Enabled = True
                Me.SetControlState(True)
                m_BlnInstall = False
            End If
        Catch ex As Exception
            Me.Enabled = True
            Me.SetControlState(True)
            m_BlnInstall = False
        End Try
    End Sub

    ''' <summary>
    ''' Re-downloads the selected tasks after a confirmation that defaults to No. Each task is
    ''' handed to the download form's list and started with the download form's two callbacks, then
    ''' removed from this list. The Downloaded count and the download form's count are updated at
    ''' the end.
    ''' </summary>
    Private Sub btn_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Start.Click
        If MessageBox.Show(MyResource.GetString("Applications.Message.IsContinue"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Return

        For Each item As ListViewItem In Me.lvw_History.SelectedItems
            m_AppForm.m_DownloadForm.AddItemToListview(CType(item.Tag, DownloadTask))
            m_AppForm.m_httpDownloader.StartDownload(Me, item.Tag.Source, item.Tag.Name, "0", item.Tag.Description, False, False, m_AppForm.m_DownloadForm.m_CallbackDownloading, m_AppForm.m_DownloadForm.m_CallbackDownloaded)
            Me.lvw_History.Items.Remove(item)
        Next
        ' Writes the number of rows still visible to the Downloaded node.
        Me.SetDownloadedCount(Me.lvw_History.Items.Count)

        Me.m_AppForm.m_DownloadForm.SetDownloadingCount(m_AppForm.m_httpDownloader.DownloadingTaskList.Count)
    End Sub

    ''' <summary>
    ''' Deletes the selected tasks after a confirmation that defaults to No. The category removal
    ''' call uses the selected tree node's Name and the first selected task's ID. Every selected
    ''' task is then removed from the downloader and from the list, and the view and counts are
    ''' reloaded the same way InstallCAB does.
    ''' </summary>
    Private Sub btn_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Delete.Click
        If MessageBox.Show(MyResource.GetString("Applications.Message.DeleteSelected"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Return

        If Not (Me.m_AppForm Is Nothing) Then
            If Me.lvw_History.SelectedItems.Count > 0 Then
                Dim deleteTaskName As String = String.Empty
                deleteTaskName = m_AppForm.m_httpDownloader.DeleteTaskFromCategoryByID(Me.m_AppForm.tvwList.SelectedNode.Name.Trim, CType(Me.lvw_History.SelectedItems.Item(0).Tag, DownloadTask).ID)
                For Each item As ListViewItem In Me.lvw_History.SelectedItems
                    m_AppForm.m_httpDownloader.Remove(item.Tag.id)
                    Me.lvw_History.Items.Remove(item)
                Next
                If Not m_AppForm Is Nothing Then
                    If Not (m_AppForm.tvwList Is Nothing) AndAlso Not (m_AppForm.tvwList.SelectedNode Is Nothing) Then
                        LoadList(m_AppForm.m_DownloadHistoryForm.m_Filter)
                        Select Case CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Name.ToLower
                            Case "applist"
                            Case "store"
                            Case "installer"
                            Case "downloading"
                            Case "downloaded"
                            Case Else
                                LoadList(m_AppForm.m_DownloadHistoryForm.m_Filter, CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Text.Trim, CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Name.Trim)
                        End Select
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Queues the selected tasks and starts an install pass. A restart is requested when any
    ''' selected task had AutoRestart set, and the flag is cleared on the task so that the request
    ''' happens once per task.
    ''' </summary>
    Private Sub btn_Install_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Install.Click
        Dim blnInstall As Boolean = False
        For Each item As ListViewItem In Me.lvw_History.SelectedItems
            If item.Tag.AutoRestart = True Then
                blnInstall = True
                item.Tag.AutoRestart = False
            End If
            If Not Me.m_downloadedQueue.Contains(item.Tag) Then
                Me.m_downloadedQueue.Enqueue(item.Tag)
            End If
        Next

        Me.InstallCAB(Nothing, blnInstall)
    End Sub

    Private Sub btn_Manage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Manage.Click
        ' Opens the category manager modally, handing it the parent form so it works on the same
        ' downloader and tree.
        Dim form As New CategoryManageForm
        form.m_AppForm = Me.m_AppForm
        form.ShowDialog()
    End Sub

    Private Sub btn_Info_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Info.Click
        ' Details work on the first selected row only, and only when its Tag is a DownloadTask.
        If Me.lvw_History.SelectedItems.Count > 0 AndAlso Not Me.lvw_History.SelectedItems.Item(0).Tag Is Nothing _
            AndAlso TypeOf Me.lvw_History.SelectedItems.Item(0).Tag Is DownloadTask Then
            Dim task As DownloadTask = CType(Me.lvw_History.SelectedItems.Item(0).Tag, DownloadTask)
            ' Copies the task's ID, name, version and identifier into an AppItem, the type the
            ' parent's detail view accepts; the name fills both Name and AppName.
            Dim item As New WindowsMobile.AppItem
            item.ID = task.ID
            item.Name = task.Name
            item.AppName = task.Name
            item.Version = task.Version
            item.Identifier = task.Identifier
            Me.m_AppForm.SoftDetailInfo(item)
        End If
    End Sub

    ''' <summary>
    ''' Sets the device-filter entry's wording for the current device type, then drops the filter
    ''' menu just below the button.
    ''' </summary>
    Private Sub btn_Filter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Filter.Click
        Dim btn As PriviZo.Windows.Controls.ndButton = CType(sender, PriviZo.Windows.Controls.ndButton)
        If Not btn Is Nothing Then
            Select Case GetSystemType()
                Case 1 'ppc
                    Me.tsmItem_Version.Text = selmevio.ndWin32.Resource.GetInstance().GetString("Applications.MenuItem.OnlyVersion")
                Case 0 'sp
                    Me.tsmItem_Version.Text = selmevio.ndWin32.Resource.GetInstance().GetString("Applications.MenuItem.OnlyTwoVersion")
            End Select
            Me.mnu_Filter.Show(btn, New Drawing.Point(0, btn.Height))
        End If
    End Sub

    ''' <summary>
    ''' Shared by the three filter toggles: flips the clicked entry and reloads. The Downloaded pane
    ''' reloads everything, and the other fixed panes do nothing. Any other node is treated as a
    ''' category, using its text as the name and its Name as the ID.
    ''' </summary>
    Private Sub tsmItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItem_Version.Click, tsmItem_UnInstall.Click, tsmItem_LastVersion.Click
        Dim btn As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        btn.Checked = Not btn.Checked

        If Not (m_AppForm Is Nothing) AndAlso Not (m_AppForm.tvwList Is Nothing) AndAlso Not (m_AppForm.tvwList.SelectedNode Is Nothing) Then
            Select Case CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Name.ToLower.Trim
                Case "applist"
                Case "store"
                Case "installer"
                Case "downloading"
                Case "downloaded"
                    LoadList(m_Filter)
                Case Else
                    LoadList(m_Filter, CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Text.Trim, CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Name.Trim)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' With nothing selected the actions and info are disabled and the note is cleared. Otherwise
    ''' the first selected task's Description, read by late binding, becomes the note, prefixed with
    ''' the localized label, and the actions are enabled.
    ''' </summary>
    Private Sub lv_History_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw_History.SelectedIndexChanged
        If Me.lvw_History.SelectedItems.Count = 0 Then
            SetControlState(False)
            lbl_Description.Text = String.Empty
            btn_Info.Enabled = False
        Else
            If String.IsNullOrEmpty(CStr(Me.lvw_History.SelectedItems(0).Tag.Description)) Then
                lbl_Description.Text = String.Empty
            Else
                lbl_Description.Text = String.Format(MyResource.GetString("Applications.Label.Note") & "：{0}", Me.lvw_History.SelectedItems(0).Tag.Description)
            End If
            SetControlState(True)
            btn_Info.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Reloads the full downloaded view with the current name filter.
    ''' </summary>
    Private Sub cb_Version_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadList(Me.m_Filter)
    End Sub

    ''' <summary>
    ''' Installs from a double-click through the same path as the Install button, which queues the
    ''' whole selection, then refreshes the note label for the first selected row.
    ''' </summary>
    Private Sub lvw_History_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw_History.DoubleClick
        If sender.SelectedItems.count <= 0 Then Return
        For Each item As ListViewItem In sender.SelectedItems
            Me.btn_Install_Click(New Object, New EventArgs)
        Next
        If Not Me.lvw_History.SelectedItems Is Nothing And Me.lvw_History.SelectedItems.Count > 0 Then
            If String.IsNullOrEmpty(CStr(Me.lvw_History.SelectedItems(0).Tag.Description)) Then
                lbl_Description.Text = String.Empty
            Else
                lbl_Description.Text = String.Format(MyResource.GetString("Applications.Label.Note") & "：{0}", Me.lvw_History.SelectedItems(0).Tag.Description)
            End If
        End If
    End Sub

    Private Sub lvw_History_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvw_History.KeyDown
        ' Ctrl+A selects every row.
        If (e.Control AndAlso e.KeyCode = Windows.Forms.Keys.A) Then
            SelectAll(lvw_History)
        End If
    End Sub

    ''' <summary>
    ''' Sorts by the clicked column, passing True only for the size column (3). The column is stored
    ''' even when the sort throws, so the next LoadList reapplies it.
    ''' </summary>
    Private Sub lvw_History_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvw_History.ColumnClick
        Try
            If e.Column = 3 Then
                PriviZo.SDK.Utility.Common.ListViewSort(e.Column, CType(sender, ListView), True)
            Else
                PriviZo.SDK.Utility.Common.ListViewSort(e.Column, CType(sender, ListView), False)
            End If
            m_sortIndex = e.Column
        Catch ex As Exception
            m_sortIndex = e.Column
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the context menu before it opens. Install, re-download, delete, info and the
    ''' category entries need a selection. Removing a task from a category and deleting a category
    ''' are disabled when the selected tree node's text equals the Downloaded node's text, that is,
    ''' when no category is open.
    ''' </summary>
    Private Sub mnu_Category_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnu_Category.Opening
        If Me.lvw_History.SelectedItems.Count = 0 Then
            Me.tsmItem_Install.Enabled = False
            Me.tsmItem_ReDownload.Enabled = False
            Me.tsmItem_Delete.Enabled = False
            Dim tsmItem As ToolStripItem
            For Each tsmItem In Me.tsmItem_Category.DropDownItems
                tsmItem.Enabled = False
            Next
            Me.tsmItem_DeleteCategory.Enabled = True
            Me.tsmItem_Manage.Enabled = True
            Me.tsmItem_Info.Enabled = False
        Else
            Me.tsmItem_Install.Enabled = True
            Me.tsmItem_ReDownload.Enabled = True
            Me.tsmItem_Delete.Enabled = True
            Dim tsmItem As ToolStripItem
            For Each tsmItem In Me.tsmItem_Category.DropDownItems
                tsmItem.Enabled = True
            Next

            Me.tsmItem_Info.Enabled = True
        End If
        If Not m_AppForm Is Nothing Then
            If CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Text.Trim = CType(m_AppForm.tvwList.Nodes("label_download").ChildNodes("downloaded"), PriviZo.Windows.Controls.ndTreeNode).Text.Trim Then
                Me.tsmItem_DeleteSoftware.Enabled = False
                Me.tsmItem_DeleteCategory.Enabled = False
            Else
                If Me.lvw_History.SelectedItems.Count > 0 Then
                    Me.tsmItem_DeleteSoftware.Enabled = True
                    Me.tsmItem_DeleteCategory.Enabled = True
                End If
            End If
        End If
    End Sub

    Private Sub tsmItem_Install_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItem_Install.Click
        Me.btn_Install_Click(Me, New EventArgs)
    End Sub

    Private Sub tsmItem_ReDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItem_ReDownload.Click
        Me.btn_Start_Click(Me, New EventArgs)
    End Sub

    Private Sub tsmItem_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItem_Delete.Click
        Me.btn_Delete_Click(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Creates a new category from the selected rows. It stops with a message once 20 categories
    ''' exist, and does nothing without a selection or when the dialog is not confirmed. The name is
    ''' trimmed and each single quote becomes a double quote, so Dev's Tools becomes Dev"s Tools,
    ''' before AddToCategory creates the category.
    ''' </summary>
    Private Sub tsmItem_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItem_AddCategory.Click
        Try
            Dim categoryAdd As New CategoryAddForm
            Dim categoryID As Integer = -1
            Dim strList As New List(Of String)
            If m_CategoryNum >= 20 Then
                MessageBox.Show(MyResource.GetString("CategoryManage.Message.Over20"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Dim item As ListViewItem
            If Me.lvw_History.SelectedItems.Count > 0 Then
                For Each item In Me.lvw_History.SelectedItems
                    strList.Add(item.Tag.ID)
                Next
                If categoryAdd.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim categoryName As String = categoryAdd.txtName.Text.Trim.Replace("'", """")
                    AddToCategory(categoryName, strList)

                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' After a confirmation that defaults to No, removes the selected tasks from the category open
    ''' in the tree.
    ''' </summary>
    Private Sub tsmItem_DeleteSoftware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItem_DeleteSoftware.Click
        If MessageBox.Show(MyResource.GetString("CategoryManage.Message.DeleteFile"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Return
        Dim strList As New List(Of String)
        If Me.lvw_History.SelectedItems.Count > 0 Then
            Dim item As ListViewItem
            For Each item In Me.lvw_History.SelectedItems
                strList.Add(item.Tag.ID)
            Next
            If strList.Count > 0 Then
                DeletSofewareByCategory(strList)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the category whose ID is the selected node's Name, after a confirmation that
    ''' defaults to No. The first menu entry whose text equals the returned name is removed, and
    ''' then the tree node. The Downloaded node is selected afterwards and the category count is
    ''' lowered, never below zero. Errors are ignored.
    ''' </summary>
    Private Sub tsmItem_DeleteCategory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItem_DeleteCategory.Click
        Try
            If MessageBox.Show(MyResource.GetString("CategoryManage.Message.DeleteCategory"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Return
            Dim categoryName As String = m_AppForm.m_httpDownloader.DeleteCategoryByID(Me.m_AppForm.tvwList.SelectedNode.Name.Trim)
            Dim tsmItem As ToolStripItem
            For Each tsmItem In tsmItem_Category.DropDownItems
                If tsmItem.Text = categoryName.Trim Then
                    tsmItem_Category.DropDownItems.Remove(tsmItem)
                    Exit For
                End If
            Next
            m_AppForm.tvwList.Nodes("label_download").ChildNodes.RemoveByKey(CType(m_AppForm.tvwList.SelectedNode, PriviZo.Windows.Controls.ndTreeNode).Name.Trim)
            CType(m_AppForm.tvwList.Nodes("label_download").ChildNodes("downloaded"), PriviZo.Windows.Controls.ndTreeNode).Select()
            If m_CategoryNum > 0 Then
                m_CategoryNum = m_CategoryNum - 1
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tsmItem_Manage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItem_Manage.Click
        Me.btn_Manage_Click(Me, New System.EventArgs())
    End Sub

    Private Sub tsmItem_Info_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmItem_Info.Click
        Me.btn_Info_Click(Me, New EventArgs)
    End Sub
End Class
