<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SMSForm
    Inherits selmevio.ndWin32.GuiBaseForm

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SMSForm))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点1")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点2")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("节点0", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2})
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label = New System.Windows.Forms.Label
        Me.btnExit = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btnRefresh = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btnDelete = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.TimerFlags = New System.Windows.Forms.Timer(Me.components)
        Me.btnBackup = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btnRestore = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.NdSearch = New PriviZo.Windows.Controls.ndSearch
        Me.NdLayoutContainer = New PriviZo.Windows.Controls.ndLayoutContainer
        Me.tvwTree = New System.Windows.Forms.TreeView
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lvwList = New System.Windows.Forms.ListView
        Me.Contact = New System.Windows.Forms.ColumnHeader
        Me.Attach = New System.Windows.Forms.ColumnHeader
        Me.Content = New System.Windows.Forms.ColumnHeader
        Me.SMSTime = New System.Windows.Forms.ColumnHeader
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lbContent = New System.Windows.Forms.TextBox
        Me.SMSPanel = New System.Windows.Forms.Panel
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.llbSendTo = New System.Windows.Forms.LinkLabel
        Me.llbReply = New System.Windows.Forms.LinkLabel
        Me.llbTellTo = New System.Windows.Forms.LinkLabel
        Me.lbContactTag = New System.Windows.Forms.Label
        Me.lbTimeTag = New System.Windows.Forms.Label
        Me.lbContact = New System.Windows.Forms.Label
        Me.lbTime = New System.Windows.Forms.Label
        Me.ExportProgressBar = New System.Windows.Forms.ProgressBar
        Me.labelProcess = New System.Windows.Forms.Label
        Me.NdProgressBar = New PriviZo.Windows.Controls.ndProgressBar
        Me.btnNewSMS = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.TimerCheck = New System.Windows.Forms.Timer(Me.components)
        Me.btnImportFormiPhone = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btnAutoClear = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.mnuExport = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuiToXml = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuiToExcel = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportBackgroundWorker = New System.ComponentModel.BackgroundWorker
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnExit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRestore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NdLayoutContainer.Panel1.SuspendLayout()
        Me.NdLayoutContainer.Panel2.SuspendLayout()
        Me.NdLayoutContainer.Panel3.SuspendLayout()
        Me.NdLayoutContainer.PanelStatus.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SMSPanel.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.btnNewSMS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnImportFormiPhone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAutoClear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuExport.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(769, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(21, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(748, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(21, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(727, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(21, 21)
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "iPhone.ico")
        Me.ImageList2.Images.SetKeyName(1, "FolderClose")
        Me.ImageList2.Images.SetKeyName(2, "FolderOpen")
        Me.ImageList2.Images.SetKeyName(3, "files")
        Me.ImageList2.Images.SetKeyName(4, "BoxReceive.png")
        Me.ImageList2.Images.SetKeyName(5, "BoxSend.png")
        Me.ImageList2.Images.SetKeyName(6, "EmailDeleted.png")
        Me.ImageList2.Images.SetKeyName(7, "EmailSend.png")
        Me.ImageList2.Images.SetKeyName(8, "smsTemp.png")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "arrow.gif")
        '
        'Label
        '
        Me.Label.AutoSize = True
        Me.Label.BackColor = System.Drawing.Color.Transparent
        Me.Label.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label.ForeColor = System.Drawing.Color.Black
        Me.Label.Location = New System.Drawing.Point(5, 6)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(65, 12)
        Me.Label.TabIndex = 90
        Me.Label.Text = "#信息 0 项"
        Me.Label.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnExit
        '
        Me.btnExit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(18, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExit.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnExit.Image = Nothing
        Me.btnExit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnExit.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnExit.LabelText = "#关闭"
        Me.btnExit.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnExit.LabelTextColor = System.Drawing.Color.White
        Me.btnExit.Location = New System.Drawing.Point(715, 562)
        Me.btnExit.MouseDownImage = Nothing
        Me.btnExit.MouseHoverImage = Nothing
        Me.btnExit.MouseLeaveImage = Nothing
        Me.btnExit.Name = "btnExit"
        Me.btnExit.ndAutoSize = False
        Me.btnExit.ndGuiPositionData = "20,9,20,9"
        Me.btnExit.Size = New System.Drawing.Size(73, 26)
        Me.btnExit.TabIndex = 102
        Me.btnExit.TabStop = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.btnRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefresh.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnRefresh.Image = Nothing
        Me.btnRefresh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRefresh.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnRefresh.LabelText = "#刷新"
        Me.btnRefresh.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefresh.LabelTextColor = System.Drawing.Color.White
        Me.btnRefresh.Location = New System.Drawing.Point(219, 57)
        Me.btnRefresh.MouseDownImage = Nothing
        Me.btnRefresh.MouseHoverImage = Nothing
        Me.btnRefresh.MouseLeaveImage = Nothing
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.ndAutoSize = False
        Me.btnRefresh.ndGuiPositionData = "20,9,20,9"
        Me.btnRefresh.Size = New System.Drawing.Size(70, 23)
        Me.btnRefresh.TabIndex = 101
        Me.btnRefresh.TabStop = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.btnDelete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDelete.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnDelete.Image = Nothing
        Me.btnDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDelete.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnDelete.LabelText = "#删除"
        Me.btnDelete.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDelete.LabelTextColor = System.Drawing.Color.White
        Me.btnDelete.Location = New System.Drawing.Point(389, 57)
        Me.btnDelete.MouseDownImage = Nothing
        Me.btnDelete.MouseHoverImage = Nothing
        Me.btnDelete.MouseLeaveImage = Nothing
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.ndAutoSize = False
        Me.btnDelete.ndGuiPositionData = "20,9,20,9"
        Me.btnDelete.Size = New System.Drawing.Size(70, 23)
        Me.btnDelete.TabIndex = 100
        Me.btnDelete.TabStop = False
        '
        'TimerFlags
        '
        Me.TimerFlags.Interval = 1000
        '
        'btnBackup
        '
        Me.btnBackup.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnBackup.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(18, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnBackup.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBackup.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnBackup.Image = Nothing
        Me.btnBackup.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnBackup.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnBackup.LabelText = "#导出"
        Me.btnBackup.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBackup.LabelTextColor = System.Drawing.Color.White
        Me.btnBackup.Location = New System.Drawing.Point(636, 562)
        Me.btnBackup.MouseDownImage = Nothing
        Me.btnBackup.MouseHoverImage = Nothing
        Me.btnBackup.MouseLeaveImage = Nothing
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.ndAutoSize = False
        Me.btnBackup.ndGuiPositionData = "20,9,20,9"
        Me.btnBackup.Size = New System.Drawing.Size(73, 26)
        Me.btnBackup.TabIndex = 103
        Me.btnBackup.TabStop = False
        '
        'btnRestore
        '
        Me.btnRestore.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRestore.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(18, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnRestore.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRestore.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnRestore.Image = Nothing
        Me.btnRestore.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRestore.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnRestore.LabelText = "#导入"
        Me.btnRestore.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRestore.LabelTextColor = System.Drawing.Color.White
        Me.btnRestore.Location = New System.Drawing.Point(557, 562)
        Me.btnRestore.MouseDownImage = Nothing
        Me.btnRestore.MouseHoverImage = Nothing
        Me.btnRestore.MouseLeaveImage = Nothing
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.ndAutoSize = False
        Me.btnRestore.ndGuiPositionData = "20,9,20,9"
        Me.btnRestore.Size = New System.Drawing.Size(73, 26)
        Me.btnRestore.TabIndex = 104
        Me.btnRestore.TabStop = False
        '
        'NdSearch
        '
        Me.NdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NdSearch.BackColor = System.Drawing.Color.Transparent
        Me.NdSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.NdSearch.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.NdSearch.Location = New System.Drawing.Point(613, 53)
        Me.NdSearch.Name = "NdSearch"
        Me.NdSearch.SearchMore = False
        Me.NdSearch.SearchText = ""
        Me.NdSearch.SearchTipText = "Search"
        Me.NdSearch.Size = New System.Drawing.Size(170, 30)
        Me.NdSearch.TabIndex = 106
        Me.NdSearch.Timer = True
        Me.NdSearch.TimerInterval = 0.5
        '
        'NdLayoutContainer
        '
        Me.NdLayoutContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NdLayoutContainer.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.NdLayoutContainer.Button1 = False
        Me.NdLayoutContainer.Button1Enabled = False
        Me.NdLayoutContainer.Button2 = False
        Me.NdLayoutContainer.Button2Enabled = False
        Me.NdLayoutContainer.Button3 = False
        Me.NdLayoutContainer.Button3Enabled = False
        Me.NdLayoutContainer.Button4 = False
        Me.NdLayoutContainer.Button4Enabled = False
        Me.NdLayoutContainer.InfoPanelVisible = True
        Me.NdLayoutContainer.Location = New System.Drawing.Point(17, 88)
        Me.NdLayoutContainer.Name = "NdLayoutContainer"
        Me.NdLayoutContainer.ndInfoTitle = ""
        Me.NdLayoutContainer.ndStatusLeft = ""
        Me.NdLayoutContainer.ndStatusRight = ""
        Me.NdLayoutContainer.ndStatusRightIcon = Nothing
        Me.NdLayoutContainer.ndStatusRightVisible = True
        Me.NdLayoutContainer.Padding = New System.Windows.Forms.Padding(1)
        '
        'NdLayoutContainer.Panel1
        '
        Me.NdLayoutContainer.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.NdLayoutContainer.Panel1.Controls.Add(Me.tvwTree)
        Me.NdLayoutContainer.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.NdLayoutContainer.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.NdLayoutContainer.Panel1.Name = "Panel1"
        Me.NdLayoutContainer.Panel1.Size = New System.Drawing.Size(200, 297)
        Me.NdLayoutContainer.Panel1.TabIndex = 0
        Me.NdLayoutContainer.Panel1Width = 200
        '
        'NdLayoutContainer.Panel2
        '
        Me.NdLayoutContainer.Panel2.BackColor = System.Drawing.Color.White
        Me.NdLayoutContainer.Panel2.Controls.Add(Me.Panel1)
        Me.NdLayoutContainer.Panel2.Location = New System.Drawing.Point(1, 0)
        Me.NdLayoutContainer.Panel2.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.NdLayoutContainer.Panel2.Name = "Panel2"
        Me.NdLayoutContainer.Panel2.Size = New System.Drawing.Size(563, 432)
        Me.NdLayoutContainer.Panel2.TabIndex = 1
        '
        'NdLayoutContainer.Panel3
        '
        Me.NdLayoutContainer.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.NdLayoutContainer.Panel3.Controls.Add(Me.ExportProgressBar)
        Me.NdLayoutContainer.Panel3.Controls.Add(Me.labelProcess)
        Me.NdLayoutContainer.Panel3.Controls.Add(Me.NdProgressBar)
        Me.NdLayoutContainer.Panel3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NdLayoutContainer.Panel3.Location = New System.Drawing.Point(0, 298)
        Me.NdLayoutContainer.Panel3.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.NdLayoutContainer.Panel3.Name = "Panel3"
        Me.NdLayoutContainer.Panel3.Size = New System.Drawing.Size(200, 134)
        Me.NdLayoutContainer.Panel3.TabIndex = 3
        '
        'NdLayoutContainer.PanelStatus
        '
        Me.NdLayoutContainer.PanelStatus.BackgroundImage = CType(resources.GetObject("NdLayoutContainer.PanelStatus.BackgroundImage"), System.Drawing.Image)
        Me.NdLayoutContainer.PanelStatus.Controls.Add(Me.Label)
        Me.NdLayoutContainer.PanelStatus.Location = New System.Drawing.Point(1, 432)
        Me.NdLayoutContainer.PanelStatus.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.NdLayoutContainer.PanelStatus.Name = "PanelStatus"
        Me.NdLayoutContainer.PanelStatus.Size = New System.Drawing.Size(563, 23)
        Me.NdLayoutContainer.PanelStatus.TabIndex = 6
        Me.NdLayoutContainer.Size = New System.Drawing.Size(766, 457)
        Me.NdLayoutContainer.TabIndex = 105
        '
        'tvwTree
        '
        Me.tvwTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwTree.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.tvwTree.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvwTree.HideSelection = False
        Me.tvwTree.ImageIndex = 0
        Me.tvwTree.ImageList = Me.ImageList2
        Me.tvwTree.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.tvwTree.ItemHeight = 20
        Me.tvwTree.Location = New System.Drawing.Point(-1, -1)
        Me.tvwTree.Name = "tvwTree"
        TreeNode1.Name = "节点1"
        TreeNode1.Text = "节点1"
        TreeNode2.Name = "节点2"
        TreeNode2.Text = "节点2"
        TreeNode3.Name = "节点0"
        TreeNode3.Text = "节点0"
        Me.tvwTree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode3})
        Me.tvwTree.SelectedImageIndex = 0
        Me.tvwTree.Size = New System.Drawing.Size(201, 300)
        Me.tvwTree.TabIndex = 84
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lvwList)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.SMSPanel)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(564, 456)
        Me.Panel1.TabIndex = 100
        '
        'lvwList
        '
        Me.lvwList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwList.AutoArrange = False
        Me.lvwList.BackColor = System.Drawing.Color.White
        Me.lvwList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Contact, Me.Attach, Me.Content, Me.SMSTime})
        Me.lvwList.FullRowSelect = True
        Me.lvwList.GridLines = True
        Me.lvwList.HideSelection = False
        Me.lvwList.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.lvwList.LargeImageList = Me.ImageList1
        Me.lvwList.Location = New System.Drawing.Point(0, 0)
        Me.lvwList.Name = "lvwList"
        Me.lvwList.Size = New System.Drawing.Size(564, 250)
        Me.lvwList.SmallImageList = Me.ImageList1
        Me.lvwList.TabIndex = 85
        Me.lvwList.TabStop = False
        Me.lvwList.UseCompatibleStateImageBehavior = False
        Me.lvwList.View = System.Windows.Forms.View.Details
        '
        'Contact
        '
        Me.Contact.Text = "#联系人"
        Me.Contact.Width = 150
        '
        'Attach
        '
        Me.Attach.Text = "#归属地"
        Me.Attach.Width = 80
        '
        'Content
        '
        Me.Content.Text = "#内容"
        Me.Content.Width = 190
        '
        'SMSTime
        '
        Me.SMSTime.Text = "#时间"
        Me.SMSTime.Width = 120
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.lbContent)
        Me.Panel2.Location = New System.Drawing.Point(0, 284)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(564, 172)
        Me.Panel2.TabIndex = 99
        '
        'lbContent
        '
        Me.lbContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbContent.BackColor = System.Drawing.Color.White
        Me.lbContent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lbContent.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.lbContent.Location = New System.Drawing.Point(3, 5)
        Me.lbContent.Multiline = True
        Me.lbContent.Name = "lbContent"
        Me.lbContent.ReadOnly = True
        Me.lbContent.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lbContent.Size = New System.Drawing.Size(558, 163)
        Me.lbContent.TabIndex = 2
        Me.lbContent.TabStop = False
        '
        'SMSPanel
        '
        Me.SMSPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SMSPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.SMSPanel.Controls.Add(Me.FlowLayoutPanel1)
        Me.SMSPanel.Controls.Add(Me.lbContactTag)
        Me.SMSPanel.Controls.Add(Me.lbTimeTag)
        Me.SMSPanel.Controls.Add(Me.lbContact)
        Me.SMSPanel.Controls.Add(Me.lbTime)
        Me.SMSPanel.Location = New System.Drawing.Point(0, 248)
        Me.SMSPanel.Name = "SMSPanel"
        Me.SMSPanel.Size = New System.Drawing.Size(564, 35)
        Me.SMSPanel.TabIndex = 89
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.Controls.Add(Me.llbSendTo)
        Me.FlowLayoutPanel1.Controls.Add(Me.llbReply)
        Me.FlowLayoutPanel1.Controls.Add(Me.llbTellTo)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(393, 21)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(171, 12)
        Me.FlowLayoutPanel1.TabIndex = 3
        '
        'llbSendTo
        '
        Me.llbSendTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llbSendTo.AutoSize = True
        Me.llbSendTo.BackColor = System.Drawing.Color.Transparent
        Me.llbSendTo.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.llbSendTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.llbSendTo.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.llbSendTo.LinkColor = System.Drawing.Color.Blue
        Me.llbSendTo.Location = New System.Drawing.Point(121, 0)
        Me.llbSendTo.Name = "llbSendTo"
        Me.llbSendTo.Size = New System.Drawing.Size(47, 12)
        Me.llbSendTo.TabIndex = 2
        Me.llbSendTo.TabStop = True
        Me.llbSendTo.Text = "#[转发]"
        Me.llbSendTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'llbReply
        '
        Me.llbReply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llbReply.AutoSize = True
        Me.llbReply.BackColor = System.Drawing.Color.Transparent
        Me.llbReply.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.llbReply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.llbReply.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.llbReply.LinkColor = System.Drawing.Color.Blue
        Me.llbReply.Location = New System.Drawing.Point(68, 0)
        Me.llbReply.Name = "llbReply"
        Me.llbReply.Size = New System.Drawing.Size(47, 12)
        Me.llbReply.TabIndex = 2
        Me.llbReply.TabStop = True
        Me.llbReply.Text = "#[回复]"
        Me.llbReply.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'llbTellTo
        '
        Me.llbTellTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llbTellTo.AutoSize = True
        Me.llbTellTo.BackColor = System.Drawing.Color.Transparent
        Me.llbTellTo.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.llbTellTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.llbTellTo.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.llbTellTo.LinkColor = System.Drawing.Color.Blue
        Me.llbTellTo.Location = New System.Drawing.Point(3, 0)
        Me.llbTellTo.Name = "llbTellTo"
        Me.llbTellTo.Size = New System.Drawing.Size(59, 12)
        Me.llbTellTo.TabIndex = 2
        Me.llbTellTo.TabStop = True
        Me.llbTellTo.Text = "#[打电话]"
        Me.llbTellTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbContactTag
        '
        Me.lbContactTag.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbContactTag.Location = New System.Drawing.Point(5, 20)
        Me.lbContactTag.Name = "lbContactTag"
        Me.lbContactTag.Size = New System.Drawing.Size(65, 12)
        Me.lbContactTag.TabIndex = 0
        Me.lbContactTag.Text = "#联系人："
        '
        'lbTimeTag
        '
        Me.lbTimeTag.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbTimeTag.Location = New System.Drawing.Point(5, 5)
        Me.lbTimeTag.Name = "lbTimeTag"
        Me.lbTimeTag.Size = New System.Drawing.Size(65, 12)
        Me.lbTimeTag.TabIndex = 0
        Me.lbTimeTag.Text = "#时间："
        '
        'lbContact
        '
        Me.lbContact.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbContact.AutoSize = True
        Me.lbContact.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbContact.Location = New System.Drawing.Point(78, 20)
        Me.lbContact.Name = "lbContact"
        Me.lbContact.Size = New System.Drawing.Size(29, 12)
        Me.lbContact.TabIndex = 0
        Me.lbContact.Text = "小明"
        '
        'lbTime
        '
        Me.lbTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbTime.AutoSize = True
        Me.lbTime.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbTime.Location = New System.Drawing.Point(78, 5)
        Me.lbTime.Name = "lbTime"
        Me.lbTime.Size = New System.Drawing.Size(53, 12)
        Me.lbTime.TabIndex = 1
        Me.lbTime.Text = "1996.6.6"
        '
        'ExportProgressBar
        '
        Me.ExportProgressBar.Location = New System.Drawing.Point(15, 60)
        Me.ExportProgressBar.Name = "ExportProgressBar"
        Me.ExportProgressBar.Size = New System.Drawing.Size(170, 17)
        Me.ExportProgressBar.TabIndex = 3
        Me.ExportProgressBar.Visible = False
        '
        'labelProcess
        '
        Me.labelProcess.AutoSize = True
        Me.labelProcess.Location = New System.Drawing.Point(15, 60)
        Me.labelProcess.Name = "labelProcess"
        Me.labelProcess.Size = New System.Drawing.Size(11, 12)
        Me.labelProcess.TabIndex = 107
        Me.labelProcess.Text = "#"
        '
        'NdProgressBar
        '
        Me.NdProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NdProgressBar.BackColor = System.Drawing.Color.Transparent
        Me.NdProgressBar.Location = New System.Drawing.Point(15, 76)
        Me.NdProgressBar.Maximum = 100
        Me.NdProgressBar.Minimum = 0
        Me.NdProgressBar.Name = "NdProgressBar"
        Me.NdProgressBar.Size = New System.Drawing.Size(170, 14)
        Me.NdProgressBar.StateText = ""
        Me.NdProgressBar.StateTextTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.NdProgressBar.TabIndex = 3
        Me.NdProgressBar.Text = "NdProgressBar"
        Me.NdProgressBar.Value = 0
        '
        'btnNewSMS
        '
        Me.btnNewSMS.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.btnNewSMS.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNewSMS.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnNewSMS.Image = Nothing
        Me.btnNewSMS.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNewSMS.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnNewSMS.LabelText = "#新建短信"
        Me.btnNewSMS.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNewSMS.LabelTextColor = System.Drawing.Color.White
        Me.btnNewSMS.Location = New System.Drawing.Point(17, 57)
        Me.btnNewSMS.MouseDownImage = Nothing
        Me.btnNewSMS.MouseHoverImage = Nothing
        Me.btnNewSMS.MouseLeaveImage = Nothing
        Me.btnNewSMS.Name = "btnNewSMS"
        Me.btnNewSMS.ndAutoSize = False
        Me.btnNewSMS.ndGuiPositionData = "20,9,20,9"
        Me.btnNewSMS.Size = New System.Drawing.Size(70, 23)
        Me.btnNewSMS.TabIndex = 101
        Me.btnNewSMS.TabStop = False
        '
        'btnImportFormiPhone
        '
        Me.btnImportFormiPhone.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnImportFormiPhone.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(18, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnImportFormiPhone.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnImportFormiPhone.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnImportFormiPhone.Image = Nothing
        Me.btnImportFormiPhone.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnImportFormiPhone.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnImportFormiPhone.LabelText = "#从iphone导入"
        Me.btnImportFormiPhone.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnImportFormiPhone.LabelTextColor = System.Drawing.Color.White
        Me.btnImportFormiPhone.Location = New System.Drawing.Point(454, 562)
        Me.btnImportFormiPhone.MouseDownImage = Nothing
        Me.btnImportFormiPhone.MouseHoverImage = Nothing
        Me.btnImportFormiPhone.MouseLeaveImage = Nothing
        Me.btnImportFormiPhone.Name = "btnImportFormiPhone"
        Me.btnImportFormiPhone.ndAutoSize = False
        Me.btnImportFormiPhone.ndGuiPositionData = "20,9,20,9"
        Me.btnImportFormiPhone.Size = New System.Drawing.Size(97, 26)
        Me.btnImportFormiPhone.TabIndex = 107
        Me.btnImportFormiPhone.TabStop = False
        Me.btnImportFormiPhone.Visible = False
        '
        'btnAutoClear
        '
        Me.btnAutoClear.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.btnAutoClear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAutoClear.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnAutoClear.Image = Nothing
        Me.btnAutoClear.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAutoClear.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnAutoClear.LabelText = "#清理短信"
        Me.btnAutoClear.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAutoClear.LabelTextColor = System.Drawing.Color.White
        Me.btnAutoClear.Location = New System.Drawing.Point(304, 57)
        Me.btnAutoClear.MouseDownImage = Nothing
        Me.btnAutoClear.MouseHoverImage = Nothing
        Me.btnAutoClear.MouseLeaveImage = Nothing
        Me.btnAutoClear.Name = "btnAutoClear"
        Me.btnAutoClear.ndAutoSize = False
        Me.btnAutoClear.ndGuiPositionData = "20,9,20,9"
        Me.btnAutoClear.Size = New System.Drawing.Size(70, 23)
        Me.btnAutoClear.TabIndex = 100
        Me.btnAutoClear.TabStop = False
        '
        'mnuExport
        '
        Me.mnuExport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuiToXml, Me.mnuiToExcel})
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(147, 48)
        '
        'mnuiToXml
        '
        Me.mnuiToXml.Name = "mnuiToXml"
        Me.mnuiToXml.Size = New System.Drawing.Size(146, 22)
        Me.mnuiToXml.Text = "#导出到XML"
        '
        'mnuiToExcel
        '
        Me.mnuiToExcel.Name = "mnuiToExcel"
        Me.mnuiToExcel.Size = New System.Drawing.Size(146, 22)
        Me.mnuiToExcel.Text = "#按人名导出"
        '
        'SMSForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.btnImportFormiPhone)
        Me.Controls.Add(Me.NdSearch)
        Me.Controls.Add(Me.NdLayoutContainer)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.btnBackup)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnNewSMS)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnAutoClear)
        Me.Controls.Add(Me.btnDelete)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "SMSForm"
        Me.ndGuiPositionData = "185,70,39,73"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SMSForm"
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        Me.Controls.SetChildIndex(Me.btnDelete, 0)
        Me.Controls.SetChildIndex(Me.btnAutoClear, 0)
        Me.Controls.SetChildIndex(Me.btnRefresh, 0)
        Me.Controls.SetChildIndex(Me.btnNewSMS, 0)
        Me.Controls.SetChildIndex(Me.btnExit, 0)
        Me.Controls.SetChildIndex(Me.btnBackup, 0)
        Me.Controls.SetChildIndex(Me.btnRestore, 0)
        Me.Controls.SetChildIndex(Me.NdLayoutContainer, 0)
        Me.Controls.SetChildIndex(Me.NdSearch, 0)
        Me.Controls.SetChildIndex(Me.btnImportFormiPhone, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnExit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnDelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnBackup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRestore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NdLayoutContainer.Panel1.ResumeLayout(False)
        Me.NdLayoutContainer.Panel2.ResumeLayout(False)
        Me.NdLayoutContainer.Panel3.ResumeLayout(False)
        Me.NdLayoutContainer.Panel3.PerformLayout()
        Me.NdLayoutContainer.PanelStatus.ResumeLayout(False)
        Me.NdLayoutContainer.PanelStatus.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.SMSPanel.ResumeLayout(False)
        Me.SMSPanel.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        CType(Me.btnNewSMS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnImportFormiPhone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAutoClear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuExport.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvwTree As System.Windows.Forms.TreeView
    Friend WithEvents lvwList As System.Windows.Forms.ListView

    Friend WithEvents SMSTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents Contact As System.Windows.Forms.ColumnHeader
    Friend WithEvents Content As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents SMSPanel As System.Windows.Forms.Panel
    Friend WithEvents lbTimeTag As System.Windows.Forms.Label
    Friend WithEvents lbContent As System.Windows.Forms.TextBox
    Friend WithEvents lbTime As System.Windows.Forms.Label
    Friend WithEvents lbContact As System.Windows.Forms.Label
    Friend WithEvents lbContactTag As System.Windows.Forms.Label
    Friend WithEvents llbReply As System.Windows.Forms.LinkLabel
    Friend WithEvents llbSendTo As System.Windows.Forms.LinkLabel
    Friend WithEvents Label As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Private WithEvents btnExit As selmevio.ndWin32.ndPictureButton
    Private WithEvents btnRefresh As selmevio.ndWin32.ndPictureButton
    Private WithEvents btnDelete As selmevio.ndWin32.ndPictureButton
    Friend WithEvents TimerFlags As System.Windows.Forms.Timer
    Private WithEvents btnBackup As selmevio.ndWin32.ndPictureButton
    Private WithEvents btnRestore As selmevio.ndWin32.ndPictureButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NdProgressBar As PriviZo.Windows.Controls.ndProgressBar
    Friend WithEvents NdSearch As PriviZo.Windows.Controls.ndSearch
    Friend WithEvents labelProcess As System.Windows.Forms.Label
    Private WithEvents btnNewSMS As selmevio.ndWin32.ndPictureButton
    Private WithEvents NdLayoutContainer As PriviZo.Windows.Controls.ndLayoutContainer
    Friend WithEvents llbTellTo As System.Windows.Forms.LinkLabel
    Friend WithEvents TimerCheck As System.Windows.Forms.Timer
    Private WithEvents btnImportFormiPhone As selmevio.ndWin32.ndPictureButton
    Friend WithEvents Attach As System.Windows.Forms.ColumnHeader
    Private WithEvents btnAutoClear As selmevio.ndWin32.ndPictureButton
    Friend WithEvents mnuExport As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuiToXml As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuiToExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportBackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ExportProgressBar As System.Windows.Forms.ProgressBar
End Class
