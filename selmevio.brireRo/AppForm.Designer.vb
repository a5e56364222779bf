Imports PriviZo.SDK.Utility
Imports selmevio.ndWin32

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppForm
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppForm))
        Me.ndSearch = New PriviZo.Windows.Controls.ndSearch()
        Me.ndLayout = New PriviZo.Windows.Controls.ndLayoutContainer()
        Me.tvwList = New PriviZo.Windows.Controls.ndTreeView()
        Me.lbl_info = New System.Windows.Forms.Label()
        Me.prgSingle = New PriviZo.Windows.Controls.ndProgressBar()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnExit = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btn_add = New PriviZo.Windows.Controls.ndButton()
        Me.btn_CheckUpdate = New PriviZo.Windows.Controls.ndButton()
        Me.btnRefresh = New PriviZo.Windows.Controls.ndButton()
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ndLayout.Panel1.SuspendLayout()
        Me.ndLayout.Panel3.SuspendLayout()
        CType(Me.btnExit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_add, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_CheckUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = Nothing
        Me.btn_close.Location = New System.Drawing.Point(993, 0)
        Me.btn_close.MouseDownImage = Nothing
        Me.btn_close.MouseHoverImage = Nothing
        Me.btn_close.MouseLeaveImage = Nothing
        Me.btn_close.Size = New System.Drawing.Size(21, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = Nothing
        Me.btn_maximize.Location = New System.Drawing.Point(972, 0)
        Me.btn_maximize.MouseDownImage = Nothing
        Me.btn_maximize.MouseHoverImage = Nothing
        Me.btn_maximize.MouseLeaveImage = Nothing
        Me.btn_maximize.Size = New System.Drawing.Size(21, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = Nothing
        Me.btn_minimize.Location = New System.Drawing.Point(951, 0)
        Me.btn_minimize.MouseDownImage = Nothing
        Me.btn_minimize.MouseHoverImage = Nothing
        Me.btn_minimize.MouseLeaveImage = Nothing
        Me.btn_minimize.Size = New System.Drawing.Size(21, 21)
        '
        'ndSearch
        '
        Me.ndSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ndSearch.BackColor = System.Drawing.Color.Transparent
        Me.ndSearch.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ndSearch.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.ndSearch.Location = New System.Drawing.Point(826, 54)
        Me.ndSearch.Name = "ndSearch"
        Me.ndSearch.SearchMore = False
        Me.ndSearch.SearchText = ""
        Me.ndSearch.SearchTipText = "Search"
        Me.ndSearch.Size = New System.Drawing.Size(186, 30)
        Me.ndSearch.TabIndex = 12
        Me.ndSearch.Timer = True
        Me.ndSearch.TimerInterval = 0.5R
        '
        'ndLayout
        '
        Me.ndLayout.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ndLayout.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.ndLayout.Button1 = True
        Me.ndLayout.Button1Enabled = True
        Me.ndLayout.Button2 = False
        Me.ndLayout.Button2Enabled = True
        Me.ndLayout.Button3 = False
        Me.ndLayout.Button3Enabled = True
        Me.ndLayout.Button4 = False
        Me.ndLayout.Button4Enabled = True
        Me.ndLayout.InfoPanelVisible = True
        Me.ndLayout.Location = New System.Drawing.Point(16, 87)
        Me.ndLayout.Name = "ndLayout"
        Me.ndLayout.ndInfoTitle = ""
        Me.ndLayout.ndStatusLeft = ""
        Me.ndLayout.ndStatusRight = ""
        Me.ndLayout.ndStatusRightIcon = Nothing
        Me.ndLayout.ndStatusRightVisible = False
        Me.ndLayout.Padding = New System.Windows.Forms.Padding(1)
        '
        'ndLayout.Panel1
        '
        Me.ndLayout.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ndLayout.Panel1.Controls.Add(Me.tvwList)
        Me.ndLayout.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.ndLayout.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.ndLayout.Panel1.Name = "Panel1"
        Me.ndLayout.Panel1.Size = New System.Drawing.Size(200, 401)
        Me.ndLayout.Panel1.TabIndex = 0
        Me.ndLayout.Panel1Width = 200
        '
        'ndLayout.Panel2
        '
        Me.ndLayout.Panel2.BackColor = System.Drawing.Color.White
        Me.ndLayout.Panel2.Location = New System.Drawing.Point(1, 0)
        Me.ndLayout.Panel2.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.ndLayout.Panel2.Name = "Panel2"
        Me.ndLayout.Panel2.Size = New System.Drawing.Size(789, 559)
        Me.ndLayout.Panel2.TabIndex = 0
        '
        'ndLayout.Panel3
        '
        Me.ndLayout.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ndLayout.Panel3.Controls.Add(Me.lbl_info)
        Me.ndLayout.Panel3.Controls.Add(Me.prgSingle)
        Me.ndLayout.Panel3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ndLayout.Panel3.Location = New System.Drawing.Point(0, 402)
        Me.ndLayout.Panel3.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.ndLayout.Panel3.Name = "Panel3"
        Me.ndLayout.Panel3.Size = New System.Drawing.Size(200, 134)
        Me.ndLayout.Panel3.TabIndex = 4
        '
        'ndLayout.PanelStatus
        '
        Me.ndLayout.PanelStatus.BackgroundImage = CType(resources.GetObject("ndLayout.PanelStatus.BackgroundImage"), System.Drawing.Image)
        Me.ndLayout.PanelStatus.Location = New System.Drawing.Point(1, 559)
        Me.ndLayout.PanelStatus.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.ndLayout.PanelStatus.Name = "PanelStatus"
        Me.ndLayout.PanelStatus.Size = New System.Drawing.Size(789, 1)
        Me.ndLayout.PanelStatus.TabIndex = 6
        Me.ndLayout.Size = New System.Drawing.Size(992, 561)
        Me.ndLayout.TabIndex = 11
        '
        'tvwList
        '
        Me.tvwList.AutoScroll = True
        Me.tvwList.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.tvwList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwList.ImageList = Nothing
        Me.tvwList.Location = New System.Drawing.Point(0, 0)
        Me.tvwList.Name = "tvwList"
        Me.tvwList.Size = New System.Drawing.Size(200, 401)
        Me.tvwList.SuspendRefreshUI = False
        Me.tvwList.TabIndex = 0
        '
        'lbl_info
        '
        Me.lbl_info.AutoSize = True
        Me.lbl_info.Location = New System.Drawing.Point(5, 50)
        Me.lbl_info.Name = "lbl_info"
        Me.lbl_info.Size = New System.Drawing.Size(0, 12)
        Me.lbl_info.TabIndex = 15
        '
        'prgSingle
        '
        Me.prgSingle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right) _
                    Or System.Windows.Forms.AnchorStyles.Top), System.Windows.Forms.AnchorStyles)
        Me.prgSingle.BackColor = System.Drawing.Color.Transparent
        Me.prgSingle.Location = New System.Drawing.Point(7, 65)
        Me.prgSingle.Maximum = CType(100, Long)
        Me.prgSingle.Minimum = CType(0, Long)
        Me.prgSingle.Name = "prgSingle"
        Me.prgSingle.Size = New System.Drawing.Size(186, 19)
        Me.prgSingle.StateText = ""
        Me.prgSingle.StateTextTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.prgSingle.TabIndex = 14
        Me.prgSingle.Text = "NdProgressBar1"
        Me.prgSingle.Value = CType(0, Long)
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "package")
        Me.ImageList2.Images.SetKeyName(1, "home")
        Me.ImageList2.Images.SetKeyName(2, "down_waitting.png")
        Me.ImageList2.Images.SetKeyName(3, "down_running.png")
        Me.ImageList2.Images.SetKeyName(4, "down_error.png")
        Me.ImageList2.Images.SetKeyName(5, "down_completed.png")
        Me.ImageList2.Images.SetKeyName(6, "down_pause.png")
        Me.ImageList2.Images.SetKeyName(7, "down_left_downloading.png")
        Me.ImageList2.Images.SetKeyName(8, "down_left_downloaded.png")
        Me.ImageList2.Images.SetKeyName(9, "fav.png")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "arrow.gif")
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.BackColor = System.Drawing.Color.Transparent
        Me.btnExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExit.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnExit.Image = Nothing
        Me.btnExit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnExit.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnExit.LabelText = "#关 闭"
        Me.btnExit.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnExit.LabelTextColor = System.Drawing.Color.White
        Me.btnExit.Location = New System.Drawing.Point(935, 662)
        Me.btnExit.MouseDownImage = Nothing
        Me.btnExit.MouseHoverImage = Nothing
        Me.btnExit.MouseLeaveImage = Nothing
        Me.btnExit.Name = "btnExit"
        Me.btnExit.ndAutoSize = False
        Me.btnExit.ndGuiPositionData = "20,9,20,9"
        Me.btnExit.Size = New System.Drawing.Size(73, 26)
        Me.btnExit.TabIndex = 105
        Me.btnExit.TabStop = False
        '
        'btn_add
        '
        Me.btn_add.BackColor = System.Drawing.Color.Transparent
        Me.btn_add.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_add.Location = New System.Drawing.Point(16, 54)
        Me.btn_add.Name = "btn_add"
        Me.btn_add.ndAutoSize = False
        Me.btn_add.ndIconHoldPlace = True
        Me.btn_add.ndIconImage = Nothing
        Me.btn_add.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_add.ndIconMore = False
        Me.btn_add.ndImageMouseDown = Nothing
        Me.btn_add.ndImageMouseHover = Nothing
        Me.btn_add.ndImageMouseLeave = Nothing
        Me.btn_add.ndShowToolTipOnButton = False
        Me.btn_add.ndSplit = "20,9,20,9"
        Me.btn_add.ndText = "#添  加"
        Me.btn_add.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_add.ndTextColor = System.Drawing.Color.White
        Me.btn_add.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_add.ndToolTip = ""
        Me.btn_add.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_add.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_add.Size = New System.Drawing.Size(95, 25)
        Me.btn_add.TabIndex = 109
        Me.btn_add.TabStop = False
        '
        'btn_CheckUpdate
        '
        Me.btn_CheckUpdate.BackColor = System.Drawing.Color.Transparent
        Me.btn_CheckUpdate.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_CheckUpdate.Location = New System.Drawing.Point(318, 54)
        Me.btn_CheckUpdate.Name = "btn_CheckUpdate"
        Me.btn_CheckUpdate.ndAutoSize = False
        Me.btn_CheckUpdate.ndIconHoldPlace = True
        Me.btn_CheckUpdate.ndIconImage = Nothing
        Me.btn_CheckUpdate.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_CheckUpdate.ndIconMore = False
        Me.btn_CheckUpdate.ndImageMouseDown = Nothing
        Me.btn_CheckUpdate.ndImageMouseHover = Nothing
        Me.btn_CheckUpdate.ndImageMouseLeave = Nothing
        Me.btn_CheckUpdate.ndShowToolTipOnButton = False
        Me.btn_CheckUpdate.ndSplit = "20,9,20,9"
        Me.btn_CheckUpdate.ndText = "#核查软件更新"
        Me.btn_CheckUpdate.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_CheckUpdate.ndTextColor = System.Drawing.Color.White
        Me.btn_CheckUpdate.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_CheckUpdate.ndToolTip = ""
        Me.btn_CheckUpdate.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_CheckUpdate.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_CheckUpdate.Size = New System.Drawing.Size(95, 25)
        Me.btn_CheckUpdate.TabIndex = 107
        Me.btn_CheckUpdate.TabStop = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.Transparent
        Me.btnRefresh.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnRefresh.Location = New System.Drawing.Point(217, 54)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.ndAutoSize = False
        Me.btnRefresh.ndIconHoldPlace = True
        Me.btnRefresh.ndIconImage = Nothing
        Me.btnRefresh.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefresh.ndIconMore = False
        Me.btnRefresh.ndImageMouseDown = Nothing
        Me.btnRefresh.ndImageMouseHover = Nothing
        Me.btnRefresh.ndImageMouseLeave = Nothing
        Me.btnRefresh.ndShowToolTipOnButton = False
        Me.btnRefresh.ndSplit = "20,9,20,9"
        Me.btnRefresh.ndText = "#刷  新"
        Me.btnRefresh.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefresh.ndTextColor = System.Drawing.Color.White
        Me.btnRefresh.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnRefresh.ndToolTip = ""
        Me.btnRefresh.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnRefresh.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnRefresh.Size = New System.Drawing.Size(95, 25)
        Me.btnRefresh.TabIndex = 107
        Me.btnRefresh.TabStop = False
        '
        'AppForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.ClientSize = New System.Drawing.Size(1024, 700)
        Me.Controls.Add(Me.btn_add)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btn_CheckUpdate)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.ndSearch)
        Me.Controls.Add(Me.ndLayout)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(160, 115)
        Me.Name = "AppForm"
        Me.ndGuiPositionData = "185,70,39,73"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        Me.Controls.SetChildIndex(Me.ndLayout, 0)
        Me.Controls.SetChildIndex(Me.ndSearch, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.btnExit, 0)
        Me.Controls.SetChildIndex(Me.btn_CheckUpdate, 0)
        Me.Controls.SetChildIndex(Me.btnRefresh, 0)
        Me.Controls.SetChildIndex(Me.btn_add, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ndLayout.Panel1.ResumeLayout(False)
        Me.ndLayout.Panel3.ResumeLayout(False)
        Me.ndLayout.Panel3.PerformLayout()
        CType(Me.btnExit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_add, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_CheckUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ndLayout As PriviZo.Windows.Controls.ndLayoutContainer
    Friend WithEvents ndSearch As PriviZo.Windows.Controls.ndSearch
    Friend WithEvents lbl_info As System.Windows.Forms.Label
    Friend WithEvents prgSingle As PriviZo.Windows.Controls.ndProgressBar
    Friend WithEvents tvwList As PriviZo.Windows.Controls.ndTreeView
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Private WithEvents btnExit As selmevio.ndWin32.ndPictureButton
    Private WithEvents btn_add As PriviZo.Windows.Controls.ndButton
    Private WithEvents btn_CheckUpdate As PriviZo.Windows.Controls.ndButton
    Private WithEvents btnRefresh As PriviZo.Windows.Controls.ndButton
End Class
