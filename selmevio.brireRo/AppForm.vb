' AppForm is a window that manages apps on a connected phone. A tree on the left picks which of
' five child forms is shown in the right panel. InitControls creates the download helper, builds
' the tree, hosts the child forms and subscribes to the phone's connect and disconnect events.
' Tree selection, the search box and the buttons each route work to whichever child form matches
' the selected node. Closing is blocked while a download, install or category operation is in
' progress, and losing the phone connection closes the window.
Imports PriviZo.SDK.Utility
Imports WindowsCommon
Imports WindowsMobile
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports selmevio.ndWin32

Public Class AppForm
    Inherits selmevio.ndWin32.GuiBaseForm

#Region "定义"

    Friend m_AppListForm As AppListForm
    Friend m_AppStoreForm As AppStoreForm
    Friend m_IsvForm As ISVForm
    Friend m_DownloadForm As DownloadListForm
    Friend m_DownloadHistoryForm As DownloadHistoryForm
    ''' <summary>
    ''' Stays Nothing if HttpDownloader.GetInstance throws during InitControls, so every use in
    ''' BeforeFormClose first checks it for Nothing.
    ''' </summary>
    Friend m_httpDownloader As HttpDownloader = Nothing
    ''' <summary>
    ''' Placeholders are filled by SoftDetailInfo: {0} takes the encoded device query as a whole
    ''' query segment, {1} the URL-encoded identifier or name, {2} the URL-encoded version and {3}
    ''' the lower-cased UI language.
    ''' </summary>
    Private m_PostUrl As String = "http://apps.example/soft/all/show.aspx?net=mini&app=soft&controller=wm&action=specialshow&{0}&identifier={1}&version={2}&lang={3}"
    Private Delegate Sub ConnectStateChangeDelegate(ByVal isConnected As Boolean)
    ''' <summary>
    ''' Documents path with its trailing backslash removed, so exactly one separator joins it to the
    ''' fixed subpath; the same string is passed to the downloader and created on disk if missing.
    ''' </summary>
    Private m_DownloadPkg = My.Computer.FileSystem.SpecialDirectories.MyDocuments.TrimEnd(New Char() {"\"}) + "\Demo Mobile\WM\\Download Packages\"
    ''' <summary>
    ''' The initial empty list is replaced by AppDevice.GetApps near the end of InitControls.
    ''' </summary>
    Public appInfoList As New List(Of WindowsMobile.AppItem)
#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "初始化"


    Protected Overrides Sub InitControls()
        MyBase.InitControls()
        ' Shown while the downloader, tree and child forms are set up, then closed as the last
        ' step of this method.
        Dim wf As New WaitForm
        wf.ShowAndSetText(MyResource.GetString("Wait.Connect"))
        Try
            Try
                ' Any failure is swallowed, leaving m_httpDownloader as Nothing.
                m_httpDownloader = HttpDownloader.GetInstance(m_DownloadPkg)
            Catch ex As Exception

            End Try

            Try
                ' Directory creation errors are swallowed as well, so initialisation continues
                ' without the download folder.
                If Not System.IO.Directory.Exists(m_DownloadPkg) Then
                    System.IO.Directory.CreateDirectory(m_DownloadPkg)
                End If
            Catch ex As Exception

            End Try
            lbl_info.Visible = False
            prgSingle.Visible = False
            ndLayout.InfoPanelVisible = False
            With tvwList
                .ImageList = ImageList2
                ' Header nodes are added with True, child nodes with an image index into
                ' ImageList2; the '#' texts are replaced in SetInterface for every node except
                ' "downloading" and "downloaded".
                Dim oParent As PriviZo.Windows.Controls.ndTreeNode = .Nodes.Add("label_appList", "#程序管理", True)
                oParent.ChildNodes.Add("appList", "#已安装软件", 0)


                oParent = .Nodes.Add("label_Install", "#软件安装", True)
                oParent.ChildNodes.Add("store", "#示例软件站", 1)


                oParent = .Nodes.Add("label_download", "#下载列表", True)
                oParent.ChildNodes.Add("downloading", "#正在下载", 7)
                oParent.ChildNodes.Add("downloaded", "#下载完成", 8)
                Try
                    ' If the downloader is Nothing or this call throws, the inner Catch skips only
                    ' the category nodes and the tree build continues.
                    Dim dt As DataTable = m_httpDownloader.GetAllCategory
                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                        For Each dr As DataRow In dt.Rows
                            ' Each category row becomes a child of the download header, with
                            ' column 0 as the node name and column 1 as its text; these names
                            ' match no Case in tvwList_SelectedIndexChanged, so they reach the
                            ' category branch.
                            oParent.ChildNodes.Add(dr(0) & "", dr(1) & "", 9)
                        Next
                    End If
                Catch ex As Exception

                End Try
                oParent = .Nodes.Add("label_Delivery", "#软件发布", True)
                oParent.ChildNodes.Add("SoftwareDelivery", "#软件发布", 1)
            End With
        Catch ex As Exception

        End Try

        ' All five child forms share Panel2; only their Visible flags decide which one is seen.
        m_AppListForm = New AppListForm
        m_AppStoreForm = New AppStoreForm
        m_DownloadForm = New DownloadListForm
        m_DownloadHistoryForm = New DownloadHistoryForm
        m_IsvForm = New ISVForm
        Common2.AddForm2Panel(m_AppListForm, Me.ndLayout.Panel2)
        Common2.AddForm2Panel(m_AppStoreForm, Me.ndLayout.Panel2)
        Common2.AddForm2Panel(m_DownloadForm, Me.ndLayout.Panel2)
        Common2.AddForm2Panel(m_DownloadHistoryForm, Me.ndLayout.Panel2)
        Common2.AddForm2Panel(m_IsvForm, Me.ndLayout.Panel2)
        ' Removing before adding keeps this AddHandler subscription to a single copy if
        ' InitControls runs more than once.
        RemoveHandler tvwList.SelectedIndexChanged, AddressOf tvwList_SelectedIndexChanged
        AddHandler tvwList.SelectedIndexChanged, AddressOf tvwList_SelectedIndexChanged


        ' Checking the node raises SelectedIndexChanged, so the store form becomes the first view;
        ' the handler must already be attached for this to work.
        If Not tvwList.Nodes("store") Is Nothing Then
            CType(tvwList.Nodes("store"), RadioButton).Checked = True
        End If

        Me.appInfoList = AppDevice.GetApps
        ' Detached again in OnFormClosed, so a closed window stops receiving the device's events.
        AddHandler Device.Instance.Connected, AddressOf myPhone_Connect
        AddHandler Device.Instance.Disconnect, AddressOf myPhone_Disconnect
        wf.Close()
    End Sub

    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()
        Me.Text = MyResource.GetString("Application.Text")
        Me.btn_add.ndText = MyResource.GetString("Common.Button.Add")
        Me.btnRefresh.ndText = MyResource.GetString("Common.Button.Refresh")
        Me.btn_CheckUpdate.ndText = MyResource.GetString("Application.Button.CheckUpdate")
        Me.btnExit.LabelText = MyResource.GetString("Common.Button.Exit")

        ' Casts assume every node is a RadioButton, as the selection handler also does.
        CType(tvwList.Nodes("label_appList"), RadioButton).Text = MyResource.GetString("Application.Text")
        CType(tvwList.Nodes("appList"), RadioButton).Text = MyResource.GetString("Application.Button.AppList")
        CType(tvwList.Nodes("label_Install"), RadioButton).Text = MyResource.GetString("Applications.Label.Install")
        CType(tvwList.Nodes("store"), RadioButton).Text = MyResource.GetString("Application.Button.Store")
        CType(tvwList.Nodes("label_download"), RadioButton).Text = MyResource.GetString("Application.LoadManagerText")
        CType(tvwList.Nodes("label_Delivery"), RadioButton).Text = MyResource.GetString("Applications.Label.SoftwareDelivery")
        CType(tvwList.Nodes("SoftwareDelivery"), RadioButton).Text = MyResource.GetString("Applications.Label.SoftwareDelivery")
        ' Recomputes the window region after the texts are applied.
        Form_Resize(Me, New EventArgs)
    End Sub

    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()
        ' Also the image that Form_Resize uses to cut the window region.
        Me.ndGuiBackground = MyResourceDLL.GetImage("bgr_white")
        Me.btnExit.MouseDownImage = MyResourceDLL.GetImage("button_d")
        Me.btnExit.MouseHoverImage = MyResourceDLL.GetImage("button_h")
        Me.btnExit.MouseLeaveImage = MyResourceDLL.GetImage("button")

        Me.btn_add.ndImageMouseDown = MyResourceDLL.GetImage("btnRed_d")
        Me.btn_add.ndImageMouseHover = MyResourceDLL.GetImage("btnRed_h")
        Me.btn_add.ndImageMouseLeave = MyResourceDLL.GetImage("btnRed")
        Me.btnRefresh.ndImageMouseDown = MyResourceDLL.GetImage("button1_d")
        Me.btnRefresh.ndImageMouseHover = MyResourceDLL.GetImage("button1_h")
        Me.btnRefresh.ndImageMouseLeave = MyResourceDLL.GetImage("button1")
        Me.btn_CheckUpdate.ndImageMouseDown = MyResourceDLL.GetImage("button1_d")
        Me.btn_CheckUpdate.ndImageMouseHover = MyResourceDLL.GetImage("button1_h")
        Me.btn_CheckUpdate.ndImageMouseLeave = MyResourceDLL.GetImage("button1")
    End Sub

#End Region

#Region "重写退出时的事件"
    ' The phone's events stop reaching the window once it is closed.
    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        RemoveHandler Device.Instance.Connected, AddressOf myPhone_Connect
        RemoveHandler Device.Instance.Disconnect, AddressOf myPhone_Disconnect
        MyBase.OnFormClosed(e)
    End Sub

    Protected Overrides Sub BeforeFormClose(ByRef pblnCancelClose As Boolean)
        ' Checks run only when the downloader and its task list exist; otherwise the close goes
        ' ahead without prompts.
        MyBase.BeforeFormClose(pblnCancelClose)
        '检查是否有下载任务未完成
        If Not m_httpDownloader Is Nothing AndAlso Not m_httpDownloader.DownloadingTaskList Is Nothing Then
            For Each it As DownloadTask In m_httpDownloader.DownloadingTaskList
                ' A single Yes answer covers every waiting or downloading task, because the loop
                ' exits after the first prompt.
                If it.State = DownloadStates.Waitting OrElse it.State = DownloadStates.Downloading Then
                    Dim ret As DialogResult = MessageBox.Show(MyResource.GetString("Applications.Message.QuitDownLoad"), _
                         MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If ret = DialogResult.No Then
                        pblnCancelClose = True
                        Exit Sub
                    Else
                        Exit For
                    End If
                End If
            Next
            '检查是否正在安装
            If Not m_DownloadHistoryForm Is Nothing AndAlso m_DownloadHistoryForm.BlnCategoryOperation Then
                MessageBox.Show(MyResource.GetString("CategoryManage.Message.NotCancel"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                pblnCancelClose = True
                Exit Sub
            End If
            If Not m_DownloadHistoryForm Is Nothing AndAlso m_DownloadHistoryForm.BlnInstalling Then
                MessageBox.Show(MyResource.GetString("Applications.Message.IsQuit"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                pblnCancelClose = True
                Exit Sub
            End If
            If pblnCancelClose = False Then
                ' Reached only when the user agreed to quit or no task was active, so pending
                ' downloads are cancelled before the window goes.
                m_httpDownloader.CancelAll()
            End If

        End If


    End Sub
#End Region


#Region "手机连接与断开"
    Private Sub myPhone_Disconnect()
        ' Device events can arrive off the UI thread; in that case the call is marshalled to
        ' ConnectStateChange(False), which disables the form and then closes it.
        If Me.InvokeRequired Then
            Me.Invoke(New ConnectStateChangeDelegate(AddressOf Me.ConnectStateChange), False)
        Else
            Me.Close()
        End If
    End Sub
    Private Sub myPhone_Connect()
        If Me.InvokeRequired Then
            Me.Invoke(New ConnectStateChangeDelegate(AddressOf Me.ConnectStateChange), True)
        Else
            Me.ConnectStateChange(True)
        End If
    End Sub
    ''' <summary>
    ''' True re-enables the window after a connection; False disables it first and then closes it.
    ''' </summary>
    Private Sub ConnectStateChange(ByVal isConnected As Boolean)
        Me.Enabled = isConnected
        If Not isConnected Then
            Me.Close()
        End If
    End Sub
#End Region

#Region "事件"


    '   //换列表
    Private Sub tvwList_SelectedIndexChanged(ByVal Sender As Object, ByVal e As PriviZo.Windows.Controls.ndTreeView_SelectedIndexChanged_EventArgs) Handles tvwList.SelectedIndexChanged
        ' The handler only acts for a node that ends up checked, which keeps a node losing its
        ' check from switching the view.
        If Not CType(e.Node, RadioButton).Checked Then
            Exit Sub
        End If
        ' Every hosted form is resized to fill Panel2 and hidden first, so exactly one form is
        ' made visible by the Select below.
        For Each ctl As Object In ndLayout.Panel2.Controls
            If TypeOf ctl Is Form Then
                With CType(ctl, Control)
                    .Location = New Point(0, 0)
                    .Size = ndLayout.Panel2.ClientRectangle.Size
                    .Visible = False
                End With
            End If
        Next
        ' Cleared on every switch; "applist" and "downloaded" then restore the filter they saved
        ' in ndSearch_TextChangedByTimer.
        ndSearch.SearchText = ""
        Select Case e.Node.Name.ToLower
            Case "applist"
                btnRefresh.Visible = True
                m_AppListForm.Visible = True
                m_AppListForm.LoadList()
                ndSearch.SearchText = m_AppListForm.m_Filter
            Case "store"
                btnRefresh.Visible = False
                m_AppStoreForm.Visible = True
            Case "downloading"
                btnRefresh.Visible = False
                m_DownloadForm.Visible = True
                m_DownloadForm.LoadList()

            Case "downloaded"
                btnRefresh.Visible = False
                m_DownloadHistoryForm.Visible = True
                ndSearch.SearchText = m_DownloadHistoryForm.m_Filter
                m_DownloadHistoryForm.LoadList(ndSearch.SearchText, "", "")
            Case "softwaredelivery"
                m_IsvForm.Visible = True
            ' Category nodes reuse the history form, filtered by the node's text and name; the
            ' search text is always empty here because it was just cleared.
            Case Else '//分类
                btnRefresh.Visible = False
                m_DownloadHistoryForm.Visible = True
                m_DownloadHistoryForm.LoadList(ndSearch.SearchText, CType(e.Node, RadioButton).Text.Trim, CType(e.Node, RadioButton).Name.Trim)
        End Select
    End Sub


    ''' <summary>
    ''' Handles both the toolbar button and the layout's Button1; each chosen file is passed to
    ''' AppInstall.Install in turn, then the installed list is reloaded once.
    ''' </summary>
    Private Sub btn_add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_add.Click, ndLayout.Button1_Click

        Dim ofile As New OpenFileDialog
        With ofile
            ' The localized resource string is expected to contain a {0} slot that receives the
            ' cab/rar/zip filter pair.
            .Filter = String.Format(MyResource.GetString("Common.Type.SupportFileType"), "(*.cab;*.rar;*.zip)|*.cab;*.rar;*.zip")
            .CheckFileExists = True
            .Multiselect = True
            If .ShowDialog = DialogResult.OK Then
                For Each file As String In .FileNames
                    AppInstall.Install(file, True)
                Next
                m_AppListForm.LoadList()
            End If
        End With

    End Sub
    Private Sub btn_CheckUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_CheckUpdate.Click
        ' Posts first and then checks the store node, which makes the store form the visible one.
        If Not m_AppStoreForm Is Nothing Then
            m_AppStoreForm.PostInformation(True)
        End If
        CType(tvwList.Nodes("store"), RadioButton).Checked = True
    End Sub
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        ' Refresh only has an effect on the installed-apps view; other nodes hide the button in
        ' the selection handler.
        If Me.tvwList.SelectedNode.Name.ToLower = "applist" Then
            m_AppListForm.LoadList()
        End If
    End Sub


    Private Sub ndSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ndSearch.KeyDown
        ' Ignores any key other than Enter and blank text; only the store view searches on Enter.
        If e.KeyCode <> Keys.Enter OrElse ndSearch.SearchText.Trim.Length <= 0 Then Return
        Select Case Me.tvwList.SelectedNode.Name.ToLower
            Case "store"
                m_AppStoreForm.SearchSoft(ndSearch.SearchText)
        End Select
    End Sub
    ''' <summary>
    ''' Fires after typing pauses; "applist" and "downloaded" save the filter so it comes back when
    ''' their node is re-selected, and the store, downloading and delivery views ignore it.
    ''' </summary>
    Private Sub ndSearch_TextChangedByTimer(ByVal sender As Object, ByVal e As System.EventArgs) Handles ndSearch.TextChangedByTimer
        Select Case Me.tvwList.SelectedNode.Name.ToLower
            Case "applist"
                m_AppListForm.AddSoftToListview(ndSearch.SearchText)
                m_AppListForm.m_Filter = ndSearch.SearchText
            Case "downloaded"
                m_DownloadHistoryForm.LoadList(ndSearch.SearchText, "", "")
                m_DownloadHistoryForm.m_Filter = ndSearch.SearchText
            Case "store", "downloading", "softwaredelivery"
            Case Else
                m_DownloadHistoryForm.LoadList(ndSearch.SearchText, Me.tvwList.SelectedNode.Text.Trim, Me.tvwList.SelectedNode.Name.Trim)
        End Select
    End Sub

#End Region


#Region "方法"
    '软件的详细信息
    Public Sub SearchSoftDetailInfo(ByVal softIdentifier As String, ByVal softVersion As String)
        ' Both parameters are unused; the call only switches to the store view.
        CType(tvwList.Nodes("store"), RadioButton).Checked = True
    End Sub

    Public Sub SoftDetailInfo(ByVal appi As AppItem)
        If appi Is Nothing Then Return
        Dim postBody As String
        Dim url As String
        ' Device description sent to the store page; the whole string is encoded by
        ' UrlDecoder.EncodeInfo before it is placed into m_PostUrl.
        Dim p1 As String = "src={0}&srcver={1}&phone={2}&psys={3}&psysver={4}&uniqueid={5}&resolution={6}&timestamp={7}"
        Dim postPara As String = String.Format(p1, _
                                     "pandapcsuite", _
                                     System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion, _
                                     "wm", _
                                     IIf(DeviceInformation.Param = 0, "sp", "ppc"), _
                                     DeviceInformation.MajorVersion.ToString & "." & DeviceInformation.MinorVersion.ToString, _
                                     DeviceInformation.Serial, _
                                     DeviceInformation.CXScreen.ToString & "x" & DeviceInformation.CYScreen.ToString, _
                                     System.Web.HttpUtility.HtmlEncode(Date.Now.ToString))
        postBody = UrlDecoder.EncodeInfo(postPara, -1)
        url = String.Format(m_PostUrl, _
                                        postBody, _
                                        System.Web.HttpUtility.UrlEncode(CStr(IIf(appi.Identifier.Length > 0, appi.Identifier, appi.AppName)), System.Text.Encoding.UTF8), _
                                       System.Web.HttpUtility.UrlEncode(appi.Version, System.Text.Encoding.UTF8), selmevio.ndWin32.Resource.GetInstance.CurrentLang.ToLower().Trim)
        ' Loads the detail page in the store form's browser, then shows the store view.
        m_AppStoreForm.wbWebSite.Navigate(url)
        CType(tvwList.Nodes("store"), RadioButton).Checked = True
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Public Sub AppSync(ByVal appList As List(Of WindowsMobile.AppItem), ByVal oldphone As String)
        ' Shown first so that a hidden window becomes visible before the store form posts the app
        ' list and the view switches to it.
        Me.Show()
        m_AppStoreForm.PostSync(appList, oldphone)
        CType(tvwList.Nodes("store"), RadioButton).Checked = True
    End Sub
#End Region

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Shapes the window to the background image, so the region is rebuilt whenever the size
        ' changes.
        BitmapRegion.CreateControlRegion(Me, Me.ndGuiBackground)
    End Sub
End Class
