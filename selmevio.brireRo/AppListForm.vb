' Shows the applications installed on the connected device in a sortable, multi-select list, and
' lets the user uninstall them, open one's details, or back up and restore the list as an XML
' file. The list is filled from AppDevice.GetApps, and each row's Tag holds its AppItem, which the
' uninstall and detail handlers read back. State is shared with the parent AppForm: its image list
' supplies the row icons, its appInfoList receives each fresh load, and restores are handed to its
' store form. InitControls must set m_AppForm before anything else here dereferences it.
Imports PriviZo.Windows.Controls
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.Permissions
Imports WindowsMobile
Imports selmevio.iPhone

Public Class AppListForm
    Inherits selmevio.ndWin32.GuiBaseForm

    Friend m_Filter As String = ""
    ''' <summary>
    ''' Set from ParentForm in InitControls; null until then, so any method that touches it fails if
    ''' called earlier.
    ''' </summary>
    Private m_AppForm As AppForm = Nothing
    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    Protected Overrides Sub InitControls()
        MyBase.InitControls()
        ' Must come first, because SmallImageList below and LoadList both dereference m_AppForm.
        m_AppForm = Me.ParentForm
        Me.PressEscCanClose = False
        With Me.lvwList
            .Columns.Clear()
            .View = View.Details
            '设置为详细信息
            .GridLines = True
            '设置是否显示单元格线条
            .FullRowSelect = True
            '设置是否选择一整行
            .HideSelection = False
            '设置失去焦点时是否始终高亮显示选定项.必须设置为 false,才可能有多选项.
            .MultiSelect = True
            '设置是否可以选择多个项目
            .LabelEdit = False
            '设置是否可编辑文本
            .SmallImageList = m_AppForm.ImageList1

            ' Ascending sorting orders rows by item text, the first column, so new rows are placed
            ' by application name.
            .Sorting = System.Windows.Forms.SortOrder.Ascending
            '设置排序
            .Columns.Add("#程序", 180)
            .Columns.Add("#名称", 100)
            .Columns.Add("#版本", 80)
            .Columns.Add("#安装时间", 130)
            .Columns.Add("#程序路径", 260)
        End With
        Me.LoadList()
    End Sub

    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()
        Me.btn_UnInstall.ndText = MyResource.GetString("Application.Button.UnInstall")
        Me.btn_Info.ndText = MyResource.GetString("Application.Button.Detail")
        Me.btnBackupList.ndText = MyResource.GetString("Application.Button.Backup")
        Me.btnRestoreList.ndText = MyResource.GetString("Application.Button.Restore")
        Me.lvwList.Columns(0).Text = MyResource.GetString("Application.Columns.Application")
        Me.lvwList.Columns(1).Text = MyResource.GetString("Application.Columns.Name")
        Me.lvwList.Columns(2).Text = MyResource.GetString("Application.Columns.Version")
        Me.lvwList.Columns(3).Text = MyResource.GetString("Application.Columns.InstallTime")
        Me.lvwList.Columns(4).Text = MyResource.GetString("Application.Columns.AppPath")
    End Sub

    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()
        Me.btnBackupList.ndImageMouseDown = MyResourceDLL.GetImage("button1_d")
        Me.btnBackupList.ndImageMouseHover = MyResourceDLL.GetImage("button1_h")
        Me.btnBackupList.ndImageMouseLeave = MyResourceDLL.GetImage("button1")
        Me.btnRestoreList.ndImageMouseDown = MyResourceDLL.GetImage("button1_d")
        Me.btnRestoreList.ndImageMouseHover = MyResourceDLL.GetImage("button1_h")
        Me.btnRestoreList.ndImageMouseLeave = MyResourceDLL.GetImage("button1")

        Me.btn_UnInstall.ndImageMouseDown = MyResourceDLL.GetImage("button1_d")
        Me.btn_UnInstall.ndImageMouseHover = MyResourceDLL.GetImage("button1_h")
        Me.btn_UnInstall.ndImageMouseLeave = MyResourceDLL.GetImage("button1")

        Me.btn_Info.ndImageMouseDown = MyResourceDLL.GetImage("button1_d")
        Me.btn_Info.ndImageMouseHover = MyResourceDLL.GetImage("button1_h")
        Me.btn_Info.ndImageMouseLeave = MyResourceDLL.GetImage("button1")
        Me.pnlToolbar.ndBackgroundImage = MyResourceDLL.GetImage("BottomPanel_Background")
    End Sub

    ''' <summary>
    ''' Returns True after a complete reload and False if anything throws, in which case the list
    ''' may hold only the rows added before the failure.
    ''' </summary>
    Friend Function LoadList() As Boolean
        Try
            Me.lbl_Description.Text = String.Empty
            Me.picIcon.Image = Nothing
            Me.lvwList.Items.Clear()
            ' Refreshes the parent form's shared list as well as this view.
            m_AppForm.appInfoList = AppDevice.GetApps()
            For Each item As AppItem In m_AppForm.appInfoList
                Dim li As ListViewItem = Me.lvwList.Items.Add(item.AppName, 0)
                li.SubItems.Add(item.Name)
                li.SubItems.Add(item.Version)
                ' A formatted time is shown only when the item has an install time string;
                ' otherwise that empty string fills the cell so the path still lands in the fifth
                ' column.
                If item.InstallTimeString.Length > 0 Then
                    li.SubItems.Add(item.InstallTime.ToString("yyyy-MM-dd HH:mm:ss"))
                Else
                    li.SubItems.Add(item.InstallTimeString)
                End If
                li.SubItems.Add(item.InstallDir)
                ' The AppItem is kept on the row so the uninstall and detail handlers can recover
                ' it without another device query.
                li.Tag = item
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Queries the device again rather than filtering the loaded rows. Matching ignores case and
    ''' accepts a hit in either the name or the application name. With the default empty filter,
    ''' InStr returns 1 for any non-empty text, so every item with a non-empty name appears.
    ''' </summary>
    Public Sub AddSoftToListview(Optional ByVal filter As String = "")
        Me.lvwList.Items.Clear()
        For Each item As AppItem In AppDevice.GetApps()
            If InStr(item.Name.ToLower, filter.ToLower) > 0 Or InStr(item.AppName.ToLower, filter.ToLower) > 0 Then
                Dim li As ListViewItem = Me.lvwList.Items.Add(item.AppName, 0)
                li.SubItems.Add(item.Name)
                li.SubItems.Add(item.Version)
                li.SubItems.Add(item.InstallTime.ToString())
                li.SubItems.Add(item.InstallDir)
                li.Tag = item
            End If
        Next
        ' Sorting here, and then selecting index 0, selects the alphabetically first application.
        Me.lvwList.Sort()
        If Me.lvwList.Items.Count > 0 Then
            Me.lvwList.Items(0).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Reads a string value from plist text. It finds the key ignoring case, then the first closing
    ''' string tag after it, then the last opening string tag before that. The text between them is
    ''' cut from the original text with its case kept. For
    ''' "&lt;key&gt;Path&lt;/key&gt;&lt;string&gt; /a/b &lt;/string&gt;" and key "path", the closing
    ''' tag is at 30 and the opening tag at 16, so content starts at 24, Mid takes 6 characters, and
    ''' " /a/b " trims to "/a/b". A missing key gives "".
    ''' </summary>
    Private Function GetInstallerAppPath(ByVal plistText As String, ByVal plistKey As String) As String
        Dim result As String = ""
        Dim index As Integer = 0
        Dim stringEnd As Integer = 0
        plistKey = plistKey.ToLower
        index = InStr(plistText.ToLower, plistKey)
        If index > 0 Then
            stringEnd = InStr(index, plistText.ToLower, "</string>")
            If stringEnd > index Then
                index = InStrRev(plistText.ToLower, "<string>", stringEnd)
                If index < stringEnd Then
                    index = index + "<string>".Length
                    result = Mid(plistText, index, stringEnd - index)
                End If
            End If
        End If
        Return result.Trim
    End Function

    Private Sub lvwList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwList.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' A nonzero result from the native uninstall call is treated as success.
    ''' </summary>
    Private Function UnInstallCab(ByVal UnInstallFileName As String, ByVal UnInstallFileUid As String) As Boolean
        Dim result As Integer = -1
        Dim timeOut As Integer = 0
        result = DllImportModule.UninstallApplication(DllImportModule.GetCurrentConnectDevice, UnInstallFileName, UnInstallFileUid)
        If result <> 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A single selection names the app in the prompt by replacing %s with the row text. Several
    ''' selections get one generic prompt. Both prompts default to No.
    ''' </summary>
    Private Sub btn_UnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_UnInstall.Click
        If Me.lvwList.SelectedItems.Count > 0 Then
            If Me.lvwList.SelectedItems.Count = 1 Then
                If MessageBox.Show(MyResource.GetString("Application.UnInstall.Question1").Replace("%s", Me.lvwList.SelectedItems.Item(0).Text), MyResource.GetString("Message.Title.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Dim app As AppItem = CType(Me.lvwList.SelectedItems.Item(0).Tag, AppItem)
                    ' Reloads only when the uninstall reports success.
                    If WindowsCommon.AppInstall.UnInstall(app.AppName) Then
                        Me.LoadList()
                    End If
                End If
            Else
                If MessageBox.Show(MyResource.GetString("Application.UnInstall.Question2"), MyResource.GetString("Message.Title.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                    Dim appList As New List(Of String)
                    For Each item As ListViewItem In Me.lvwList.SelectedItems
                        Dim app As AppItem = CType(item.Tag, AppItem)
                        appList.Add(app.AppName)
                    Next
                    ' The returned list is taken as the apps that were handled, so the view
                    ' reloads when at least one entry comes back.
                    Dim reslis As List(Of String) = WindowsCommon.AppInstall.UnInstall(appList)
                    If reslis.Count > 0 Then
                        Me.LoadList()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub btn_Info_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Info.Click
        ' Only the first selected row is used when several are selected.
        If Me.lvwList.SelectedItems.Count > 0 Then
            If Me.lvwList.SelectedItems.Item(0).Tag IsNot Nothing Then
                Dim app As AppItem = CType(Me.lvwList.SelectedItems.Item(0).Tag, AppItem)
                m_AppForm.SoftDetailInfo(app)
            End If
        End If
    End Sub

    Private Sub lvwList_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwList.Resize
        ' Rebuilds the form's window region from its background image whenever the list resizes,
        ' so the shape follows the new size.
        selmevio.ndWin32.BitmapRegion.CreateControlRegion(Me, Me.ndGuiBackground)
    End Sub

    Private Sub btnBackupList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackupList.Click
        ' The suggested file name carries today's date as yyyy-MM-dd, giving one backup name per
        ' day.
        Dim dlg As New SaveFileDialog
        dlg.Filter = ".xml File(*.xml)|*.xml"
        dlg.FileName = "AppBackup(" & Date.Today.ToString("yyyy-MM-dd") & ")"
        If Windows.Forms.DialogResult.OK <> dlg.ShowDialog Then Return

        Dim dt As New DataTable
        dt.TableName = "Apps"
        '>>如果是读取DataTable,下面这段代码一定要,不然会出错!
        dt.Columns.Add("AppName", Type.GetType("System.String"))
        dt.Columns.Add("AppID", Type.GetType("System.Int32"))
        dt.Columns.Add("Name", Type.GetType("System.String"))
        dt.Columns.Add("Identifier", Type.GetType("System.String"))
        dt.Columns.Add("Version", Type.GetType("System.String"))
        dt.Columns.Add("Param", Type.GetType("System.String"))
        dt.Columns.Add("UpdateTime", Type.GetType("System.Int32"))
        dt.Columns.Add("InstallTime", Type.GetType("System.DateTime"))
        dt.Columns.Add("InstallDir", Type.GetType("System.String"))
        dt.Columns.Add("Uninstall", Type.GetType("System.String"))

        ' Backs up a fresh device query, not the rows currently shown, so a filtered view does not
        ' shorten the backup.
        For Each item As AppItem In AppDevice.GetApps
            Dim row As DataRow = dt.NewRow
            row(0) = item.AppName
            row(1) = item.ID
            row(2) = item.Name
            row(3) = item.Identifier
            row(4) = item.Version
            row(5) = item.Param
            row(6) = item.UpdateTime
            row(7) = item.InstallTime
            row(8) = item.InstallDir
            row(9) = item.Uninstall

            dt.Rows.Add(row)
        Next

        ' WriteXml writes only the data, with no schema, which is why the restore side declares
        ' the columns itself before reading.
        dt.WriteXml(dlg.FileName)
        MessageBox.Show(String.Format("软件安装列表已备份至:" & vbCrLf & "{0}" & vbCrLf & vbCrLf & "请注意,恢复程序只能恢复Fabrikam网站上存在并可以搜索到的软件!", dlg.FileName), "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub btnRestoreList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestoreList.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = ".xml file(*.xml)|*.xml"
        If Windows.Forms.DialogResult.OK <> dlg.ShowDialog Then Return
        Dim appList As List(Of AppItem) = New List(Of AppItem)
        Using dt As New DataTable
            dt.TableName = "Apps"
            '>>如果是读取DataTable,下面这段代码一定要,不然会出错!
            dt.Columns.Add("AppName", Type.GetType("System.String"))
            dt.Columns.Add("AppID", Type.GetType("System.Int32"))
            dt.Columns.Add("Name", Type.GetType("System.String"))
            dt.Columns.Add("Identifier", Type.GetType("System.String"))
            dt.Columns.Add("Version", Type.GetType("System.String"))
            dt.Columns.Add("Param", Type.GetType("System.String"))
            dt.Columns.Add("UpdateTime", Type.GetType("System.Int32"))
            dt.Columns.Add("InstallTime", Type.GetType("System.DateTime"))
            dt.Columns.Add("InstallDir", Type.GetType("System.String"))
            dt.Columns.Add("Uninstall", Type.GetType("System.String"))
            ' Any read or conversion error is shown to the user, and the restore stops without
            ' calling PostRestore.
            Try
                ' If the chosen file no longer exists, no rows are read and an empty list still
                ' reaches PostRestore.
                If IO.File.Exists(dlg.FileName) Then
                    dt.ReadXml(dlg.FileName)
                    Dim syncObj As New Object
                    SyncLock syncObj
                        For Each row As DataRow In dt.Rows
                            Dim item As New AppItem
                            item.AppName = row(0).ToString
                            ' Convert.ToInt32 throws on an empty or non-numeric cell, which ends
                            ' the whole restore through the handler below.
                            item.ID = Convert.ToInt32(row(1))
                            item.Name = row(2).ToString
                            item.Identifier = row(3).ToString
                            item.Version = row(4).ToString
                            item.Param = row(5).ToString
                            item.UpdateTime = Convert.ToInt32(row(6))
                            item.InstallTime = Convert.ToDateTime(row(7))
                            item.InstallDir = row(8).ToString
                            item.Uninstall = row(9).ToString
                            appList.Add(item)
                        Next
                    End SyncLock
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, MyResource.GetString("Message.Title.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
        End Using
        ' Hands the parsed apps to the store form, then checks the "store" node, cast to
        ' RadioButton, to switch the parent form to that view.
        m_AppForm.m_AppStoreForm.PostRestore(appList)
        CType(m_AppForm.tvwList.Nodes("store"), RadioButton).Checked = True

    End Sub
End Class
