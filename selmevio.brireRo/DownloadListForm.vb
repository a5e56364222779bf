' Shows the HTTP downloader's pending tasks in a list view and lets the user start, stop, delete,
' reorder and inspect them. Each row's Tag holds the DownloadTask it shows, and the handlers read
' task state from that Tag to decide which buttons to enable and which downloader call to make.
' New downloads arrive through DownloadFileFromWeb, which calls the downloader's StartDownload
' with this form's two callbacks. Downloading then refreshes a row's progress at most once a
' second per task. DownloadCompleted removes finished rows, hands them to the history form and may
' start installation. The parent AppForm owns the downloader, the tree node whose label carries
' the task count, and the history form, so it must be set before any list is loaded.
Imports PriviZo.SDK
Imports PriviZo.SDK.Utility

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.ComponentModel

''' <summary>
''' Rows keep sub-items in column order: 0 state icon with empty item text, 1 name, 2 version, 3
''' size, 4 speed, 5 percent, 6 elapsed, 7 remaining. updateItemText and the Stop handler write by
''' these indexes, so the columns and the order in which AddItemToListview appends sub-items must
''' stay in step.
''' </summary>
Public Class DownloadListForm
    Inherits selmevio.ndWin32.GuiBaseForm
    Private Delegate Sub CrossThreadCallback()

    ''' <summary>
    ''' Parent form that owns the downloader, tree view and history form; assigned in InitControls
    ''' and read by nearly every method here.
    ''' </summary>
    Private m_AppForm As AppForm = Nothing
    ''' <summary>
    ''' Last refresh time, in DateTime ticks, for each task ID; Downloading uses it to throttle
    ''' updates. Entries are only added or overwritten here, so a task shown again under the same ID
    ''' keeps its earlier timestamp.
    ''' </summary>
    Private m_lastRef As Dictionary(Of String, Long) = New Dictionary(Of String, Long)
    ''' <summary>
    ''' Progress and completion delegates passed to every StartDownload call from this form; they
    ''' are created once in InitControls, so each started task reports back to the same two methods.
    ''' </summary>
    Friend m_CallbackDownloading As DownloadingCallback = Nothing
    Friend m_CallbackDownloaded As DownloadCompletedCallback = Nothing
    ''' <summary>
    ''' Auto-install and auto-restart choices from the last confirmed new-download dialog. They
    ''' start as True, are reused when DownloadFileFromWeb runs without the dialog, and are passed
    ''' again when the Start button restarts cancelled or failed tasks.
    ''' </summary>
    Private blnAutoInstall As Boolean = True
    Private blnAutoRestart As Boolean = True

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
    End Sub
#Region "窗口初始化"
    ''' <summary>
    ''' 初始化控件内容
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitControls()
        MyBase.InitControls()
        ' ParentForm must be the AppForm; it is captured before LoadList at the end of this
        ' method, which reads the downloader from it.
        m_AppForm = Me.ParentForm
        PressEscCanClose = False
        ' The column keys added here are the names SetInterface uses to localize headers, and the
        ' "#" texts are only placeholders it replaces; the small image list supplies the state
        ' icons picked by GetStateIndex.
        With Me.lvw_Download
            .Columns.Clear()
            .View = View.Details
            .GridLines = True
            .FullRowSelect = True
            .HideSelection = False
            .MultiSelect = True
            .LabelEdit = False
            .CheckBoxes = False
            .SmallImageList = m_AppForm.ImageList2
            .Columns.Add("state", "", 24)
            .Columns.Add("name", "#软件名", 180)
            .Columns.Add("version", "#版本", 60)
            .Columns.Add("size", "#大小", 70).TextAlign = HorizontalAlignment.Right
            .Columns.Add("speed", "#速度", 80).TextAlign = HorizontalAlignment.Right
            .Columns.Add("percentage", "#进度", 60).TextAlign = HorizontalAlignment.Right
            .Columns.Add("pastTime", "#用时", 60).TextAlign = HorizontalAlignment.Right
            .Columns.Add("leaveTime", "#剩余时间", 70).TextAlign = HorizontalAlignment.Right

        End With
        ' The delegates must exist before any task is started from this form; LoadList then fills
        ' rows from the tasks the downloader already holds.
        m_CallbackDownloading = AddressOf Downloading
        m_CallbackDownloaded = AddressOf DownloadCompleted
        LoadList()
    End Sub
    ''' <summary>
    ''' 设置语言
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()
        ' Captions come from the resource table; headers are looked up by the keys added in
        ' InitControls.
        Me.btn_Start.ndText = MyResource.GetString("FileManager.Button.Start")
        Me.btn_Stop.ndText = MyResource.GetString("FindFile.Btn.Stop")
        Me.btn_Delete.ndText = MyResource.GetString("Common.Button.Delete")
        Me.btn_MoveUp.ndText = MyResource.GetString("Common.Button.MoveUp")
        Me.btn_MoveDown.ndText = MyResource.GetString("Common.Button.MoveDown")
        Me.btn_Info.Text = MyResource.GetString("Application.Button.Detail")

        With Me.lvw_Download
            .Columns("name").Text = MyResource.GetString("Common.Columns.SoftName")
            .Columns("version").Text = MyResource.GetString("Application.Columns.Version")
            .Columns("size").Text = MyResource.GetString("Book.Columns.BookSize")
            .Columns("speed").Text = MyResource.GetString("Common.Columns.Speed")
            .Columns("percentage").Text = MyResource.GetString("Contact.Label.Progress")
            .Columns("pastTime").Text = MyResource.GetString("Common.Columns.TimeSpent")
            .Columns("leaveTime").Text = MyResource.GetString("Common.Columns.Remaining")
        End With
    End Sub
    ''' <summary>
    ''' 设置图片皮肤
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()
        ' Each toolbar button uses the same background for pressed and hover and none on leave, so
        ' only its icon tells it apart; the info button instead swaps three whole images.
        Me.btn_Start.ndIconImage = MyResourceDLL.GetImage("f_Start")
        Me.btn_Start.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_Start.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_Start.ndImageMouseLeave = Nothing

        Me.btn_Stop.ndIconImage = MyResourceDLL.GetImage("f_Stop")
        Me.btn_Stop.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_Stop.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_Stop.ndImageMouseLeave = Nothing

        Me.btn_Delete.ndIconImage = MyResourceDLL.GetImage("f_del")
        Me.btn_Delete.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_Delete.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_Delete.ndImageMouseLeave = Nothing

        Me.btn_MoveUp.ndIconImage = MyResourceDLL.GetImage("f_MoveUp")
        Me.btn_MoveUp.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_MoveUp.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_MoveUp.ndImageMouseLeave = Nothing

        Me.btn_MoveDown.ndIconImage = MyResourceDLL.GetImage("f_MoveDown")
        Me.btn_MoveDown.ndImageMouseDown = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_MoveDown.ndImageMouseHover = MyResourceDLL.GetImage("f_buttonbg")
        Me.btn_MoveDown.ndImageMouseLeave = Nothing

        Me.btn_Info.ndImageMouseDown = MyResourceDLL.GetImage("btninfo_d")
        Me.btn_Info.ndImageMouseHover = MyResourceDLL.GetImage("btninfo_h")
        Me.btn_Info.ndImageMouseLeave = MyResourceDLL.GetImage("btninfo")

        Me.NdPanel1.ndBackgroundImage = MyResourceDLL.GetImage("BottomPanel_Background")
    End Sub
    Protected Overrides Sub BeforeFormClose(ByRef pblnCancelClose As Boolean)
        MyBase.BeforeFormClose(pblnCancelClose)
    End Sub
#End Region

#Region "控件事件"
    ''' <summary>
    ''' 开始下载任务
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Start.Click
        ' The button is disabled while the loop runs and then recomputed by SetControlState from
        ' the refreshed Tags.
        Me.btn_Start.Enabled = False
        For Each lvi As ListViewItem In lvw_Download.SelectedItems
            ' Only cancelled or failed tasks are restarted, from their stored source, name and
            ' description with the current auto-install and auto-restart flags; selected rows in
            ' any other state are skipped.
            If lvi.Tag.State = DownloadStates.Cancelled OrElse lvi.Tag.State = DownloadStates.Failed Then
                m_AppForm.m_httpDownloader.StartDownload(Me, CStr(lvi.Tag.Source), CStr(lvi.Tag.Name), "0", CStr(lvi.Tag.Description), blnAutoInstall, blnAutoRestart, m_CallbackDownloading, m_CallbackDownloaded)
                lvi.ImageIndex = GetStateIndex(DownloadStates.Waitting)
                ' After StartDownload the row's Tag is replaced with the matching task object from
                ' the downloading list, so later state checks and ID lookups read the task now
                ' being run rather than the old one.
                For Each m_task As DownloadTask In m_AppForm.m_httpDownloader.DownloadingTaskList
                    If m_task.ID = lvi.Tag.ID Then
                        lvi.Tag = m_task
                        Exit For
                    End If
                Next
            End If
        Next
        Me.btn_Start.Enabled = True
        SetControlState()
    End Sub
    ''' <summary>
    ''' 停止下载
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Stop.Click
        ' The prompt defaults to No; declining leaves every task untouched.
        If MessageBox.Show(MyResource.GetString("Applications.Message.StopSelect"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Sub
        For Each lvi As ListViewItem In lvw_Download.SelectedItems
            ' Only waiting or downloading tasks are cancelled; the icon is switched to cancelled
            ' and the speed column (sub-item 4) is cleared at once, without waiting for a
            ' callback.
            If lvi.Tag.State = DownloadStates.Waitting OrElse lvi.Tag.State = DownloadStates.Downloading Then
                m_AppForm.m_httpDownloader.Cancel(lvi.Tag.ID)
                With lvi
                    .ImageIndex = GetStateIndex(DownloadStates.Cancelled)
                    .SubItems(4).Text = ""
                End With
            End If
        Next
        ' The tree label count is rebuilt from the downloader's list after the cancellations.
        SetDownloadingCount(m_AppForm.m_httpDownloader.DownloadingTaskList.Count)
        SetControlState()
    End Sub
    ''' <summary>
    ''' 删除下载任务
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Delete.Click
        ' Deletion applies to every selected row regardless of state, removing the task from the
        ' downloader first and then its row.
        If MessageBox.Show(MyResource.GetString("Applications.Message.DeleteForever"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Sub
        For Each lvi As ListViewItem In lvw_Download.SelectedItems
            m_AppForm.m_httpDownloader.Remove(lvi.Tag.id) '移出任务列表
            lvw_Download.Items.Remove(lvi) '移出控件显示
        Next
        SetDownloadingCount(m_AppForm.m_httpDownloader.DownloadingTaskList.Count)
        SetControlState()
    End Sub
    ''' <summary>
    ''' 列表双击，开始或停止下载任务
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lv_Download_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvw_Download.DoubleClick
        ' sender is the list view itself, read late-bound. Only the first selected row picks the
        ' action: a task neither downloading nor waiting goes to the Start handler, which still
        ' acts only on cancelled or failed rows, and an active one goes to the Stop handler with
        ' its prompt. Either handler then runs over all selected rows.
        If sender.SelectedItems.count <= 0 Then Exit Sub

        If sender.SelectedItems(0).Tag.state <> DownloadStates.Downloading AndAlso sender.SelectedItems(0).Tag.state <> DownloadStates.Waitting Then
            btn_Start_Click(New Object(), New EventArgs())
        Else
            btn_Stop_Click(New Object(), New EventArgs())
        End If
        ' The description is rebuilt afterwards because SetControlState, called by both handlers,
        ' clears it.
        If Not Me.lvw_Download.SelectedItems Is Nothing And Me.lvw_Download.SelectedItems.Count > 0 Then
            If String.IsNullOrEmpty(Me.lvw_Download.SelectedItems(0).Tag.Description) Then
                Me.lbl_Description.Text = String.Empty
            Else
                Me.lbl_Description.Text = String.Format(MyResource.GetString("Applications.Label.Note") + "：{0}", Me.lvw_Download.SelectedItems(0).Tag.Description)
            End If
        End If
    End Sub
    ''' <summary>
    ''' 选择改变显示信息说明文字
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lv_Download_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvw_Download.SelectedIndexChanged
        ' SetControlState runs first because it clears the description label; the text is then
        ' rebuilt from the first selected task, prefixed with the localized note caption when the
        ' task has a description. Info is enabled only while something is selected.
        SetControlState()
        If lvw_Download.SelectedItems.Count = 0 Then
            Me.lbl_Description.Text = String.Empty
            Me.btn_Info.Enabled = False
        Else
            If String.IsNullOrEmpty(Me.lvw_Download.SelectedItems(0).Tag.Description) Then
                Me.lbl_Description.Text = String.Empty
            Else
                Me.lbl_Description.Text = String.Format(MyResource.GetString("Applications.Label.Note") + "：{0}", Me.lvw_Download.SelectedItems(0).Tag.Description)
            End If

            Me.btn_Info.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' 上移
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_MoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MoveUp.Click
        ' Only the first selected row moves. The downloader's queue is reordered first, then the
        ' display swaps by rewriting both rows' texts and Tags with updateItemText instead of
        ' moving ListViewItem objects, so the row objects keep their positions.
        If lvw_Download.SelectedItems.Count > 0 Then
            If lvw_Download.SelectedItems(0).Index = 0 Then
                Exit Sub
            End If
            Dim selectItem As ListViewItem = lvw_Download.SelectedItems(0)
            m_AppForm.m_httpDownloader.MoveUp(selectItem.Tag)
            If selectItem.Index > 0 Then
                Dim selectItemPrev As ListViewItem = lvw_Download.Items(selectItem.Index - 1)
                Dim task1 As DownloadTask = selectItemPrev.Tag
                Dim task2 As DownloadTask = selectItem.Tag

                ' Rewriting swaps the Tags, and the selection follows the task up to the previous
                ' row.
                updateItemText(selectItemPrev, task2)
                updateItemText(selectItem, task1)

                If Not selectItemPrev Is Nothing Then
                    selectItemPrev.Selected = True
                    selectItem.Selected = False
                End If
            End If
            ' selectItem is still the lower row, so Index 1 means the task has just reached row 0.
            ' Example: moving from row 2 puts the task in row 1 and leaves Move Up enabled; moving
            ' from row 1 puts it in row 0 and disables the button.
            If selectItem.Index = 1 Then
                Me.btn_MoveUp.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' 下移
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_MoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MoveDown.Click
        ' Nothing moves when there is no selection or the first selected row is already last.
        If lvw_Download.SelectedItems.Count = 0 Then Exit Sub
        If lvw_Download.SelectedItems(0).Index = lvw_Download.Items.Count - 1 Then
            Exit Sub
        End If

        Dim selectItem As ListViewItem = lvw_Download.SelectedItems(0)
        ' Mirrors Move Up: downloader first, then both rows are rewritten so the task appears one
        ' row lower with the selection following it.
        m_AppForm.m_httpDownloader.MoveDown(selectItem.Tag)
        If selectItem.Index < lvw_Download.Items.Count - 1 Then
            Dim selectItemNext As ListViewItem = lvw_Download.Items(selectItem.Index + 1)
            Dim task1 As DownloadTask = selectItemNext.Tag
            Dim task2 As DownloadTask = selectItem.Tag

            updateItemText(selectItemNext, task2)
            updateItemText(selectItem, task1)

            If Not selectItemNext Is Nothing Then
                selectItemNext.Selected = True
                selectItem.Selected = False
            End If
        End If
        ' Example: with 5 rows, moving from row 3 puts the task in row 4, the last;
        ' selectItem.Index is 3 = 5 - 2, so Move Down is disabled.
        If selectItem.Index = lvw_Download.Items.Count - 2 Then
            Me.btn_MoveDown.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' 显示选中下载任务的详细信息
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn_Info_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Info.Click
        ' The detail view gets an AppItem built from the task's ID, name (used for both name
        ' fields), version and identifier; rows whose Tag is not a DownloadTask are ignored.
        If Me.lvw_Download.SelectedItems.Count > 0 Then
            If Me.lvw_Download.SelectedItems(0).Tag IsNot Nothing Then
                If TypeOf Me.lvw_Download.SelectedItems(0).Tag Is DownloadTask Then
                    Dim download As DownloadTask = Me.lvw_Download.SelectedItems(0).Tag
                    Dim app As New WindowsMobile.AppItem
                    app.ID = download.ID
                    app.Name = download.Name
                    app.AppName = download.Name
                    app.Version = download.Version
                    app.Identifier = download.Identifier
                    m_AppForm.SoftDetailInfo(app)
                End If
            End If
        End If
    End Sub
#End Region

#Region "下载过程"
    ''' <summary>
    ''' 获取任务状态
    ''' </summary>
    ''' <param name="state">状态序号</param>
    ''' <returns>状态索引</returns>
    ''' <remarks></remarks>
    Private Function GetStateIndex(ByVal state As DownloadStates) As Int16
        ' The icon index is the state's enum value plus two, so value 0 uses image 2 and value 3
        ' uses image 5; the image list must hold the state icons in enum order starting at index
        ' 2.
        Return Int(state) + 2
    End Function
    ''' <summary>
    ''' 更新listviewitem的内容
    ''' </summary>
    ''' <param name="item"></param>
    ''' <param name="task"></param>
    ''' <remarks></remarks>
    Private Sub updateItemText(ByVal item As ListViewItem, ByVal task As DownloadTask)
        ' Rewrites sub-items 1 to 7 and the Tag of an existing row from the task; the row must
        ' already have those sub-items, as AddItemToListview creates them.
        Dim time As New TimeSpan()

        With item
            .ImageIndex = GetStateIndex(task.State)
            .SubItems(1).Text = task.Name
            .SubItems(2).Text = task.Version
            ' -1 marks an unknown size or time and shows the unknown label; an unknown speed shows
            ' blank, and a known one gets a "/s" suffix.
            If task.Size <> -1 Then
                .SubItems(3).Text = PriviZo.SDK.Utility.Common.FormatFileSize(task.Size)
            Else
                .SubItems(3).Text = MyResource.GetString("Restore.Label.Unknow")
            End If

            If task.Speed <> -1 Then
                .SubItems(4).Text = String.Format("{0}/s", PriviZo.SDK.Utility.Common.FormatFileSize(task.Speed))
            Else
                .SubItems(4).Text = ""
            End If

            ' Percentage is shown with one decimal, e.g. 45.27 becomes "45.3%".
            .SubItems(5).Text = String.Format("{0}%", task.Percentage.ToString("f1"))

            If task.PastTicks <> -1 Then
                ' Elapsed and remaining values are read as seconds. TimeSpan.Hours wraps at a day,
                ' so 3725 shows 01:02:05 while 90000 seconds (one day and one hour) shows
                ' 01:00:00.
                time = New TimeSpan(0, 0, task.PastTicks)
                .SubItems(6).Text = String.Format("{0:00}:{1:00}:{2:00}", time.Hours, time.Minutes, time.Seconds)
            Else
                .SubItems(6).Text = MyResource.GetString("Restore.Label.Unknow")
            End If

            If task.LeaverTicks <> -1 Then
                time = New TimeSpan(0, 0, task.LeaverTicks)
                .SubItems(7).Text = String.Format("{0:00}:{1:00}:{2:00}", time.Hours, time.Minutes, time.Seconds)
            Else
                .SubItems(7).Text = MyResource.GetString("Restore.Label.Unknow")
            End If

            ' The Tag is set last so the row carries the task whose text it now shows; the move
            ' handlers rely on this to swap tasks between rows.
            .Tag = task
        End With
    End Sub
    ''' <summary>
    ''' 正在下载的回调方法
    ''' </summary>
    ''' <param name="task">下载任务</param>
    ''' <remarks></remarks>
    Private Sub Downloading(ByVal task As DownloadTask)
        ' 更新信息不能太频繁
        Dim ticks As Long = DateTime.Now.Ticks
        ' The first report for an ID is recorded and shown at once; later reports are dropped
        ' unless a full second (TimeSpan.TicksPerSecond, 10,000,000 ticks) has passed since the
        ' last shown one. Example: shown at T, a report at T + 4,000,000 is skipped, one at T +
        ' 12,000,000 is shown and becomes the new T.
        If Not m_lastRef.ContainsKey(task.ID) Then
            m_lastRef.Add(task.ID, ticks)
        Else
            If ticks - m_lastRef.Item(task.ID) < TimeSpan.TicksPerSecond Then
                Return
            End If
            m_lastRef(task.ID) = ticks
        End If

        ' Only the first row with the task's ID is updated. The tree label also gets the task
        ' count and this task's percentage, e.g. "(2 - 45.3%)" after the localized downloading
        ' caption.
        For Each item As ListViewItem In lvw_Download.Items
            If item.Tag.ID = task.ID Then
                updateItemText(item, task)
                m_AppForm.tvwList.Nodes("label_download").ChildNodes("downloading").Text = String.Format(MyResource.GetString("Applications.Button.Downloading") + "({0} - {1}%)", m_AppForm.m_httpDownloader.DownloadingTaskList.Count.ToString, task.Percentage.ToString("f1"))
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' 下载已完成的回调方法
    ''' </summary>
    ''' <param name="downloadTask"></param>
    ''' <remarks></remarks>
    Private Sub DownloadCompleted(ByVal downloadTask As DownloadTask)
        Try
            ' Only Successful and Failed completions change the list; other states fall through.
            ' Any exception in this callback is swallowed.
            If downloadTask.State = DownloadStates.Successful Then
                For Each lvi As ListViewItem In lvw_Download.Items
                    If lvi.Tag.ID = downloadTask.ID Then
                        lvw_Download.Items.Remove(lvi)
                        Exit For
                    End If
                Next

                ' The history form is refreshed only when the parent, history form, tree and a
                ' selected tree node all exist. The task is added and the list reloaded with its
                ' current filter; for any selected node other than applist, store, installer,
                ' downloading and downloaded it is reloaded again, narrowed by that node's text
                ' and name.
                If Not m_AppForm Is Nothing AndAlso Not m_AppForm.m_DownloadHistoryForm Is Nothing AndAlso Not m_AppForm.tvwList Is Nothing AndAlso Not m_AppForm.tvwList.SelectedNode Is Nothing Then
                    m_AppForm.m_DownloadHistoryForm.AddItemToListview(downloadTask)
                    m_AppForm.m_DownloadHistoryForm.LoadList(m_AppForm.m_DownloadHistoryForm.m_Filter, "", "")
                    Select Case m_AppForm.tvwList.SelectedNode.Name.ToLower
                        Case "applist", "store", "installer", "downloading", "downloaded"

                        Case Else
                            m_AppForm.m_DownloadHistoryForm.LoadList(m_AppForm.m_DownloadHistoryForm.m_Filter, m_AppForm.tvwList.SelectedNode.Text.Trim, m_AppForm.tvwList.SelectedNode.Name.Trim)
                    End Select
                End If
                SetDownloadingCount(m_AppForm.m_httpDownloader.DownloadingTaskList.Count)
                ' Auto-install applies only to non-package downloads. The queue check keeps the
                ' same task from being queued twice, and AutoRestart is cleared afterwards so
                ' later code reading the task sees False.
                If Not IsPackage(downloadTask.Destination) AndAlso downloadTask.AutoInstall Then
                    If Not m_AppForm.m_DownloadHistoryForm.m_downloadedQueue.Contains(downloadTask) Then
                        m_AppForm.m_DownloadHistoryForm.m_downloadedQueue.Enqueue(downloadTask)
                        m_AppForm.m_DownloadHistoryForm.InstallCAB(downloadTask, downloadTask.AutoRestart)
                    End If
                    downloadTask.AutoRestart = False
                End If
            ElseIf downloadTask.State = DownloadStates.Failed Then
                ' A failed task keeps its row; every row with its ID gets the failed icon.
                For Each lvi As ListViewItem In lvw_Download.Items
                    If lvi.Tag.id = downloadTask.ID Then
                        lvi.ImageIndex = GetStateIndex(DownloadStates.Failed)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing when the file is missing or the name is not a package; otherwise a
    ''' one-element list holding the file's first line read as UTF-8, which is Nothing if the file
    ''' is empty.
    ''' </summary>
    Private Function GetSourceListFromPackage(ByVal package As String) As List(Of String)
        If File.Exists(package) = False Or Not IsPackage(package) Then Return Nothing
        Dim sources As New List(Of String)

        Using sr As New StreamReader(package, System.Text.Encoding.UTF8)
            sources.Add(sr.ReadLine)
        End Using
        Return sources
    End Function
    ''' <summary>
    ''' 判断是否是整包（只有整包才能包含多链接）
    ''' </summary>
    ''' <param name="destination"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsPackage(ByVal destination As String) As Boolean
        ' The file name is the value named f_name taken from the destination string, and only an
        ' exact, case-sensitive ".pp" extension counts: "a.pp" is a package, "a.PP" and "a.cab"
        ' are not.
        Dim fileName As String = AppCommon.GetRequestValue(destination, "f_name")
        If Path.GetExtension(fileName).Equals(".pp") Then
            Return True
        End If
        Return False
    End Function
    Private Sub SetControlState()
        ' With nothing selected or a single row, both move buttons are off. Otherwise they are
        ' only switched on here; turning them off at the list edges is left to the move handlers.
        If Me.lvw_Download.SelectedItems.Count = 0 OrElse Me.lvw_Download.Items.Count = 1 Then
            Me.btn_MoveUp.Enabled = False
            Me.btn_MoveDown.Enabled = False
        Else
            If Me.lvw_Download.SelectedItems(0).Index > 0 Then
                Me.btn_MoveUp.Enabled = True
            End If
            If Me.lvw_Download.SelectedItems(0).Index < Me.lvw_Download.Items.Count - 1 Then
                Me.btn_MoveDown.Enabled = True
            End If
        End If

        ' Start, Stop and Delete begin disabled and each is enabled if at least one selected task
        ' qualifies: Delete for any selection, Stop for waiting or downloading, Start for
        ' cancelled or failed, matching what the handlers act on.
        Me.btn_Start.Enabled = False
        Me.btn_Stop.Enabled = False
        Me.btn_Delete.Enabled = False

        For Each lvi As ListViewItem In Me.lvw_Download.SelectedItems
            Me.btn_Delete.Enabled = True
            If lvi.Tag.State = DownloadStates.Downloading OrElse lvi.Tag.State = DownloadStates.Waitting Then
                Me.btn_Stop.Enabled = True
            End If
            If lvi.Tag.State = DownloadStates.Cancelled OrElse lvi.Tag.State = DownloadStates.Failed Then
                Me.btn_Start.Enabled = True
            End If
        Next

        ' SelectedItems is never Nothing for a list view, so this clears the description label on
        ' every call; callers that show a description set it afterwards.
        If Not Me.lvw_Download.SelectedItems Is Nothing OrElse Me.lvw_Download.SelectedItems.Count = 0 Then
            Me.lbl_Description.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' 添加新下载任务
    ''' </summary>
    ''' <param name="url">下载链接</param>
    ''' <param name="cabInfo">下载文件信息</param>
    ''' <remarks></remarks>
    Friend Overloads Sub DownloadFileFromWeb(ByVal url As String, ByVal cabInfo As WindowsMobile.AppFileItem, Optional ByVal showDialog As Boolean = True)
        Try
            ' An empty URL or missing file info does nothing. The downloader's Contains result
            ' picks the path: an Exist task can be installed at once, a Downloaded one only
            ' triggers a message, and anything else opens the new-download dialog and starts the
            ' task.
            If String.IsNullOrEmpty(url) OrElse cabInfo Is Nothing Then Exit Sub

            Dim softName As String
            Dim version As Object
            Dim param As Object
            Dim secure As String
            Dim ID As String
            Dim update_time As Object
            Dim ext As Object
            Dim desc As String
            Select Case m_AppForm.m_httpDownloader.Contains(url)
                Case ContainsOptions.Exist
                    If MessageBox.Show(MyResource.GetString("Applications.Message.InstallNow"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        ' The queue check prevents queuing the same task twice; this install is
                        ' started with restart turned off.
                        Dim bookFile As DownloadTask = m_AppForm.m_httpDownloader.GetDownloadTaskBySource(url)
                        If Not m_AppForm.m_DownloadHistoryForm.m_downloadedQueue.Contains(bookFile) Then
                            m_AppForm.m_DownloadHistoryForm.m_downloadedQueue.Enqueue(bookFile)
                            m_AppForm.m_DownloadHistoryForm.InstallCAB(bookFile, False)
                        End If
                    End If
                Case ContainsOptions.Downloaded
                    MessageBox.Show(MyResource.GetString("Applications.Message.SoftExist"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case Else
                    Dim downloadDialog As New NewDownloadForm
                    Dim oldName As String = String.Empty
                    Dim intSecure As Integer = 0
                    ID = cabInfo.ID
                    softName = cabInfo.Name
                    version = cabInfo.Version
                    param = cabInfo.Param
                    secure = String.Empty
                    update_time = cabInfo.UpdateTime
                    ext = cabInfo.Ext
                    desc = String.Empty

                    If secure <> String.Empty Then
                        Integer.TryParse(secure, intSecure)
                    End If

                    ' Security level 1 shows the danger warning, 2 the general message, and 0 or
                    ' any other value hides the warning.
                    Select Case intSecure
                        Case 0
                            downloadDialog.ShowSecureText(String.Empty, False)
                            Exit Select
                        Case 1
                            downloadDialog.ShowSecureText(MyResource.GetString("Applications.Message.Danger"), True) ''危险提示字
                            Exit Select
                        Case 2
                            downloadDialog.ShowSecureText(MyResource.GetString("Applications.Label.Message"), True) '提示信息
                            Exit Select
                        Case Else
                            downloadDialog.ShowSecureText(String.Empty, False)
                            Exit Select
                    End Select
                    downloadDialog.txt_Name.Text = softName
                    downloadDialog.txt_Version.Text = version
                    If Not desc.Equals(String.Empty) Then
                        downloadDialog.txt_Description.Text = desc
                    End If
                    ' When the dialog is confirmed, the edited name and description are used and
                    ' the two check boxes overwrite the form-wide auto-install and auto-restart
                    ' flags; cancelling aborts. Without the dialog the description is empty and
                    ' the flags keep their last values.
                    If showDialog Then
                        If downloadDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            softName = downloadDialog.txt_Name.Text
                            oldName = downloadDialog.txt_Description.Text
                        Else
                            Exit Sub
                        End If

                        If downloadDialog.Cb_Install.Checked Then '完成后自动安装
                            blnAutoInstall = True
                        Else
                            blnAutoInstall = False
                        End If

                        If downloadDialog.CB_Restart.Checked Then '自动重启
                            blnAutoRestart = True
                        Else
                            blnAutoRestart = False
                        End If
                    End If

                    ' After starting, a row is added for each downloading task whose ID equals the
                    ' URL's f_id value; AddItemToListview replaces an existing row with that ID,
                    ' so a repeated ID leaves no duplicate.
                    m_AppForm.m_httpDownloader.StartDownload(Me, url, softName, "0", oldName, blnAutoInstall, blnAutoRestart, m_CallbackDownloading, m_CallbackDownloaded)
                    Dim str_ID As String = AppCommon.GetRequestValue(url, "f_id")

                    For Each task As DownloadTask In m_AppForm.m_httpDownloader.DownloadingTaskList
                        If task.ID = str_ID Then
                            AddItemToListview(task)
                        End If
                    Next
                    SetDownloadingCount(m_AppForm.m_httpDownloader.DownloadingTaskList.Count)
            End Select
        Catch ex As Exception
            ' Any error is reported in a message box instead of propagating.
            MessageBox.Show(ex.Message, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region
#Region "下载任务列表"
    ''' <summary>
    ''' 加载列表
    ''' </summary>
    ''' <remarks></remarks>
    Friend Overloads Sub LoadList()
        ' Rebuilds every row from the downloader's current list. Info stays disabled until
        ' SelectedIndexChanged sees a selection.
        Me.lvw_Download.Items.Clear()
        For Each task As DownloadTask In m_AppForm.m_httpDownloader.DownloadingTaskList
            AddItemToListview(task)
        Next
        SetDownloadingCount(m_AppForm.m_httpDownloader.DownloadingTaskList.Count)
        SetControlState()
        Me.btn_Info.Enabled = False
    End Sub

    Friend Sub SetDownloadingCount(ByVal intCount As Integer)
        ' Example: 3 tasks give the localized downloading caption followed by "(3)"; 0 shows the
        ' caption alone.
        If intCount > 0 Then
            m_AppForm.tvwList.Nodes("label_download").ChildNodes("downloading").Text = String.Format(MyResource.GetString("Applications.Button.Downloading") + "({0})", intCount)
        Else
            m_AppForm.tvwList.Nodes("label_download").ChildNodes("downloading").Text = String.Format(MyResource.GetString("Applications.Button.Downloading"))
        End If
    End Sub

    ''' <summary>
    ''' 添加一个下载任务到列表中
    ''' </summary>
    ''' <param name="task">任务信息</param>
    ''' <remarks></remarks>
    Friend Overloads Sub AddItemToListview(ByVal task As DownloadTask)
        ' A task already shown under the same ID has its row removed and a new row appended at the
        ' end, so adding it again moves it to the bottom.
        If task Is Nothing Then Exit Sub
        For Each lvi As ListViewItem In lvw_Download.Items
            If lvi.Tag.ID = task.ID Then
                lvw_Download.Items.Remove(lvi)
                Exit For
            End If
        Next
        ' Sub-items are appended in column order; unlike updateItemText, the speed is shown
        ' without "/s".
        Dim item As ListViewItem = lvw_Download.Items.Add("", GetStateIndex(task.State))
        item.SubItems.Add(task.Name.ToString)
        item.SubItems.Add(task.Version)
        If task.Size <> -1 Then
            item.SubItems.Add(PriviZo.SDK.Utility.Common.FormatFileSize(task.Size))
        Else
            item.SubItems.Add(MyResource.GetString("Restore.Label.Unknow"))
        End If

        If task.Speed <> -1 Then
            item.SubItems.Add(PriviZo.SDK.Utility.Common.FormatFileSize(task.Speed))
        Else
            item.SubItems.Add("")
        End If
        item.SubItems.Add(task.Percentage.ToString("f1") & "%")
        Dim time As New TimeSpan()

        ' Negative values and Long.MaxValue both count as unknown here, a wider range than the -1
        ' check in updateItemText.
        If task.PastTicks >= 0 AndAlso task.PastTicks < Long.MaxValue Then '如果是小于0的值或者大于等于最大值，都表示未知
            time = New TimeSpan(0, 0, task.PastTicks)
            item.SubItems.Add(String.Format("{0:00}:{1:00}:{2:00}", time.Hours, time.Minutes, time.Seconds))
        Else
            item.SubItems.Add(MyResource.GetString("Restore.Label.Unknow"))
        End If

        ' Any exception while building the remaining-time text falls back to the unknown label, so
        ' the row still gets all its sub-items.
        Try
            If task.LeaverTicks >= 0 AndAlso task.LeaverTicks < Long.MaxValue Then
                time = New TimeSpan(0, 0, task.LeaverTicks)
                item.SubItems.Add(String.Format("{0:00}:{1:00}:{2:00}", time.Hours, time.Minutes, time.Seconds))
            Else
                item.SubItems.Add(MyResource.GetString("Restore.Label.Unknow"))
            End If
        Catch ex As Exception
            item.SubItems.Add(MyResource.GetString("Restore.Label.Unknow"))
        End Try
        item.Tag = task
    End Sub
#End Region
    ''' <summary>
    ''' Returns the URL-decoded value of a query parameter, or an empty string. "=" is appended when
    ''' missing and everything after the first "?" is lowercased before searching, so the name must
    ''' be given in lowercase and the value comes back lowercased; it runs to the next "&amp;" or
    ''' the end. Example: "page?A=1&amp;f_id=Ab%20C&amp;b=2" with "f_id" gives "ab c".
    ''' </summary>
    Friend Function GetRequestValue(ByVal url As String, ByVal param As String) As String
        Dim value As String = String.Empty
        If Not String.IsNullOrEmpty(param) Then
            param = IIf(param.EndsWith("="), param, param & "=")
            ' A URL with no "?", or with "?" as its first character, yields an empty string, as
            ' does an empty parameter name.
            If url.IndexOf("?") > 0 Then
                url = url.Substring(url.IndexOf("?") + 1).ToLower
                If url.IndexOf(param) >= 0 Then
                    url = url.Substring(url.IndexOf(param) + param.Length)
                    If url.IndexOf("&") >= 0 Then
                        value = url.Substring(0, url.IndexOf("&"))
                    Else
                        value = url
                    End If
                End If
            End If
        End If
        Return System.Web.HttpUtility.UrlDecode(value)
    End Function
End Class
