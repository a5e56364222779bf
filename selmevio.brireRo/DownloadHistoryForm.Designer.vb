Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DownloadHistoryForm
    Inherits selmevio.ndWin32.GuiBaseForm

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DownloadHistoryForm))
        Me.lvw_History = New System.Windows.Forms.ListView
        Me.mnu_Category = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmItem_Install = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItem_ReDownload = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItem_Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsmItem_Category = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItem_AddCategory = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItem_DeleteSoftware = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItem_DeleteCategory = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItem_Manage = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tsmItem_Info = New System.Windows.Forms.ToolStripMenuItem
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.tvwFolders = New System.Windows.Forms.TreeView
        Me.NdPanel1 = New PriviZo.Windows.Controls.ndPanel
        Me.btn_Info = New PriviZo.Windows.Controls.ndButton
        Me.lbl_Description = New PriviZo.Windows.Controls.ndLabel
        Me.pnlToolbar = New System.Windows.Forms.Panel
        Me.btn_Manage = New PriviZo.Windows.Controls.ndButton
        Me.btnSelectNone = New PriviZo.Windows.Controls.ndButton
        Me.btnReSelect = New PriviZo.Windows.Controls.ndButton
        Me.btnSelectAll = New PriviZo.Windows.Controls.ndButton
        Me.btn_Filter = New PriviZo.Windows.Controls.ndButton
        Me.btn_Delete = New PriviZo.Windows.Controls.ndButton
        Me.btn_Start = New PriviZo.Windows.Controls.ndButton
        Me.btn_Install = New PriviZo.Windows.Controls.ndButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lbl_State = New PriviZo.Windows.Controls.ndLabel
        Me.mnu_Filter = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmItem_Version = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItem_UnInstall = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmItem_LastVersion = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnu_Category.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.NdPanel1.SuspendLayout()
        CType(Me.btn_Info, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlToolbar.SuspendLayout()
        CType(Me.btn_Manage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSelectNone, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnReSelect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSelectAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Filter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Delete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Start, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Install, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.mnu_Filter.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(592, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(39, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(602, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(29, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(571, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(31, 21)
        '
        'lvw_History
        '
        Me.lvw_History.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvw_History.ContextMenuStrip = Me.mnu_Category
        Me.lvw_History.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvw_History.FullRowSelect = True
        Me.lvw_History.GridLines = True
        Me.lvw_History.Location = New System.Drawing.Point(0, 28)
        Me.lvw_History.Margin = New System.Windows.Forms.Padding(0)
        Me.lvw_History.Name = "lvw_History"
        Me.lvw_History.Size = New System.Drawing.Size(641, 396)
        Me.lvw_History.TabIndex = 121
        Me.lvw_History.UseCompatibleStateImageBehavior = False
        Me.lvw_History.View = System.Windows.Forms.View.Details
        '
        'mnu_Category
        '
        Me.mnu_Category.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmItem_Install, Me.tsmItem_ReDownload, Me.tsmItem_Delete, Me.ToolStripSeparator1, Me.tsmItem_Category, Me.ToolStripSeparator2, Me.tsmItem_Info})
        Me.mnu_Category.Name = "mnu_Category"
        Me.mnu_Category.Size = New System.Drawing.Size(149, 126)
        '
        'tsmItem_Install
        '
        Me.tsmItem_Install.Name = "tsmItem_Install"
        Me.tsmItem_Install.Size = New System.Drawing.Size(148, 22)
        Me.tsmItem_Install.Text = "#安装选中的项"
        '
        'tsmItem_ReDownload
        '
        Me.tsmItem_ReDownload.Name = "tsmItem_ReDownload"
        Me.tsmItem_ReDownload.Size = New System.Drawing.Size(148, 22)
        Me.tsmItem_ReDownload.Text = "#重新下载"
        '
        'tsmItem_Delete
        '
        Me.tsmItem_Delete.Name = "tsmItem_Delete"
        Me.tsmItem_Delete.Size = New System.Drawing.Size(148, 22)
        Me.tsmItem_Delete.Text = "#删除"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(145, 6)
        '
        'tsmItem_Category
        '
        Me.tsmItem_Category.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmItem_AddCategory, Me.tsmItem_DeleteSoftware, Me.tsmItem_DeleteCategory, Me.tsmItem_Manage, Me.ToolStripSeparator3})
        Me.tsmItem_Category.Name = "tsmItem_Category"
        Me.tsmItem_Category.Size = New System.Drawing.Size(148, 22)
        Me.tsmItem_Category.Text = "#软件分类"
        '
        'tsmItem_AddCategory
        '
        Me.tsmItem_AddCategory.Name = "tsmItem_AddCategory"
        Me.tsmItem_AddCategory.Size = New System.Drawing.Size(160, 22)
        Me.tsmItem_AddCategory.Text = "#添加到新的分类"
        '
        'tsmItem_DeleteSoftware
        '
        Me.tsmItem_DeleteSoftware.Name = "tsmItem_DeleteSoftware"
        Me.tsmItem_DeleteSoftware.Size = New System.Drawing.Size(160, 22)
        Me.tsmItem_DeleteSoftware.Text = "#从此分类中移除"
        '
        'tsmItem_DeleteCategory
        '
        Me.tsmItem_DeleteCategory.Name = "tsmItem_DeleteCategory"
        Me.tsmItem_DeleteCategory.Size = New System.Drawing.Size(160, 22)
        Me.tsmItem_DeleteCategory.Text = "#删除此分类"
        '
        'tsmItem_Manage
        '
        Me.tsmItem_Manage.Name = "tsmItem_Manage"
        Me.tsmItem_Manage.Size = New System.Drawing.Size(160, 22)
        Me.tsmItem_Manage.Text = "#分类管理"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(157, 6)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(145, 6)
        '
        'tsmItem_Info
        '
        Me.tsmItem_Info.Name = "tsmItem_Info"
        Me.tsmItem_Info.Size = New System.Drawing.Size(148, 22)
        Me.tsmItem_Info.Text = "#详细资料"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lvw_History, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.tvwFolders, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.NdPanel1, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlToolbar, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 61.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(641, 509)
        Me.TableLayoutPanel1.TabIndex = 126
        '
        'tvwFolders
        '
        Me.tvwFolders.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvwFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwFolders.Location = New System.Drawing.Point(0, 28)
        Me.tvwFolders.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.tvwFolders.Name = "tvwFolders"
        Me.tvwFolders.Size = New System.Drawing.Size(1, 396)
        Me.tvwFolders.TabIndex = 0
        '
        'NdPanel1
        '
        Me.NdPanel1.Controls.Add(Me.btn_Info)
        Me.NdPanel1.Controls.Add(Me.lbl_Description)
        Me.NdPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NdPanel1.Location = New System.Drawing.Point(0, 448)
        Me.NdPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.NdPanel1.Name = "NdPanel1"
        Me.NdPanel1.ndBackgroundImage = Nothing
        Me.NdPanel1.ndSplit = "1,5,1,1"
        Me.NdPanel1.Size = New System.Drawing.Size(641, 61)
        Me.NdPanel1.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.Stretch
        Me.NdPanel1.TabIndex = 123
        '
        'btn_Info
        '
        Me.btn_Info.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Info.BackColor = System.Drawing.Color.Transparent
        Me.btn_Info.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Info.Location = New System.Drawing.Point(553, 27)
        Me.btn_Info.Name = "btn_Info"
        Me.btn_Info.ndAutoSize = True
        Me.btn_Info.ndIconHoldPlace = True
        Me.btn_Info.ndIconImage = Nothing
        Me.btn_Info.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_Info.ndIconMore = False
        Me.btn_Info.ndImageMouseDown = Nothing
        Me.btn_Info.ndImageMouseHover = Nothing
        Me.btn_Info.ndImageMouseLeave = Nothing
        Me.btn_Info.ndShowToolTipOnButton = False
        Me.btn_Info.ndSplit = "3,3,3,3"
        Me.btn_Info.ndText = "#详细资料"
        Me.btn_Info.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_Info.ndTextColor = System.Drawing.Color.Black
        Me.btn_Info.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Info.ndToolTip = ""
        Me.btn_Info.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_Info.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Info.Size = New System.Drawing.Size(76, 22)
        Me.btn_Info.TabIndex = 31
        Me.btn_Info.TabStop = False
        '
        'lbl_Description
        '
        Me.lbl_Description.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Description.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Description.ForeColor = System.Drawing.Color.White
        Me.lbl_Description.Location = New System.Drawing.Point(10, 7)
        Me.lbl_Description.Name = "lbl_Description"
        Me.lbl_Description.ndAutoSize = False
        Me.lbl_Description.ndHideImage = False
        Me.lbl_Description.ndIconImage = Nothing
        Me.lbl_Description.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_Description.ndShadow = False
        Me.lbl_Description.Size = New System.Drawing.Size(537, 48)
        Me.lbl_Description.TabIndex = 32
        '
        'pnlToolbar
        '
        Me.pnlToolbar.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.SetColumnSpan(Me.pnlToolbar, 2)
        Me.pnlToolbar.Controls.Add(Me.btn_Manage)
        Me.pnlToolbar.Controls.Add(Me.btnSelectNone)
        Me.pnlToolbar.Controls.Add(Me.btnReSelect)
        Me.pnlToolbar.Controls.Add(Me.btnSelectAll)
        Me.pnlToolbar.Controls.Add(Me.btn_Filter)
        Me.pnlToolbar.Controls.Add(Me.btn_Delete)
        Me.pnlToolbar.Controls.Add(Me.btn_Start)
        Me.pnlToolbar.Controls.Add(Me.btn_Install)
        Me.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlToolbar.Location = New System.Drawing.Point(0, 0)
        Me.pnlToolbar.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.pnlToolbar.Name = "pnlToolbar"
        Me.pnlToolbar.Size = New System.Drawing.Size(641, 27)
        Me.pnlToolbar.TabIndex = 3
        '
        'btn_Manage
        '
        Me.btn_Manage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Manage.BackColor = System.Drawing.Color.Transparent
        Me.btn_Manage.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Manage.Location = New System.Drawing.Point(469, 2)
        Me.btn_Manage.Name = "btn_Manage"
        Me.btn_Manage.ndAutoSize = False
        Me.btn_Manage.ndIconHoldPlace = True
        Me.btn_Manage.ndIconImage = Nothing
        Me.btn_Manage.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Manage.ndIconMore = False
        Me.btn_Manage.ndImageMouseDown = Nothing
        Me.btn_Manage.ndImageMouseHover = Nothing
        Me.btn_Manage.ndImageMouseLeave = Nothing
        Me.btn_Manage.ndShowToolTipOnButton = False
        Me.btn_Manage.ndSplit = "3,3,3,3"
        Me.btn_Manage.ndText = "#分类管理"
        Me.btn_Manage.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Manage.ndTextColor = System.Drawing.Color.Black
        Me.btn_Manage.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Manage.ndToolTip = ""
        Me.btn_Manage.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_Manage.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Manage.Size = New System.Drawing.Size(83, 22)
        Me.btn_Manage.TabIndex = 114
        Me.btn_Manage.TabStop = False
        '
        'btnSelectNone
        '
        Me.btnSelectNone.BackColor = System.Drawing.Color.Transparent
        Me.btnSelectNone.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSelectNone.InitialImage = Nothing
        Me.btnSelectNone.Location = New System.Drawing.Point(329, 2)
        Me.btnSelectNone.Name = "btnSelectNone"
        Me.btnSelectNone.ndAutoSize = False
        Me.btnSelectNone.ndIconHoldPlace = True
        Me.btnSelectNone.ndIconImage = Nothing
        Me.btnSelectNone.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectNone.ndIconMore = False
        Me.btnSelectNone.ndImageMouseDown = Nothing
        Me.btnSelectNone.ndImageMouseHover = Nothing
        Me.btnSelectNone.ndImageMouseLeave = Nothing
        Me.btnSelectNone.ndShowToolTipOnButton = False
        Me.btnSelectNone.ndSplit = "19,15,19,15"
        Me.btnSelectNone.ndText = "#不选"
        Me.btnSelectNone.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectNone.ndTextColor = System.Drawing.Color.Black
        Me.btnSelectNone.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSelectNone.ndToolTip = ""
        Me.btnSelectNone.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnSelectNone.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnSelectNone.Size = New System.Drawing.Size(65, 22)
        Me.btnSelectNone.TabIndex = 112
        Me.btnSelectNone.TabStop = False
        '
        'btnReSelect
        '
        Me.btnReSelect.BackColor = System.Drawing.Color.Transparent
        Me.btnReSelect.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnReSelect.Location = New System.Drawing.Point(394, 2)
        Me.btnReSelect.Name = "btnReSelect"
        Me.btnReSelect.ndAutoSize = False
        Me.btnReSelect.ndIconHoldPlace = True
        Me.btnReSelect.ndIconImage = Nothing
        Me.btnReSelect.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnReSelect.ndIconMore = False
        Me.btnReSelect.ndImageMouseDown = Nothing
        Me.btnReSelect.ndImageMouseHover = Nothing
        Me.btnReSelect.ndImageMouseLeave = Nothing
        Me.btnReSelect.ndShowToolTipOnButton = False
        Me.btnReSelect.ndSplit = "19,15,19,15"
        Me.btnReSelect.ndText = "#反选"
        Me.btnReSelect.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnReSelect.ndTextColor = System.Drawing.Color.Black
        Me.btnReSelect.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnReSelect.ndToolTip = ""
        Me.btnReSelect.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnReSelect.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnReSelect.Size = New System.Drawing.Size(65, 22)
        Me.btnReSelect.TabIndex = 113
        Me.btnReSelect.TabStop = False
        '
        'btnSelectAll
        '
        Me.btnSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.btnSelectAll.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSelectAll.InitialImage = Nothing
        Me.btnSelectAll.Location = New System.Drawing.Point(264, 2)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.ndAutoSize = False
        Me.btnSelectAll.ndIconHoldPlace = True
        Me.btnSelectAll.ndIconImage = Nothing
        Me.btnSelectAll.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectAll.ndIconMore = False
        Me.btnSelectAll.ndImageMouseDown = Nothing
        Me.btnSelectAll.ndImageMouseHover = Nothing
        Me.btnSelectAll.ndImageMouseLeave = Nothing
        Me.btnSelectAll.ndShowToolTipOnButton = False
        Me.btnSelectAll.ndSplit = "19,15,19,15"
        Me.btnSelectAll.ndText = "#全选"
        Me.btnSelectAll.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectAll.ndTextColor = System.Drawing.Color.Black
        Me.btnSelectAll.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSelectAll.ndToolTip = ""
        Me.btnSelectAll.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnSelectAll.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnSelectAll.Size = New System.Drawing.Size(65, 22)
        Me.btnSelectAll.TabIndex = 111
        Me.btnSelectAll.TabStop = False
        '
        'btn_Filter
        '
        Me.btn_Filter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Filter.BackColor = System.Drawing.Color.Transparent
        Me.btn_Filter.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Filter.Location = New System.Drawing.Point(552, 2)
        Me.btn_Filter.Name = "btn_Filter"
        Me.btn_Filter.ndAutoSize = False
        Me.btn_Filter.ndIconHoldPlace = True
        Me.btn_Filter.ndIconImage = Nothing
        Me.btn_Filter.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Filter.ndIconMore = False
        Me.btn_Filter.ndImageMouseDown = Nothing
        Me.btn_Filter.ndImageMouseHover = Nothing
        Me.btn_Filter.ndImageMouseLeave = Nothing
        Me.btn_Filter.ndShowToolTipOnButton = False
        Me.btn_Filter.ndSplit = "3,3,3,3"
        Me.btn_Filter.ndText = "#软件过滤"
        Me.btn_Filter.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Filter.ndTextColor = System.Drawing.Color.Black
        Me.btn_Filter.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Filter.ndToolTip = ""
        Me.btn_Filter.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_Filter.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Filter.Size = New System.Drawing.Size(83, 22)
        Me.btn_Filter.TabIndex = 110
        Me.btn_Filter.TabStop = False
        '
        'btn_Delete
        '
        Me.btn_Delete.BackColor = System.Drawing.Color.Transparent
        Me.btn_Delete.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Delete.Location = New System.Drawing.Point(199, 2)
        Me.btn_Delete.Name = "btn_Delete"
        Me.btn_Delete.ndAutoSize = False
        Me.btn_Delete.ndIconHoldPlace = True
        Me.btn_Delete.ndIconImage = Nothing
        Me.btn_Delete.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Delete.ndIconMore = False
        Me.btn_Delete.ndImageMouseDown = Nothing
        Me.btn_Delete.ndImageMouseHover = Nothing
        Me.btn_Delete.ndImageMouseLeave = Nothing
        Me.btn_Delete.ndShowToolTipOnButton = False
        Me.btn_Delete.ndSplit = "3,3,3,3"
        Me.btn_Delete.ndText = "#删除"
        Me.btn_Delete.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Delete.ndTextColor = System.Drawing.Color.Black
        Me.btn_Delete.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Delete.ndToolTip = ""
        Me.btn_Delete.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_Delete.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Delete.Size = New System.Drawing.Size(65, 22)
        Me.btn_Delete.TabIndex = 15
        Me.btn_Delete.TabStop = False
        '
        'btn_Start
        '
        Me.btn_Start.BackColor = System.Drawing.Color.Transparent
        Me.btn_Start.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Start.Location = New System.Drawing.Point(116, 2)
        Me.btn_Start.Name = "btn_Start"
        Me.btn_Start.ndAutoSize = False
        Me.btn_Start.ndIconHoldPlace = True
        Me.btn_Start.ndIconImage = Nothing
        Me.btn_Start.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Start.ndIconMore = False
        Me.btn_Start.ndImageMouseDown = Nothing
        Me.btn_Start.ndImageMouseHover = Nothing
        Me.btn_Start.ndImageMouseLeave = Nothing
        Me.btn_Start.ndShowToolTipOnButton = False
        Me.btn_Start.ndSplit = "3,3,3,3"
        Me.btn_Start.ndText = "#重新下载"
        Me.btn_Start.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Start.ndTextColor = System.Drawing.Color.Black
        Me.btn_Start.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Start.ndToolTip = ""
        Me.btn_Start.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_Start.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Start.Size = New System.Drawing.Size(83, 22)
        Me.btn_Start.TabIndex = 15
        Me.btn_Start.TabStop = False
        '
        'btn_Install
        '
        Me.btn_Install.BackColor = System.Drawing.Color.Transparent
        Me.btn_Install.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Install.Location = New System.Drawing.Point(5, 2)
        Me.btn_Install.Name = "btn_Install"
        Me.btn_Install.ndAutoSize = False
        Me.btn_Install.ndIconHoldPlace = True
        Me.btn_Install.ndIconImage = Nothing
        Me.btn_Install.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Install.ndIconMore = False
        Me.btn_Install.ndImageMouseDown = Nothing
        Me.btn_Install.ndImageMouseHover = Nothing
        Me.btn_Install.ndImageMouseLeave = Nothing
        Me.btn_Install.ndShowToolTipOnButton = False
        Me.btn_Install.ndSplit = "3,3,3,3"
        Me.btn_Install.ndText = "#安装选中的项"
        Me.btn_Install.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Install.ndTextColor = System.Drawing.Color.Black
        Me.btn_Install.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Install.ndToolTip = ""
        Me.btn_Install.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_Install.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Install.Size = New System.Drawing.Size(111, 22)
        Me.btn_Install.TabIndex = 107
        Me.btn_Install.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Info
        Me.Panel1.Controls.Add(Me.lbl_State)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 425)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(641, 23)
        Me.Panel1.TabIndex = 124
        '
        'lbl_State
        '
        Me.lbl_State.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_State.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lbl_State.Location = New System.Drawing.Point(0, 0)
        Me.lbl_State.Name = "lbl_State"
        Me.lbl_State.ndAutoSize = False
        Me.lbl_State.ndHideImage = False
        Me.lbl_State.ndIconImage = Nothing
        Me.lbl_State.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_State.ndShadow = False
        Me.lbl_State.Size = New System.Drawing.Size(641, 23)
        Me.lbl_State.TabIndex = 0
        Me.lbl_State.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mnu_Filter
        '
        Me.mnu_Filter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmItem_Version, Me.tsmItem_UnInstall, Me.tsmItem_LastVersion})
        Me.mnu_Filter.Name = "ContextMenuStrip"
        Me.mnu_Filter.Size = New System.Drawing.Size(233, 70)
        '
        'tsmItem_Version
        '
        Me.tsmItem_Version.Name = "tsmItem_Version"
        Me.tsmItem_Version.Size = New System.Drawing.Size(232, 22)
        Me.tsmItem_Version.Text = "#仅显示符合iPhone版本的软件"
        '
        'tsmItem_UnInstall
        '
        Me.tsmItem_UnInstall.Name = "tsmItem_UnInstall"
        Me.tsmItem_UnInstall.Size = New System.Drawing.Size(232, 22)
        Me.tsmItem_UnInstall.Text = "#仅显示未安装过的软件"
        '
        'tsmItem_LastVersion
        '
        Me.tsmItem_LastVersion.Name = "tsmItem_LastVersion"
        Me.tsmItem_LastVersion.Size = New System.Drawing.Size(232, 22)
        Me.tsmItem_LastVersion.Text = "#仅显示最新版本的软件"
        '
        'DownloadHistoryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.ClientSize = New System.Drawing.Size(641, 509)
        Me.CloseBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DownloadHistoryForm"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnu_Category.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.NdPanel1.ResumeLayout(False)
        CType(Me.btn_Info, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlToolbar.ResumeLayout(False)
        CType(Me.btn_Manage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSelectNone, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnReSelect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSelectAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Filter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Delete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Start, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Install, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.mnu_Filter.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvw_History As System.Windows.Forms.ListView
    Friend WithEvents btn_Delete As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_Start As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_Install As PriviZo.Windows.Controls.ndButton
    Friend WithEvents NdPanel1 As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tvwFolders As System.Windows.Forms.TreeView
    Friend WithEvents pnlToolbar As System.Windows.Forms.Panel
    Friend WithEvents lbl_Description As PriviZo.Windows.Controls.ndLabel
    Friend WithEvents btn_Info As PriviZo.Windows.Controls.ndButton
    Friend WithEvents mnu_Filter As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmItem_Version As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItem_UnInstall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItem_LastVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbl_State As PriviZo.Windows.Controls.ndLabel
    Friend WithEvents btn_Filter As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btnSelectAll As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btnSelectNone As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btnReSelect As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_Manage As PriviZo.Windows.Controls.ndButton
    Friend WithEvents mnu_Category As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmItem_Install As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItem_ReDownload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItem_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmItem_Category As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItem_AddCategory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItem_DeleteSoftware As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItem_DeleteCategory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmItem_Manage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmItem_Info As System.Windows.Forms.ToolStripMenuItem
End Class
