' Lets the user create, rename and delete favorite categories, and rename or remove the downloaded
' software filed under them. InitControls fills the category tree from m_AppForm's downloader.
' Selecting a node reloads the list through LoadList, and each list row keeps its DownloadTask in
' Tag for the software actions. Category changes are applied to the downloader first and then
' mirrored into the main form's "label_download" tree, this form's tree, the history form's
' category menu and its m_CategoryNum counter. Nodes are keyed by category id but carry the name
' as text, and the code uses both. While software is being removed, m_BlnCategoryOperation blocks
' closing.
Imports selmevio.ndWin32
Imports PriviZo.Windows.Controls
Partial Public Class CategoryManageForm

#Region "Fields"
    ''' <summary>
    ''' Owner form that supplies the downloader, ImageList2, the main tree and the history form. It
    ''' must be assigned before InitControls runs, or the tree and list stay unbuilt.
    ''' </summary>
    Friend m_AppForm As AppForm = Nothing

    'flag to whether category operate
    Dim m_BlnCategoryOperation = False
#End Region

#Region "Constructor"

    Public Sub New()

        '此调用是设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化。
    End Sub
#End Region

#Region "Override Events"

    ''' <summary>
    ''' The root node's key "label_category" and the column keys are looked up by name in
    ''' SetInterface and elsewhere, so they must stay as written; the "#" texts are placeholders
    ''' that SetInterface replaces.
    ''' </summary>
    Protected Overrides Sub InitControls()
        MyBase.InitControls()
        If m_AppForm Is Nothing Then
            Exit Sub
        End If
        With tvwList
            .ImageList = m_AppForm.ImageList2
            .Nodes.Clear()
            Dim labelCategory As ndTreeNode = .Nodes.Add("label_category", "#收藏夹", True)
            Dim categoryTable As DataTable = m_AppForm.m_httpDownloader.GetAllCategory
            If Not categoryTable Is Nothing Then
                If categoryTable.Rows.Count > 0 Then
                    Dim row As DataRow
                    For Each row In categoryTable.Rows
                        ' Column 0 (the category id) becomes the node key and column 1 (the name)
                        ' its text. Appending "" turns a DBNull field into an empty string. Image
                        ' index 9 is the category icon used for every category node.
                        labelCategory.ChildNodes.Add(row(0) & "", row(1) & "", 9)
                    Next
                End If
            End If
            ' Picks the first category if any exist. The list only loads if
            ' tvwList_SelectedIndexChanged sees the node as Checked.
            If .Nodes("label_category").ChildNodes.Count > 0 Then
                .Nodes("label_category").ChildNodes(0).Select()
            End If
        End With
        With Me.lv_Manage
            .Columns.Clear()
            .View = View.Details
            .GridLines = True
            .FullRowSelect = True
            .HideSelection = False
            .MultiSelect = True
            .LabelEdit = True
            .SmallImageList = m_AppForm.ImageList2
            .CheckBoxes = False
            ' The unnamed 24-pixel column holds only the row icon. The remaining five keys match,
            ' in order, the subitems that AddItemToListview appends.
            .Columns.Add("", 24)
            .Columns.Add("name", "#软件名称", 180)
            .Columns.Add("version", "#软件版本", 85)
            .Columns.Add("size", "#软件大小", 100).TextAlign = HorizontalAlignment.Right
            .Columns.Add("type", "#软件类型", 70)
            .Columns.Add("downloadTime", "#下载时间", 140).TextAlign = HorizontalAlignment.Right
        End With
    End Sub

    ''' <summary>
    ''' Relies on the node and column keys created in InitControls. The direct Form_Resize call
    ''' builds the window region once without waiting for a real resize.
    ''' </summary>
    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()
        MyBase.Text = MyResource.GetString("CategoryManage.Text")
        Me.btn_add.ndText = MyResource.GetString("CategoryManage.Button.AddCategory")
        Me.btn_Edit.ndText = MyResource.GetString("CategoryManage.Button.RenameCategory")
        Me.btn_Delete.ndText = MyResource.GetString("CategoryManage.Button.DeleteCategory")
        Me.btn_EditSofeware.ndText = MyResource.GetString("CategoryManage.Button.RenameSoftware")
        Me.btn_DeleteFile.ndText = MyResource.GetString("CategoryManage.Button.RemoveFile")
        Me.btn_exit.Text = MyResource.GetString("Common.Button.Exit")
        Me.tvwList.Nodes("label_category").Text = MyResource.GetString("Common.Form.Favorite")
        Me.lv_Manage.Columns("name").Text = MyResource.GetString("Common.Columns.SoftName")
        Me.lv_Manage.Columns("version").Text = MyResource.GetString("Common.Columns.Version")
        Me.lv_Manage.Columns("size").Text = MyResource.GetString("Common.Columns.Size")
        Me.lv_Manage.Columns("type").Text = MyResource.GetString("Common.Columns.Type")
        Me.lv_Manage.Columns("downloadTime").Text = MyResource.GetString("Common.Columns.DownloadTime")
        Form_Resize(Me, New System.EventArgs)
    End Sub

    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()
        ' This background image is what Form_Resize passes to BitmapRegion. Every button below
        ' gets the same down, hover and normal images.
        MyBase.ndGuiBackground = MyResourceDLL.GetImage("bgr_white")
        'control
        Me.btn_add.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.btn_add.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.btn_add.ndImageMouseLeave = MyResourceDLL.GetImage("button")
        Me.btn_Edit.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.btn_Edit.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.btn_Edit.ndImageMouseLeave = MyResourceDLL.GetImage("button")
        Me.btn_Delete.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.btn_Delete.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.btn_Delete.ndImageMouseLeave = MyResourceDLL.GetImage("button")
        Me.btn_EditSofeware.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.btn_EditSofeware.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.btn_EditSofeware.ndImageMouseLeave = MyResourceDLL.GetImage("button")
        Me.btn_DeleteFile.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.btn_DeleteFile.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.btn_DeleteFile.ndImageMouseLeave = MyResourceDLL.GetImage("button")
        Me.btn_exit.ndImageMouseDown = MyResourceDLL.GetImage("button_d")
        Me.btn_exit.ndImageMouseHover = MyResourceDLL.GetImage("button_h")
        Me.btn_exit.ndImageMouseLeave = MyResourceDLL.GetImage("button")
    End Sub

    ''' <summary>
    ''' pblnCancelClose is ByRef and is only ever set to True here, so a cancel already requested by
    ''' the base class is kept.
    ''' </summary>
    Protected Overrides Sub BeforeFormClose(ByRef pblnCancelClose As Boolean)
        MyBase.BeforeFormClose(pblnCancelClose)
        If (m_BlnCategoryOperation = True) Then
            MessageBox.Show(MyResource.GetString("CategoryManage.Message.NotCancel"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            pblnCancelClose = True
        End If
    End Sub

    ''' <summary>
    ''' Takes the category name (the node text), not its id. Rebuilds the whole list from
    ''' GetCategoryInfo and enables the software buttons only when at least one row was added.
    ''' </summary>
    Private Sub LoadList(ByVal categoryName As String)
        If m_AppForm Is Nothing Then
            Me.Close()
        End If
        lv_Manage.Items.Clear()
        Dim tempTable As DataTable = m_AppForm.m_httpDownloader.GetCategoryInfo(categoryName)
        Dim row As DataRow
        For Each row In tempTable.Rows
            ' Each row becomes a DownloadTask so the list item can carry it in Tag. The & ""
            ' suffixes turn DBNull text fields into empty strings; filesize, begintick and
            ' pastticks are assigned below without that guard.
            Dim task As New DownloadTask(Nothing, row("id"), row("name") & "", row("version") & "", row("fitto") & "", row("source") & "", "", row("parent") & "", row("description") & "", Nothing, Nothing)
            task.Size = row("filesize")
            task.BeginTicks = row("begintick")
            task.PastTicks = row("pastticks")
            AddItemToListview(task)
        Next
        If lv_Manage.Items.Count <= 0 Then
            SetControlsState(False)
        Else
            SetControlsState(True)
        End If
    End Sub

    ''' <summary>
    ''' The whole body is wrapped in a Try that discards errors, so a task that fails to convert is
    ''' simply left out of the list.
    ''' </summary>
    Friend Sub AddItemToListview(ByVal task As DownloadTask)
        Try
            Dim listItem As New ListViewItem
            listItem.Text = String.Empty

            listItem.SubItems.Add(task.Name)
            listItem.SubItems.Add(task.Version)
            ' A size of -1 or less is shown as the unknown text. A known size keeps its raw value
            ' in the subitem's Tag next to the formatted text.
            If task.Size > -1 Then
                listItem.SubItems.Add(PriviZo.SDK.Utility.Common.FormatFileSize(task.Size)).Tag = task.Size
            Else
                listItem.SubItems.Add(MyResource.GetString("Restore.Label.Unknow"))
            End If
            ' Parent 0 is labelled with the pack text; any other parent value is labelled as a
            ' download.
            If task.Parent = 0 Then
                listItem.SubItems.Add(MyResource.GetString("PkgMaker.TreeNode.Pack"))
            Else
                listItem.SubItems.Add(MyResource.GetString("Common.MenuItem.Download"))
            End If

            Try
                ' PastTicks is multiplied by 10,000,000, the number of 100-nanosecond DateTime
                ' ticks in a second, so it is added as seconds. For example, PastTicks = 90 adds
                ' 900,000,000 ticks, which is 90 seconds after BeginTicks.
                Dim Ticks = task.BeginTicks + task.PastTicks * 10000000
                ' DateTime throws ArgumentOutOfRangeException for ticks outside its range; the
                ' inner Catch then shows the unknown text instead of dropping the row.
                Dim dateAndTime As New DateTime(Ticks)
                listItem.SubItems.Add(dateAndTime.ToString("yyyy-MM-dd HH:mm:ss"))
            Catch ex As Exception
                listItem.SubItems.Add(MyResource.GetString("Restore.Label.Unknow"))
            End Try

            listItem.ImageIndex = 5
            listItem.Tag = task
            ' Inserting at index 0 reverses the order: the last row LoadList reads ends up at the
            ' top.
            lv_Manage.Items.Insert(0, listItem)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' 新建分类：最多 20 个，不能重名；新分类加到两棵树和“软件分类”菜单中
    ''' </summary>
    Private Sub AddTreeNode()
        ' Nothing is changed unless the owner, the downloader and the history form are all
        ' present.
        If m_AppForm Is Nothing OrElse m_AppForm.m_httpDownloader Is Nothing OrElse m_AppForm.m_DownloadHistoryForm Is Nothing Then
            Exit Sub
        End If
        ' The limit is read from the history form's m_CategoryNum, not from the node count. This
        ' method increments it and DeleteTreeNode decrements it, so the two must stay paired.
        If m_AppForm.m_DownloadHistoryForm.m_CategoryNum >= 20 Then
            MessageBox.Show(MyResource.GetString("CategoryManage.Message.Over20"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim categoryAddForm As New CategoryAddForm
        If categoryAddForm.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        Dim strName As String = categoryAddForm.txtName.Text.Trim
        If m_AppForm.m_httpDownloader.IsContainCategory(strName) Then
            MessageBox.Show(String.Format(MyResource.GetString("CategoryManage.Message.CategoryExit"), strName), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' A negative id means the downloader did not store the category, and none of the UI copies
        ' are touched.
        Dim id As Integer = m_AppForm.m_httpDownloader.AddCategory(strName)
        If id < 0 Then
            Exit Sub
        End If
        ' Clicking the new menu item is routed to the history form's AddCategoryToDb.
        m_AppForm.m_DownloadHistoryForm.tsmItem_Category.DropDownItems.Add(strName, Nothing, New EventHandler(AddressOf m_AppForm.m_DownloadHistoryForm.AddCategoryToDb))
        ' Both trees key the node by the new id, which lets DeleteTreeNode remove it from each
        ' with RemoveByKey.
        m_AppForm.tvwList.Nodes("label_download").ChildNodes.Add(id.ToString, strName, 9)
        tvwList.Nodes("label_category").ChildNodes.Add(id.ToString, strName, 9)
        m_AppForm.m_DownloadHistoryForm.m_CategoryNum += 1
    End Sub

    ''' <summary>
    ''' strName is passed only by the recursive call below, to refill the rename box with the name
    ''' that was just rejected.
    ''' </summary>
    Private Sub EditTreeNode(Optional ByVal strName As String = "")
        Try
            Dim editNode As ndTreeNode = tvwList.SelectedNode
            If editNode Is Nothing Then
                Exit Sub
            End If
            If Not tvwList.Nodes("label_category").ChildNodes.Count > 0 Then
                Exit Sub
            End If
            Dim categoryEditForm As New CategoryEditForm
            ' The old name is shown read-only in the dialog; it is compared again below to locate
            ' the matching menu item.
            categoryEditForm.txtName.Text = editNode.Text.Trim
            If Not strName = String.Empty Then
                categoryEditForm.txtRename.Text = strName
            End If
            If categoryEditForm.ShowDialog() = DialogResult.OK Then
                Dim strNodeText As String = categoryEditForm.txtRename.Text.Trim
                If strNodeText = String.Empty Then
                    Exit Sub
                End If
                If m_AppForm Is Nothing Then
                    Exit Sub
                End If
                If m_AppForm.m_httpDownloader Is Nothing Then
                    Exit Sub
                End If
                If m_AppForm.tvwList Is Nothing Then
                    Exit Sub
                End If
                Dim blnIsExit As Boolean = m_AppForm.m_httpDownloader.IsContainCategory(strNodeText)
                If blnIsExit Then
                    MessageBox.Show(String.Format(MyResource.GetString("CategoryManage.Message.CategoryExit"), strNodeText), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Reopens the dialog with the duplicate name prefilled. This repeats until the
                    ' user enters a unique name, clears the box or cancels.
                    EditTreeNode(strNodeText)
                    Exit Sub
                End If
                ' UpdateCategory finds the category by its old name and returns its id; an empty
                ' string means nothing was renamed, and the UI is left unchanged.
                Dim strID As String = m_AppForm.m_httpDownloader.UpdateCategory(editNode.Text.Trim, strNodeText)
                If strID <> String.Empty Then
                    If m_AppForm Is Nothing Then
                        Exit Sub
                    End If
                    ' The main tree is searched by id key because its node text still holds the
                    ' old name.
                    CType(m_AppForm.tvwList.Nodes("label_download").ChildNodes(strID), ndTreeNode).Text = strNodeText
                    CType(tvwList.SelectedNode, ndTreeNode).Text = strNodeText
                    Dim tempItm As ToolStripItem
                    For Each tempItm In m_AppForm.m_DownloadHistoryForm.tsmItem_Category.DropDownItems
                        ' Menu items carry only text, so they are matched on the trimmed old name.
                        If tempItm.Text.Trim = categoryEditForm.txtName.Text.Trim Then
                            tempItm.Text = strNodeText
                        End If
                    Next
                End If

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DeleteTreeNode()
        Try
            Dim editNode As ndTreeNode = tvwList.SelectedNode
            If editNode Is Nothing Then
                Exit Sub
            End If
            If m_AppForm Is Nothing Then
                Exit Sub
            End If
            If m_AppForm.m_DownloadHistoryForm Is Nothing Then
                Exit Sub
            End If
            If Not tvwList.Nodes("label_category").ChildNodes.Count > 0 Then
                Exit Sub
            End If
            ' Button2 makes "No" the default, so pressing Enter does not delete.
            If MessageBox.Show(MyResource.GetString("CategoryManage.Message.DeleteCategory"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Exit Sub
            End If
            ' The node key (the id) identifies the category to delete. The returned name is needed
            ' because the history menu items can only be matched by text.
            Dim strCategoryName As String = m_AppForm.m_httpDownloader.DeleteCategoryByID(editNode.Name.Trim)
            If Not m_AppForm.m_DownloadHistoryForm.tsmItem_Category Is Nothing Then
                Dim tempItem As ToolStripItem
                For Each tempItem In m_AppForm.m_DownloadHistoryForm.tsmItem_Category.DropDownItems
                    If tempItem.Text = strCategoryName.Trim Then
                        ' Exit For is required: removing from DropDownItems inside For Each would
                        ' otherwise continue over a changed collection.
                        m_AppForm.m_DownloadHistoryForm.tsmItem_Category.DropDownItems.Remove(tempItem)
                        Exit For
                    End If
                Next
            End If
            tvwList.Nodes("label_category").ChildNodes.RemoveByKey(editNode.Name.Trim)
            ' Moves the selection to the first remaining category. If none remain, the list is
            ' cleared, because no node change will reload it.
            If tvwList.Nodes("label_category") IsNot Nothing AndAlso tvwList.Nodes("label_category").ChildNodes.Count > 0 Then
                tvwList.Nodes("label_category").ChildNodes(0).Select()
            Else
                tvwList.Nodes("label_category").ChildNodes.Clear()
                lv_Manage.Items.Clear()
            End If
            m_AppForm.tvwList.Nodes("label_download").ChildNodes.RemoveByKey(editNode.Name.Trim)
            ' Moves the main tree's selection to its "downloaded" node now that the deleted
            ' category's node is gone there.
            m_AppForm.tvwList.Nodes("label_download").ChildNodes("downloaded").Select()
            ' Keeps the counter from going below zero.
            If m_AppForm.m_DownloadHistoryForm.m_CategoryNum > 0 Then
                m_AppForm.m_DownloadHistoryForm.m_CategoryNum -= 1
            End If
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Works on the first selected row only and reuses the category rename dialog for the software
    ''' name.
    ''' </summary>
    Private Sub EditSoftwareName()
        Try
            If lv_Manage.SelectedItems.Count > 0 Then
                Dim task As DownloadTask = lv_Manage.SelectedItems(0).Tag
                If task Is Nothing Then
                    Exit Sub
                End If
                Dim categoryEditForm As New CategoryEditForm
                categoryEditForm.txtName.Text = task.Name
                If categoryEditForm.ShowDialog() = DialogResult.OK Then
                    Dim strNodeText As String = categoryEditForm.txtRename.Text.Trim
                    If strNodeText = String.Empty Then
                        Exit Sub
                    End If
                    If m_AppForm Is Nothing Then
                        Exit Sub
                    End If
                    If m_AppForm.m_httpDownloader Is Nothing Then
                        Exit Sub
                    End If
                    If m_AppForm.tvwList Is Nothing Then
                        Exit Sub
                    End If
                    ' The name is saved through the downloader. The loop then updates the
                    ' in-memory task in taskDic whose key equals the task ID.
                    m_AppForm.m_httpDownloader.UpdateSoftwareName(task.ID, strNodeText)
                    Dim key As String
                    For Each key In m_AppForm.m_httpDownloader.taskDic.Keys
                        If key = task.ID Then
                            m_AppForm.m_httpDownloader.taskDic(key).Name = strNodeText

                        End If
                    Next

                    ' Reloads this list by category name and the history form's list by name and
                    ' id, with an empty filter, so both show the new name.
                    LoadList(CType(tvwList.SelectedNode, ndTreeNode).Text)
                    m_AppForm.m_DownloadHistoryForm.LoadList("", CType(tvwList.SelectedNode, ndTreeNode).Text.Trim, CType(tvwList.SelectedNode, ndTreeNode).Name.Trim)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Receives task ids taken from the selected rows' Tags and removes them from the selected
    ''' category. Returns False only when an exception occurs.
    ''' </summary>
    Private Function DeleteSoftwareByCategory(ByVal strList As List(Of String)) As Boolean
        Dim waitingform As New WaitForm
        Try
            Dim strText As String = String.Empty
            Dim intNum As Integer = 0
            Dim categoryID As String = String.Empty
            Dim increaseNum As Integer = 0
            ' The flag is set and the form disabled before the loop. The loop yields through
            ' Application.DoEvents, so this is what stops clicks and closing from interrupting it
            ' midway.
            m_BlnCategoryOperation = True
            Me.Enabled = False
            categoryID = CType(tvwList.SelectedNode, ndTreeNode).Name.Trim
            If (Not strList Is Nothing) AndAlso (Not m_AppForm Is Nothing) AndAlso (Not m_AppForm.m_httpDownloader Is Nothing) Then
                waitingform.ProgressMaxValue = 100
                For Each strID As String In strList
                    ' A non-empty result counts as a success. The last such string is kept in
                    ' strText and later used as the category name for both reloads.
                    Dim strName As String = m_AppForm.m_httpDownloader.DeleteTaskFromCategoryByID(categoryID, strID)
                    If strName <> String.Empty Then
                        strText = strName
                        intNum = intNum + 1
                    End If
                    increaseNum += 1
                    If Not waitingform.IsDisposed Then
                        waitingform.ShowAndSetText(String.Format(MyResource.GetString("CategoryManage.Message.Deleting"), strText, strList.Count, increaseNum))
                        ' Lets the wait form repaint between deletions, since the loop runs on the
                        ' UI thread.
                        Application.DoEvents()
                    End If
                Next
                ' Reloads only if at least one deletion succeeded.
                If (strText <> String.Empty) AndAlso (Not m_AppForm Is Nothing) AndAlso (Not m_AppForm.tvwList Is Nothing) Then
                    LoadList(strText)
                    m_AppForm.m_DownloadHistoryForm.LoadList(m_AppForm.m_DownloadHistoryForm.m_Filter, strText, categoryID)
                End If
                If Not waitingform.IsDisposed Then
                    waitingform.ProgressValue = waitingform.ProgressMaxValue
                    waitingform.Close()
                End If
            End If
            ' Reports the total and the success count, and adds a failure count when some failed.
            ' For example, 5 selected with 3 removed appends a failure count of 2.
            Dim restoreString As String = String.Format(MyResource.GetString("CategoryManage.Message.DeleteSuccess"), strText, strList.Count, intNum)
            If strList.Count - intNum > 0 Then
                restoreString = restoreString + String.Format(MyResource.GetString("CategoryManage.Message.DeleteFail"), strList.Count - intNum)
            End If
            MessageBox.Show(restoreString, MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            m_BlnCategoryOperation = False
            Me.Enabled = True
            Return True
        Catch ex As Exception
            ' On any exception the wait form is closed and disposed, and the flag and Enabled
            ' state are restored. Otherwise the form could no longer be closed or used.
            If Not waitingform.IsDisposed Then
                waitingform.Close()
                waitingform.Dispose()
            End If
            m_BlnCategoryOperation = False
            Me.Enabled = True
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Enables or disables only the rename-software and remove-file buttons; the category buttons
    ''' stay enabled.
    ''' </summary>
    Private Sub SetControlsState(ByVal blnValue As Boolean)
        btn_EditSofeware.Enabled = blnValue
        btn_DeleteFile.Enabled = blnValue
    End Sub

    Private Sub tvwList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As PriviZo.Windows.Controls.ndTreeView_SelectedIndexChanged_EventArgs) Handles tvwList.SelectedIndexChanged
        ' Nodes that do not report Checked are ignored. The node text (the category name) is what
        ' LoadList expects.
        If Not e.Node.Checked Then
            Exit Sub
        End If
        LoadList(e.Node.Text)
    End Sub

    Private Sub lv_Manage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv_Manage.SelectedIndexChanged
        ' Ties the software buttons to the current selection. LoadList can also enable them when
        ' the list is non-empty and nothing is selected.
        If lv_Manage.SelectedItems.Count > 0 Then
            SetControlsState(True)
        Else
            SetControlsState(False)
        End If
    End Sub

    Private Sub btn_add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_add.Click
        AddTreeNode()
    End Sub

    Private Sub btn_Edit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Edit.Click
        EditTreeNode()
    End Sub

    Private Sub btn_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Delete.Click
        DeleteTreeNode()
    End Sub

    Private Sub btn_EditSofeware_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_EditSofeware.Click
        EditSoftwareName()
    End Sub

    Private Sub btn_DeleteFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_DeleteFile.Click
        If Me.lv_Manage.SelectedItems.Count > 0 Then
            ' Button2 makes "No" the default answer.
            If MessageBox.Show(MyResource.GetString("CategoryManage.Message.DeleteFile"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                Return
            End If
            Dim listID As New List(Of String)
            Dim listItem As ListViewItem
            For Each listItem In Me.lv_Manage.SelectedItems
                ' Tag is an Object, so .ID is resolved at run time and expects every row's Tag to
                ' be the DownloadTask set by AddItemToListview.
                listID.Add(listItem.Tag.ID)
            Next
            DeleteSoftwareByCategory(listID)
        End If
    End Sub

    Private Sub btn_exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_exit.Click
        Me.Close()
    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Passes the form and its ndGuiBackground image to BitmapRegion.CreateControlRegion on
        ' every resize.
        BitmapRegion.CreateControlRegion(Me, ndGuiBackground)
    End Sub
#End Region


End Class
