Imports selmevio.ndWin32
Imports PriviZo.Windows.Controls

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SendSMSForm
    Inherits GuiBaseForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SendSMSForm))
        Me.txt_History = New System.Windows.Forms.RichTextBox
        Me.btn_Exit = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.TableLayoutPanelP = New System.Windows.Forms.TableLayoutPanel
        Me.NdPanel2 = New PriviZo.Windows.Controls.ndPanel
        Me.PnlContactType = New PriviZo.Windows.Controls.ndPanel
        Me.CoboContactType = New System.Windows.Forms.ComboBox
        Me.lblContactType = New System.Windows.Forms.Label
        Me.NdPanelAdd = New PriviZo.Windows.Controls.ndPanel(Me.components)
        Me.PictureBoxAdd = New System.Windows.Forms.PictureBox
        Me.txt_Add = New System.Windows.Forms.TextBox
        Me.ndPanel = New PriviZo.Windows.Controls.ndPanel(Me.components)
        Me.btnTipClose = New PriviZo.Windows.Controls.ndButton
        Me.LabelInfo = New System.Windows.Forms.Label
        Me.NdPanelSearch = New PriviZo.Windows.Controls.ndPanel(Me.components)
        Me.PictureBoxSearch = New System.Windows.Forms.PictureBox
        Me.txt_Search = New System.Windows.Forms.TextBox
        Me.lvwList = New System.Windows.Forms.ListView
        Me.lvwSelect = New System.Windows.Forms.ListView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.NdPanel4 = New PriviZo.Windows.Controls.ndPanel
        Me.btnSelectAll = New PriviZo.Windows.Controls.ndButton
        Me.LabelContact = New System.Windows.Forms.Label
        Me.NdPanel3 = New PriviZo.Windows.Controls.ndPanel
        Me.btnSelectNone = New PriviZo.Windows.Controls.ndButton
        Me.LabelSendTo = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.txt_SMS = New PriviZo.Windows.Controls.ndTextc
        Me.NdPanel1 = New PriviZo.Windows.Controls.ndPanel
        Me.btn_send = New PriviZo.Windows.Controls.ndButton
        Me.btnClear = New PriviZo.Windows.Controls.ndButton
        Me.LabelContentLenght = New System.Windows.Forms.Label
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.btnSend = New selmevio.ndWin32.ndPictureButton(Me.components)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Exit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanelP.SuspendLayout()
        Me.NdPanel2.SuspendLayout()
        Me.PnlContactType.SuspendLayout()
        Me.NdPanelAdd.SuspendLayout()
        CType(Me.PictureBoxAdd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ndPanel.SuspendLayout()
        CType(Me.btnTipClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NdPanelSearch.SuspendLayout()
        CType(Me.PictureBoxSearch, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NdPanel4.SuspendLayout()
        CType(Me.btnSelectAll, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NdPanel3.SuspendLayout()
        CType(Me.btnSelectNone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.NdPanel1.SuspendLayout()
        CType(Me.btn_send, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnClear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnSend, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(607, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(21, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(586, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(21, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(565, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(21, 21)
        '
        'txt_History
        '
        Me.txt_History.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txt_History.BackColor = System.Drawing.Color.White
        Me.txt_History.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_History.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.txt_History.Location = New System.Drawing.Point(1, 1)
        Me.txt_History.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.txt_History.Name = "txt_History"
        Me.txt_History.ReadOnly = True
        Me.txt_History.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.txt_History.Size = New System.Drawing.Size(402, 214)
        Me.txt_History.TabIndex = 2
        Me.txt_History.TabStop = False
        Me.txt_History.Text = ""
        '
        'btn_Exit
        '
        Me.btn_Exit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Exit.BackColor = System.Drawing.Color.Transparent
        Me.btn_Exit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Exit.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Exit.Image = Nothing
        Me.btn_Exit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btn_Exit.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Exit.LabelText = "#关闭"
        Me.btn_Exit.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_Exit.LabelTextColor = System.Drawing.Color.White
        Me.btn_Exit.Location = New System.Drawing.Point(544, 424)
        Me.btn_Exit.MouseDownImage = Nothing
        Me.btn_Exit.MouseHoverImage = Nothing
        Me.btn_Exit.MouseLeaveImage = Nothing
        Me.btn_Exit.Name = "btn_Exit"
        Me.btn_Exit.ndAutoSize = False
        Me.btn_Exit.ndGuiPositionData = "20,9,20,9"
        Me.btn_Exit.Size = New System.Drawing.Size(73, 26)
        Me.btn_Exit.TabIndex = 94
        Me.btn_Exit.TabStop = False
        '
        'TableLayoutPanelP
        '
        Me.TableLayoutPanelP.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.TableLayoutPanelP.ColumnCount = 2
        Me.TableLayoutPanelP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 67.16418!))
        Me.TableLayoutPanelP.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 32.83582!))
        Me.TableLayoutPanelP.Controls.Add(Me.NdPanel2, 1, 0)
        Me.TableLayoutPanelP.Controls.Add(Me.TableLayoutPanel1, 0, 0)
        Me.TableLayoutPanelP.Location = New System.Drawing.Point(18, 58)
        Me.TableLayoutPanelP.Name = "TableLayoutPanelP"
        Me.TableLayoutPanelP.RowCount = 1
        Me.TableLayoutPanelP.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanelP.Size = New System.Drawing.Size(603, 352)
        Me.TableLayoutPanelP.TabIndex = 95
        '
        'NdPanel2
        '
        Me.NdPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.NdPanel2.BackColor = System.Drawing.Color.White
        Me.NdPanel2.Controls.Add(Me.PnlContactType)
        Me.NdPanel2.Controls.Add(Me.NdPanelAdd)
        Me.NdPanel2.Controls.Add(Me.ndPanel)
        Me.NdPanel2.Controls.Add(Me.NdPanelSearch)
        Me.NdPanel2.Controls.Add(Me.lvwList)
        Me.NdPanel2.Controls.Add(Me.lvwSelect)
        Me.NdPanel2.Controls.Add(Me.NdPanel4)
        Me.NdPanel2.Controls.Add(Me.NdPanel3)
        Me.NdPanel2.Location = New System.Drawing.Point(404, 1)
        Me.NdPanel2.Margin = New System.Windows.Forms.Padding(0, 1, 1, 1)
        Me.NdPanel2.Name = "NdPanel2"
        Me.NdPanel2.ndBackgroundImage = Nothing
        Me.NdPanel2.ndSplit = "0,0,0,0"
        Me.NdPanel2.Size = New System.Drawing.Size(198, 350)
        Me.NdPanel2.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.ndStatic
        Me.NdPanel2.TabIndex = 0
        '
        'PnlContactType
        '
        Me.PnlContactType.Controls.Add(Me.CoboContactType)
        Me.PnlContactType.Controls.Add(Me.lblContactType)
        Me.PnlContactType.Location = New System.Drawing.Point(0, 326)
        Me.PnlContactType.Name = "PnlContactType"
        Me.PnlContactType.ndBackgroundImage = Nothing
        Me.PnlContactType.ndSplit = "0,0,0,0"
        Me.PnlContactType.Size = New System.Drawing.Size(198, 23)
        Me.PnlContactType.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.ndStatic
        Me.PnlContactType.TabIndex = 99
        '
        'CoboContactType
        '
        Me.CoboContactType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.CoboContactType.FormattingEnabled = True
        Me.CoboContactType.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.CoboContactType.Location = New System.Drawing.Point(74, 3)
        Me.CoboContactType.Name = "CoboContactType"
        Me.CoboContactType.Size = New System.Drawing.Size(124, 20)
        Me.CoboContactType.TabIndex = 3
        Me.CoboContactType.TabStop = False
        '
        'lblContactType
        '
        Me.lblContactType.AutoSize = True
        Me.lblContactType.Location = New System.Drawing.Point(2, 4)
        Me.lblContactType.Name = "lblContactType"
        Me.lblContactType.Size = New System.Drawing.Size(71, 12)
        Me.lblContactType.TabIndex = 0
        Me.lblContactType.Text = "#联系人类别"
        '
        'NdPanelAdd
        '
        Me.NdPanelAdd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NdPanelAdd.BackColor = System.Drawing.Color.Transparent
        Me.NdPanelAdd.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.NdPanelAdd.Controls.Add(Me.PictureBoxAdd)
        Me.NdPanelAdd.Controls.Add(Me.txt_Add)
        Me.NdPanelAdd.Location = New System.Drawing.Point(0, 112)
        Me.NdPanelAdd.Margin = New System.Windows.Forms.Padding(0)
        Me.NdPanelAdd.Name = "NdPanelAdd"
        Me.NdPanelAdd.ndBackgroundImage = Nothing
        Me.NdPanelAdd.ndGuiPositionData = "30,0,30,0"
        Me.NdPanelAdd.Size = New System.Drawing.Size(198, 16)
        Me.NdPanelAdd.TabIndex = 96
        '
        'PictureBoxAdd
        '
        Me.PictureBoxAdd.Location = New System.Drawing.Point(2, 0)
        Me.PictureBoxAdd.Name = "PictureBoxAdd"
        Me.PictureBoxAdd.Size = New System.Drawing.Size(16, 16)
        Me.PictureBoxAdd.TabIndex = 96
        Me.PictureBoxAdd.TabStop = False
        '
        'txt_Add
        '
        Me.txt_Add.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_Add.BackColor = System.Drawing.Color.White
        Me.txt_Add.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_Add.ForeColor = System.Drawing.Color.Black
        Me.txt_Add.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.txt_Add.Location = New System.Drawing.Point(25, 1)
        Me.txt_Add.MaxLength = 20
        Me.txt_Add.Name = "txt_Add"
        Me.txt_Add.Size = New System.Drawing.Size(169, 14)
        Me.txt_Add.TabIndex = 1
        Me.txt_Add.Tag = "add"
        '
        'ndPanel
        '
        Me.ndPanel.BackColor = System.Drawing.SystemColors.Info
        Me.ndPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ndPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ndPanel.Controls.Add(Me.btnTipClose)
        Me.ndPanel.Controls.Add(Me.LabelInfo)
        Me.ndPanel.Location = New System.Drawing.Point(-1, 90)
        Me.ndPanel.Name = "ndPanel"
        Me.ndPanel.ndBackgroundImage = Nothing
        Me.ndPanel.ndGuiPositionData = "0,0,0,0"
        Me.ndPanel.Size = New System.Drawing.Size(200, 23)
        Me.ndPanel.TabIndex = 98
        Me.ndPanel.Visible = False
        '
        'btnTipClose
        '
        Me.btnTipClose.BackColor = System.Drawing.Color.Transparent
        Me.btnTipClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnTipClose.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnTipClose.Location = New System.Drawing.Point(179, 2)
        Me.btnTipClose.Name = "btnTipClose"
        Me.btnTipClose.ndAutoSize = False
        Me.btnTipClose.ndIconHoldPlace = True
        Me.btnTipClose.ndIconImage = Nothing
        Me.btnTipClose.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTipClose.ndIconMore = False
        Me.btnTipClose.ndImageMouseDown = Nothing
        Me.btnTipClose.ndImageMouseHover = Nothing
        Me.btnTipClose.ndImageMouseLeave = Nothing
        Me.btnTipClose.ndShowToolTipOnButton = False
        Me.btnTipClose.ndSplit = "0,0,0,0"
        Me.btnTipClose.ndText = ""
        Me.btnTipClose.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnTipClose.ndTextColor = System.Drawing.Color.Black
        Me.btnTipClose.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnTipClose.ndToolTip = ""
        Me.btnTipClose.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnTipClose.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnTipClose.Size = New System.Drawing.Size(16, 16)
        Me.btnTipClose.TabIndex = 98
        Me.btnTipClose.TabStop = False
        '
        'LabelInfo
        '
        Me.LabelInfo.BackColor = System.Drawing.Color.Transparent
        Me.LabelInfo.Location = New System.Drawing.Point(5, 3)
        Me.LabelInfo.Name = "LabelInfo"
        Me.LabelInfo.Size = New System.Drawing.Size(173, 15)
        Me.LabelInfo.TabIndex = 96
        Me.LabelInfo.Text = "#""双击""可移除参与者"
        Me.LabelInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NdPanelSearch
        '
        Me.NdPanelSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.NdPanelSearch.BackColor = System.Drawing.Color.Transparent
        Me.NdPanelSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.NdPanelSearch.Controls.Add(Me.PictureBoxSearch)
        Me.NdPanelSearch.Controls.Add(Me.txt_Search)
        Me.NdPanelSearch.Location = New System.Drawing.Point(2, 309)
        Me.NdPanelSearch.Margin = New System.Windows.Forms.Padding(0)
        Me.NdPanelSearch.Name = "NdPanelSearch"
        Me.NdPanelSearch.ndBackgroundImage = Nothing
        Me.NdPanelSearch.ndGuiPositionData = "30,0,30,0"
        Me.NdPanelSearch.Size = New System.Drawing.Size(198, 16)
        Me.NdPanelSearch.TabIndex = 96
        '
        'PictureBoxSearch
        '
        Me.PictureBoxSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBoxSearch.Location = New System.Drawing.Point(2, 0)
        Me.PictureBoxSearch.Name = "PictureBoxSearch"
        Me.PictureBoxSearch.Size = New System.Drawing.Size(16, 16)
        Me.PictureBoxSearch.TabIndex = 96
        Me.PictureBoxSearch.TabStop = False
        '
        'txt_Search
        '
        Me.txt_Search.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_Search.BackColor = System.Drawing.Color.White
        Me.txt_Search.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_Search.ForeColor = System.Drawing.Color.Black
        Me.txt_Search.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.txt_Search.Location = New System.Drawing.Point(25, 1)
        Me.txt_Search.MaxLength = 20
        Me.txt_Search.Name = "txt_Search"
        Me.txt_Search.Size = New System.Drawing.Size(173, 14)
        Me.txt_Search.TabIndex = 10
        Me.txt_Search.TabStop = False
        Me.txt_Search.Tag = "search"
        '
        'lvwList
        '
        Me.lvwList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvwList.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lvwList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwList.CheckBoxes = True
        Me.lvwList.FullRowSelect = True
        Me.lvwList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwList.HideSelection = False
        Me.lvwList.Location = New System.Drawing.Point(0, 151)
        Me.lvwList.MultiSelect = False
        Me.lvwList.Name = "lvwList"
        Me.lvwList.Size = New System.Drawing.Size(199, 156)
        Me.lvwList.TabIndex = 97
        Me.lvwList.TabStop = False
        Me.lvwList.UseCompatibleStateImageBehavior = False
        Me.lvwList.View = System.Windows.Forms.View.Details
        '
        'lvwSelect
        '
        Me.lvwSelect.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwSelect.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lvwSelect.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwSelect.FullRowSelect = True
        Me.lvwSelect.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwSelect.Location = New System.Drawing.Point(0, 22)
        Me.lvwSelect.MultiSelect = False
        Me.lvwSelect.Name = "lvwSelect"
        Me.lvwSelect.Size = New System.Drawing.Size(198, 88)
        Me.lvwSelect.SmallImageList = Me.ImageList1
        Me.lvwSelect.TabIndex = 97
        Me.lvwSelect.TabStop = False
        Me.lvwSelect.UseCompatibleStateImageBehavior = False
        Me.lvwSelect.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "contact")
        Me.ImageList1.Images.SetKeyName(1, "emoticon")
        '
        'NdPanel4
        '
        Me.NdPanel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NdPanel4.BackColor = System.Drawing.Color.White
        Me.NdPanel4.Controls.Add(Me.btnSelectAll)
        Me.NdPanel4.Controls.Add(Me.LabelContact)
        Me.NdPanel4.Location = New System.Drawing.Point(0, 128)
        Me.NdPanel4.Margin = New System.Windows.Forms.Padding(0)
        Me.NdPanel4.Name = "NdPanel4"
        Me.NdPanel4.ndBackgroundImage = Nothing
        Me.NdPanel4.ndSplit = "0,0,0,0"
        Me.NdPanel4.Size = New System.Drawing.Size(198, 23)
        Me.NdPanel4.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.ndStatic
        Me.NdPanel4.TabIndex = 96
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.BackColor = System.Drawing.Color.Transparent
        Me.btnSelectAll.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSelectAll.Location = New System.Drawing.Point(131, 0)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.ndAutoSize = False
        Me.btnSelectAll.ndIconHoldPlace = True
        Me.btnSelectAll.ndIconImage = Nothing
        Me.btnSelectAll.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectAll.ndIconMore = False
        Me.btnSelectAll.ndImageMouseDown = Nothing
        Me.btnSelectAll.ndImageMouseHover = CType(resources.GetObject("btnSelectAll.ndImageMouseHover"), System.Drawing.Image)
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
        Me.btnSelectAll.Size = New System.Drawing.Size(67, 23)
        Me.btnSelectAll.TabIndex = 96
        Me.btnSelectAll.TabStop = False
        '
        'LabelContact
        '
        Me.LabelContact.AutoSize = True
        Me.LabelContact.BackColor = System.Drawing.Color.Transparent
        Me.LabelContact.Location = New System.Drawing.Point(6, 6)
        Me.LabelContact.Name = "LabelContact"
        Me.LabelContact.Size = New System.Drawing.Size(47, 12)
        Me.LabelContact.TabIndex = 0
        Me.LabelContact.Text = "#联系人"
        '
        'NdPanel3
        '
        Me.NdPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NdPanel3.BackColor = System.Drawing.Color.White
        Me.NdPanel3.Controls.Add(Me.btnSelectNone)
        Me.NdPanel3.Controls.Add(Me.LabelSendTo)
        Me.NdPanel3.Location = New System.Drawing.Point(0, -1)
        Me.NdPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.NdPanel3.Name = "NdPanel3"
        Me.NdPanel3.ndBackgroundImage = Nothing
        Me.NdPanel3.ndSplit = "0,0,0,0"
        Me.NdPanel3.Size = New System.Drawing.Size(198, 23)
        Me.NdPanel3.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.ndStatic
        Me.NdPanel3.TabIndex = 96
        '
        'btnSelectNone
        '
        Me.btnSelectNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectNone.BackColor = System.Drawing.Color.Transparent
        Me.btnSelectNone.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSelectNone.Location = New System.Drawing.Point(131, 0)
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
        Me.btnSelectNone.ndText = "#清空"
        Me.btnSelectNone.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectNone.ndTextColor = System.Drawing.Color.Black
        Me.btnSelectNone.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnSelectNone.ndToolTip = ""
        Me.btnSelectNone.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnSelectNone.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnSelectNone.Size = New System.Drawing.Size(67, 23)
        Me.btnSelectNone.TabIndex = 97
        Me.btnSelectNone.TabStop = False
        '
        'LabelSendTo
        '
        Me.LabelSendTo.AutoSize = True
        Me.LabelSendTo.BackColor = System.Drawing.Color.Transparent
        Me.LabelSendTo.Location = New System.Drawing.Point(6, 6)
        Me.LabelSendTo.Name = "LabelSendTo"
        Me.LabelSendTo.Size = New System.Drawing.Size(47, 12)
        Me.LabelSendTo.TabIndex = 0
        Me.LabelSendTo.Text = "#参与者"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.txt_SMS, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.NdPanel1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.txt_History, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 215.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(404, 352)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'txt_SMS
        '
        Me.txt_SMS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txt_SMS.AutoScroll = True
        Me.txt_SMS.BackColor = System.Drawing.Color.White
        Me.txt_SMS.BorderStyle = PriviZo.Windows.Controls.ndTextBase.ndBorderStyle.None
        Me.txt_SMS.ForeColor = System.Drawing.Color.Blue
        Me.txt_SMS.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.txt_SMS.Location = New System.Drawing.Point(0, 238)
        Me.txt_SMS.Margin = New System.Windows.Forms.Padding(0)
        Me.txt_SMS.Multiline = True
        Me.txt_SMS.Name = "txt_SMS"
        Me.txt_SMS.ndAutoTab = PriviZo.Windows.Controls.ndTextc.AutoTabType.ndAutoMixed
        Me.txt_SMS.ndBRColor1 = System.Drawing.SystemColors.ActiveCaption
        Me.txt_SMS.ndButtonImg1 = Nothing
        Me.txt_SMS.ndButtonImg2 = Nothing
        Me.txt_SMS.ndButtonImg3 = Nothing
        Me.txt_SMS.ndMaxLength = 2000
        Me.txt_SMS.ndReadOnly = PriviZo.Windows.Controls.ndTextc.ReadOnlyType.FullReadOnly
        Me.txt_SMS.ndReadOnlyHideButton = True
        Me.txt_SMS.ndSelMark = True
        Me.txt_SMS.ndTextBind = ""
        Me.txt_SMS.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_SMS.Size = New System.Drawing.Size(404, 114)
        Me.txt_SMS.TabIndex = 0
        Me.txt_SMS.Tag = Nothing
        Me.txt_SMS.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        '
        'NdPanel1
        '
        Me.NdPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NdPanel1.BackColor = System.Drawing.Color.White
        Me.NdPanel1.Controls.Add(Me.btn_send)
        Me.NdPanel1.Controls.Add(Me.btnClear)
        Me.NdPanel1.Controls.Add(Me.LabelContentLenght)
        Me.NdPanel1.Location = New System.Drawing.Point(1, 215)
        Me.NdPanel1.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.NdPanel1.Name = "NdPanel1"
        Me.NdPanel1.ndBackgroundImage = Nothing
        Me.NdPanel1.ndSplit = "0,0,0,0"
        Me.NdPanel1.Size = New System.Drawing.Size(402, 23)
        Me.NdPanel1.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.ndStatic
        Me.NdPanel1.TabIndex = 0
        '
        'btn_send
        '
        Me.btn_send.BackColor = System.Drawing.Color.Transparent
        Me.btn_send.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_send.Location = New System.Drawing.Point(203, 0)
        Me.btn_send.Name = "btn_send"
        Me.btn_send.ndAutoSize = False
        Me.btn_send.ndIconHoldPlace = True
        Me.btn_send.ndIconImage = Nothing
        Me.btn_send.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_send.ndIconMore = False
        Me.btn_send.ndImageMouseDown = CType(resources.GetObject("btn_send.ndImageMouseDown"), System.Drawing.Image)
        Me.btn_send.ndImageMouseHover = CType(resources.GetObject("btn_send.ndImageMouseHover"), System.Drawing.Image)
        Me.btn_send.ndImageMouseLeave = Nothing
        Me.btn_send.ndShowToolTipOnButton = False
        Me.btn_send.ndSplit = "19,15,19,15"
        Me.btn_send.ndText = "#发送短消息"
        Me.btn_send.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_send.ndTextColor = System.Drawing.Color.Black
        Me.btn_send.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_send.ndToolTip = ""
        Me.btn_send.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_send.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_send.Size = New System.Drawing.Size(90, 23)
        Me.btn_send.TabIndex = 97
        Me.btn_send.TabStop = False
        Me.btn_send.Visible = False
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.Enabled = False
        Me.btnClear.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnClear.Location = New System.Drawing.Point(299, 0)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.ndAutoSize = False
        Me.btnClear.ndIconHoldPlace = True
        Me.btnClear.ndIconImage = Nothing
        Me.btnClear.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClear.ndIconMore = False
        Me.btnClear.ndImageMouseDown = CType(resources.GetObject("btnClear.ndImageMouseDown"), System.Drawing.Image)
        Me.btnClear.ndImageMouseHover = CType(resources.GetObject("btnClear.ndImageMouseHover"), System.Drawing.Image)
        Me.btnClear.ndImageMouseLeave = Nothing
        Me.btnClear.ndShowToolTipOnButton = False
        Me.btnClear.ndSplit = "19,15,19,15"
        Me.btnClear.ndText = "#清空聊天记录"
        Me.btnClear.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClear.ndTextColor = System.Drawing.Color.Black
        Me.btnClear.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnClear.ndToolTip = ""
        Me.btnClear.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnClear.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnClear.Size = New System.Drawing.Size(100, 23)
        Me.btnClear.TabIndex = 97
        Me.btnClear.TabStop = False
        '
        'LabelContentLenght
        '
        Me.LabelContentLenght.AutoSize = True
        Me.LabelContentLenght.BackColor = System.Drawing.Color.Transparent
        Me.LabelContentLenght.Location = New System.Drawing.Point(6, 6)
        Me.LabelContentLenght.Name = "LabelContentLenght"
        Me.LabelContentLenght.Size = New System.Drawing.Size(149, 12)
        Me.LabelContentLenght.TabIndex = 0
        Me.LabelContentLenght.Text = "#0 个字符，共 1 条短信。"
        '
        'Timer
        '
        Me.Timer.Interval = 10000
        '
        'btnSend
        '
        Me.btnSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSend.BackColor = System.Drawing.Color.Transparent
        Me.btnSend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSend.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnSend.Image = Nothing
        Me.btnSend.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSend.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnSend.LabelText = "#发送(Ctrl+Enter)"
        Me.btnSend.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSend.LabelTextColor = System.Drawing.Color.White
        Me.btnSend.Location = New System.Drawing.Point(422, 424)
        Me.btnSend.MouseDownImage = Nothing
        Me.btnSend.MouseHoverImage = Nothing
        Me.btnSend.MouseLeaveImage = Nothing
        Me.btnSend.Name = "btnSend"
        Me.btnSend.ndAutoSize = False
        Me.btnSend.ndGuiPositionData = "20,9,20,9"
        Me.btnSend.Size = New System.Drawing.Size(116, 26)
        Me.btnSend.TabIndex = 96
        Me.btnSend.TabStop = False
        '
        'SendSMSForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.ClientSize = New System.Drawing.Size(638, 462)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.TableLayoutPanelP)
        Me.Controls.Add(Me.btn_Exit)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "SendSMSForm"
        Me.ndGuiPositionData = "290,70,39,73"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        Me.Controls.SetChildIndex(Me.btn_Exit, 0)
        Me.Controls.SetChildIndex(Me.TableLayoutPanelP, 0)
        Me.Controls.SetChildIndex(Me.btnSend, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Exit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanelP.ResumeLayout(False)
        Me.NdPanel2.ResumeLayout(False)
        Me.PnlContactType.ResumeLayout(False)
        Me.PnlContactType.PerformLayout()
        Me.NdPanelAdd.ResumeLayout(False)
        Me.NdPanelAdd.PerformLayout()
        CType(Me.PictureBoxAdd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ndPanel.ResumeLayout(False)
        CType(Me.btnTipClose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NdPanelSearch.ResumeLayout(False)
        Me.NdPanelSearch.PerformLayout()
        CType(Me.PictureBoxSearch, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NdPanel4.ResumeLayout(False)
        Me.NdPanel4.PerformLayout()
        CType(Me.btnSelectAll, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NdPanel3.ResumeLayout(False)
        Me.NdPanel3.PerformLayout()
        CType(Me.btnSelectNone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.NdPanel1.ResumeLayout(False)
        Me.NdPanel1.PerformLayout()
        CType(Me.btn_send, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnClear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnSend, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents btn_Exit As selmevio.ndWin32.ndPictureButton
    Public WithEvents txt_History As System.Windows.Forms.RichTextBox
    Friend WithEvents NdPanel1 As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents TableLayoutPanelP As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents NdPanel2 As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents NdPanel3 As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents lvwList As System.Windows.Forms.ListView
    Friend WithEvents NdPanel4 As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents LabelContact As System.Windows.Forms.Label
    Friend WithEvents LabelSendTo As System.Windows.Forms.Label
    Friend WithEvents NdPanelSearch As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents txt_Search As System.Windows.Forms.TextBox
    Friend WithEvents LabelContentLenght As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents btnSelectAll As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btnSelectNone As PriviZo.Windows.Controls.ndButton
    Public WithEvents lvwSelect As System.Windows.Forms.ListView
    Friend WithEvents NdPanelAdd As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents txt_Add As System.Windows.Forms.TextBox
    Friend WithEvents PictureBoxAdd As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxSearch As System.Windows.Forms.PictureBox
    Public WithEvents txt_SMS As ndTextc
    Friend WithEvents btnClear As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_send As PriviZo.Windows.Controls.ndButton
    Friend WithEvents LabelInfo As System.Windows.Forms.Label
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Private WithEvents btnSend As selmevio.ndWin32.ndPictureButton
    Friend WithEvents ndPanel As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents btnTipClose As PriviZo.Windows.Controls.ndButton
    Friend WithEvents PnlContactType As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents CoboContactType As System.Windows.Forms.ComboBox
    Friend WithEvents lblContactType As System.Windows.Forms.Label


End Class
