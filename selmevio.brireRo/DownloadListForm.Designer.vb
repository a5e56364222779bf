<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DownloadListForm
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

    'Windows 窗体设计器所必需
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DownloadListForm))
        Me.lvw_Download = New System.Windows.Forms.ListView()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.NdPanel1 = New PriviZo.Windows.Controls.ndPanel()
        Me.btn_Info = New PriviZo.Windows.Controls.ndButton()
        Me.lbl_Description = New PriviZo.Windows.Controls.ndLabel()
        Me.tvwFolders = New System.Windows.Forms.TreeView()
        Me.pnlToolbar = New System.Windows.Forms.Panel()
        Me.btn_MoveDown = New PriviZo.Windows.Controls.ndButton()
        Me.btn_MoveUp = New PriviZo.Windows.Controls.ndButton()
        Me.btn_Start = New PriviZo.Windows.Controls.ndButton()
        Me.btn_Stop = New PriviZo.Windows.Controls.ndButton()
        Me.btn_Delete = New PriviZo.Windows.Controls.ndButton()
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.NdPanel1.SuspendLayout()
        CType(Me.btn_Info, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlToolbar.SuspendLayout()
        CType(Me.btn_MoveDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_MoveUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Start, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Stop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Delete, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(557, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(39, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(567, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(29, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(536, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(31, 21)
        '
        'lvw_Download
        '
        Me.lvw_Download.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvw_Download.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvw_Download.FullRowSelect = True
        Me.lvw_Download.GridLines = True
        Me.lvw_Download.Location = New System.Drawing.Point(0, 28)
        Me.lvw_Download.Margin = New System.Windows.Forms.Padding(0)
        Me.lvw_Download.Name = "lvw_Download"
        Me.lvw_Download.Size = New System.Drawing.Size(606, 468)
        Me.lvw_Download.TabIndex = 121
        Me.lvw_Download.UseCompatibleStateImageBehavior = False
        Me.lvw_Download.View = System.Windows.Forms.View.Details
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 0.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lvw_Download, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.NdPanel1, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.tvwFolders, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlToolbar, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 61.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(606, 557)
        Me.TableLayoutPanel1.TabIndex = 127
        '
        'NdPanel1
        '
        Me.NdPanel1.Controls.Add(Me.btn_Info)
        Me.NdPanel1.Controls.Add(Me.lbl_Description)
        Me.NdPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NdPanel1.Location = New System.Drawing.Point(0, 496)
        Me.NdPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.NdPanel1.Name = "NdPanel1"
        Me.NdPanel1.ndBackgroundImage = Nothing
        Me.NdPanel1.ndSplit = "1,5,1,1"
        Me.NdPanel1.Size = New System.Drawing.Size(606, 61)
        Me.NdPanel1.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode._3Split
        Me.NdPanel1.TabIndex = 6
        '
        'btn_Info
        '
        Me.btn_Info.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Info.BackColor = System.Drawing.Color.Transparent
        Me.btn_Info.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Info.Location = New System.Drawing.Point(518, 27)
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
        Me.lbl_Description.Size = New System.Drawing.Size(502, 48)
        Me.lbl_Description.TabIndex = 31
        '
        'tvwFolders
        '
        Me.tvwFolders.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvwFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwFolders.Location = New System.Drawing.Point(0, 28)
        Me.tvwFolders.Margin = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.tvwFolders.Name = "tvwFolders"
        Me.tvwFolders.Size = New System.Drawing.Size(1, 468)
        Me.tvwFolders.TabIndex = 0
        '
        'pnlToolbar
        '
        Me.pnlToolbar.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.SetColumnSpan(Me.pnlToolbar, 2)
        Me.pnlToolbar.Controls.Add(Me.btn_MoveDown)
        Me.pnlToolbar.Controls.Add(Me.btn_MoveUp)
        Me.pnlToolbar.Controls.Add(Me.btn_Start)
        Me.pnlToolbar.Controls.Add(Me.btn_Stop)
        Me.pnlToolbar.Controls.Add(Me.btn_Delete)
        Me.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlToolbar.Location = New System.Drawing.Point(0, 0)
        Me.pnlToolbar.Margin = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.pnlToolbar.Name = "pnlToolbar"
        Me.pnlToolbar.Size = New System.Drawing.Size(606, 27)
        Me.pnlToolbar.TabIndex = 3
        '
        'btn_MoveDown
        '
        Me.btn_MoveDown.BackColor = System.Drawing.Color.Transparent
        Me.btn_MoveDown.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_MoveDown.Location = New System.Drawing.Point(336, 2)
        Me.btn_MoveDown.Name = "btn_MoveDown"
        Me.btn_MoveDown.ndAutoSize = False
        Me.btn_MoveDown.ndIconHoldPlace = True
        Me.btn_MoveDown.ndIconImage = Nothing
        Me.btn_MoveDown.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_MoveDown.ndIconMore = False
        Me.btn_MoveDown.ndImageMouseDown = Nothing
        Me.btn_MoveDown.ndImageMouseHover = Nothing
        Me.btn_MoveDown.ndImageMouseLeave = Nothing
        Me.btn_MoveDown.ndShowToolTipOnButton = False
        Me.btn_MoveDown.ndSplit = "3,3,3,3"
        Me.btn_MoveDown.ndText = "#下移"
        Me.btn_MoveDown.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_MoveDown.ndTextColor = System.Drawing.Color.Black
        Me.btn_MoveDown.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_MoveDown.ndToolTip = ""
        Me.btn_MoveDown.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_MoveDown.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_MoveDown.Size = New System.Drawing.Size(76, 22)
        Me.btn_MoveDown.TabIndex = 111
        Me.btn_MoveDown.TabStop = False
        '
        'btn_MoveUp
        '
        Me.btn_MoveUp.BackColor = System.Drawing.Color.Transparent
        Me.btn_MoveUp.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_MoveUp.Location = New System.Drawing.Point(254, 2)
        Me.btn_MoveUp.Name = "btn_MoveUp"
        Me.btn_MoveUp.ndAutoSize = False
        Me.btn_MoveUp.ndIconHoldPlace = True
        Me.btn_MoveUp.ndIconImage = Nothing
        Me.btn_MoveUp.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_MoveUp.ndIconMore = False
        Me.btn_MoveUp.ndImageMouseDown = Nothing
        Me.btn_MoveUp.ndImageMouseHover = Nothing
        Me.btn_MoveUp.ndImageMouseLeave = Nothing
        Me.btn_MoveUp.ndShowToolTipOnButton = False
        Me.btn_MoveUp.ndSplit = "3,3,3,3"
        Me.btn_MoveUp.ndText = "#上移"
        Me.btn_MoveUp.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_MoveUp.ndTextColor = System.Drawing.Color.Black
        Me.btn_MoveUp.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_MoveUp.ndToolTip = ""
        Me.btn_MoveUp.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_MoveUp.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_MoveUp.Size = New System.Drawing.Size(76, 22)
        Me.btn_MoveUp.TabIndex = 110
        Me.btn_MoveUp.TabStop = False
        '
        'btn_Start
        '
        Me.btn_Start.BackColor = System.Drawing.Color.Transparent
        Me.btn_Start.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Start.Location = New System.Drawing.Point(8, 2)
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
        Me.btn_Start.ndText = "#开始"
        Me.btn_Start.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Start.ndTextColor = System.Drawing.Color.Black
        Me.btn_Start.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Start.ndToolTip = ""
        Me.btn_Start.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_Start.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Start.Size = New System.Drawing.Size(76, 22)
        Me.btn_Start.TabIndex = 109
        Me.btn_Start.TabStop = False
        '
        'btn_Stop
        '
        Me.btn_Stop.BackColor = System.Drawing.Color.Transparent
        Me.btn_Stop.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Stop.Location = New System.Drawing.Point(90, 2)
        Me.btn_Stop.Name = "btn_Stop"
        Me.btn_Stop.ndAutoSize = False
        Me.btn_Stop.ndIconHoldPlace = True
        Me.btn_Stop.ndIconImage = Nothing
        Me.btn_Stop.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Stop.ndIconMore = False
        Me.btn_Stop.ndImageMouseDown = Nothing
        Me.btn_Stop.ndImageMouseHover = Nothing
        Me.btn_Stop.ndImageMouseLeave = Nothing
        Me.btn_Stop.ndShowToolTipOnButton = False
        Me.btn_Stop.ndSplit = "3,3,3,3"
        Me.btn_Stop.ndText = "#停止"
        Me.btn_Stop.ndTextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Stop.ndTextColor = System.Drawing.Color.Black
        Me.btn_Stop.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Stop.ndToolTip = ""
        Me.btn_Stop.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_Stop.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Stop.Size = New System.Drawing.Size(76, 22)
        Me.btn_Stop.TabIndex = 108
        Me.btn_Stop.TabStop = False
        '
        'btn_Delete
        '
        Me.btn_Delete.BackColor = System.Drawing.Color.Transparent
        Me.btn_Delete.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Delete.Location = New System.Drawing.Point(172, 2)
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
        Me.btn_Delete.Size = New System.Drawing.Size(76, 22)
        Me.btn_Delete.TabIndex = 107
        Me.btn_Delete.TabStop = False
        '
        'DownloadListForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(606, 557)
        Me.CloseBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DownloadListForm"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.NdPanel1.ResumeLayout(False)
        CType(Me.btn_Info, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlToolbar.ResumeLayout(False)
        CType(Me.btn_MoveDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_MoveUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Start, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Stop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Delete, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NdPanel1 As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents lvw_Download As System.Windows.Forms.ListView
    Friend WithEvents btn_Start As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_Stop As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_Delete As PriviZo.Windows.Controls.ndButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tvwFolders As System.Windows.Forms.TreeView
    Friend WithEvents pnlToolbar As System.Windows.Forms.Panel
    Friend WithEvents btn_MoveDown As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_MoveUp As PriviZo.Windows.Controls.ndButton
    Friend WithEvents lbl_Description As PriviZo.Windows.Controls.ndLabel
    Friend WithEvents btn_Info As PriviZo.Windows.Controls.ndButton
End Class
