<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewDownloadForm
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
    '可以使用 Windows 窗体设计器修改它，请使用 InitializeComponent 修改它。 
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewDownloadForm))
        Me.Cb_Install = New System.Windows.Forms.CheckBox()
        Me.CB_Restart = New System.Windows.Forms.CheckBox()
        Me.btn_confirm = New PriviZo.Windows.Controls.ndButton()
        Me.btn_exit = New PriviZo.Windows.Controls.ndButton()
        Me.lbl_Name = New PriviZo.Windows.Controls.ndLabel()
        Me.txt_Name = New PriviZo.Windows.Controls.ndTextc()
        Me.lbl_Description = New PriviZo.Windows.Controls.ndLabel()
        Me.txt_Description = New PriviZo.Windows.Controls.ndTextc()
        Me.lbl_Message = New PriviZo.Windows.Controls.ndLabel()
        Me.txt_Version = New PriviZo.Windows.Controls.ndTextc()
        Me.lbl_Version = New PriviZo.Windows.Controls.ndLabel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel = New System.Windows.Forms.Panel()
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_confirm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_exit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(429, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(39, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(400, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(29, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(369, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(31, 21)
        '
        'Cb_Install
        '
        Me.Cb_Install.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Cb_Install.AutoSize = True
        Me.Cb_Install.BackColor = System.Drawing.Color.Transparent
        Me.Cb_Install.Location = New System.Drawing.Point(121, 249)
        Me.Cb_Install.Name = "Cb_Install"
        Me.Cb_Install.Size = New System.Drawing.Size(114, 16)
        Me.Cb_Install.TabIndex = 21
        Me.Cb_Install.Text = "#下载后自动安装"
        Me.Cb_Install.UseVisualStyleBackColor = False
        '
        'CB_Restart
        '
        Me.CB_Restart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CB_Restart.AutoSize = True
        Me.CB_Restart.BackColor = System.Drawing.Color.Transparent
        Me.CB_Restart.Location = New System.Drawing.Point(281, 249)
        Me.CB_Restart.Name = "CB_Restart"
        Me.CB_Restart.Size = New System.Drawing.Size(114, 16)
        Me.CB_Restart.TabIndex = 22
        Me.CB_Restart.Text = "#安装后自动重启"
        Me.CB_Restart.UseVisualStyleBackColor = False
        Me.CB_Restart.Visible = False
        '
        'btn_confirm
        '
        Me.btn_confirm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_confirm.BackColor = System.Drawing.Color.Transparent
        Me.btn_confirm.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_confirm.Location = New System.Drawing.Point(310, 378)
        Me.btn_confirm.Name = "btn_confirm"
        Me.btn_confirm.ndAutoSize = True
        Me.btn_confirm.ndIconHoldPlace = True
        Me.btn_confirm.ndIconImage = Nothing
        Me.btn_confirm.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_confirm.ndIconMore = False
        Me.btn_confirm.ndImageMouseDown = Nothing
        Me.btn_confirm.ndImageMouseHover = Nothing
        Me.btn_confirm.ndImageMouseLeave = Nothing
        Me.btn_confirm.ndShowToolTipOnButton = False
        Me.btn_confirm.ndSplit = "3,3,3,3"
        Me.btn_confirm.ndText = "#确定"
        Me.btn_confirm.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_confirm.ndTextColor = System.Drawing.Color.White
        Me.btn_confirm.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_confirm.ndToolTip = ""
        Me.btn_confirm.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_confirm.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_confirm.Size = New System.Drawing.Size(73, 26)
        Me.btn_confirm.TabIndex = 16
        Me.btn_confirm.TabStop = False
        '
        'btn_exit
        '
        Me.btn_exit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_exit.BackColor = System.Drawing.Color.Transparent
        Me.btn_exit.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_exit.Location = New System.Drawing.Point(389, 378)
        Me.btn_exit.Name = "btn_exit"
        Me.btn_exit.ndAutoSize = True
        Me.btn_exit.ndIconHoldPlace = True
        Me.btn_exit.ndIconImage = Nothing
        Me.btn_exit.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_exit.ndIconMore = False
        Me.btn_exit.ndImageMouseDown = Nothing
        Me.btn_exit.ndImageMouseHover = Nothing
        Me.btn_exit.ndImageMouseLeave = Nothing
        Me.btn_exit.ndShowToolTipOnButton = False
        Me.btn_exit.ndSplit = "3,3,3,3"
        Me.btn_exit.ndText = "#放弃"
        Me.btn_exit.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_exit.ndTextColor = System.Drawing.Color.White
        Me.btn_exit.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_exit.ndToolTip = ""
        Me.btn_exit.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_exit.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_exit.Size = New System.Drawing.Size(73, 26)
        Me.btn_exit.TabIndex = 15
        Me.btn_exit.TabStop = False
        '
        'lbl_Name
        '
        Me.lbl_Name.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Name.Location = New System.Drawing.Point(16, 17)
        Me.lbl_Name.Name = "lbl_Name"
        Me.lbl_Name.ndAutoSize = False
        Me.lbl_Name.ndHideImage = False
        Me.lbl_Name.ndIconImage = Nothing
        Me.lbl_Name.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_Name.ndShadow = False
        Me.lbl_Name.Size = New System.Drawing.Size(93, 17)
        Me.lbl_Name.TabIndex = 17
        Me.lbl_Name.Text = "#保存为"
        Me.lbl_Name.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_Name
        '
        Me.txt_Name.BackColor = System.Drawing.Color.White
        Me.txt_Name.BorderStyle = PriviZo.Windows.Controls.ndTextBase.ndBorderStyle.FixedSingle
        Me.txt_Name.ForeColor = System.Drawing.Color.Blue
        Me.txt_Name.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.txt_Name.Location = New System.Drawing.Point(121, 14)
        Me.txt_Name.Name = "txt_Name"
        Me.txt_Name.ndAutoTab = PriviZo.Windows.Controls.ndTextc.AutoTabType.All
        Me.txt_Name.ndButtonImg1 = Nothing
        Me.txt_Name.ndButtonImg2 = Nothing
        Me.txt_Name.ndButtonImg3 = Nothing
        Me.txt_Name.ndMaxLength = 50
        Me.txt_Name.ndReadOnly = PriviZo.Windows.Controls.ndTextc.ReadOnlyType.NotReadOnly
        Me.txt_Name.ndReadOnlyHideButton = True
        Me.txt_Name.ndSelMark = True
        Me.txt_Name.ndTextBind = ""
        Me.txt_Name.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txt_Name.Size = New System.Drawing.Size(274, 22)
        Me.txt_Name.TabIndex = 18
        Me.txt_Name.Tag = Nothing
        Me.txt_Name.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        '
        'lbl_Description
        '
        Me.lbl_Description.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Description.Location = New System.Drawing.Point(16, 70)
        Me.lbl_Description.Name = "lbl_Description"
        Me.lbl_Description.ndAutoSize = False
        Me.lbl_Description.ndHideImage = False
        Me.lbl_Description.ndIconImage = Nothing
        Me.lbl_Description.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_Description.ndShadow = False
        Me.lbl_Description.Size = New System.Drawing.Size(93, 17)
        Me.lbl_Description.TabIndex = 17
        Me.lbl_Description.Text = "#注释   "
        Me.lbl_Description.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_Description
        '
        Me.txt_Description.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_Description.BackColor = System.Drawing.Color.White
        Me.txt_Description.BorderStyle = PriviZo.Windows.Controls.ndTextBase.ndBorderStyle.FixedSingle
        Me.txt_Description.ForeColor = System.Drawing.Color.Blue
        Me.txt_Description.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.txt_Description.Location = New System.Drawing.Point(121, 70)
        Me.txt_Description.Multiline = True
        Me.txt_Description.Name = "txt_Description"
        Me.txt_Description.ndAutoTab = PriviZo.Windows.Controls.ndTextc.AutoTabType.All
        Me.txt_Description.ndButtonImg1 = Nothing
        Me.txt_Description.ndButtonImg2 = Nothing
        Me.txt_Description.ndButtonImg3 = Nothing
        Me.txt_Description.ndMaxLength = 255
        Me.txt_Description.ndReadOnly = PriviZo.Windows.Controls.ndTextc.ReadOnlyType.NotReadOnly
        Me.txt_Description.ndReadOnlyHideButton = True
        Me.txt_Description.ndSelMark = True
        Me.txt_Description.ndTextBind = ""
        Me.txt_Description.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_Description.Size = New System.Drawing.Size(274, 173)
        Me.txt_Description.TabIndex = 20
        Me.txt_Description.Tag = Nothing
        Me.txt_Description.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        '
        'lbl_Message
        '
        Me.lbl_Message.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Message.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_Message.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbl_Message.ForeColor = System.Drawing.Color.Red
        Me.lbl_Message.Location = New System.Drawing.Point(0, 0)
        Me.lbl_Message.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_Message.Name = "lbl_Message"
        Me.lbl_Message.ndAutoSize = False
        Me.lbl_Message.ndHideImage = False
        Me.lbl_Message.ndIconImage = Nothing
        Me.lbl_Message.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_Message.ndShadow = False
        Me.lbl_Message.Size = New System.Drawing.Size(445, 26)
        Me.lbl_Message.TabIndex = 19
        Me.lbl_Message.Text = "#"
        Me.lbl_Message.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_Version
        '
        Me.txt_Version.BackColor = System.Drawing.Color.White
        Me.txt_Version.BorderStyle = PriviZo.Windows.Controls.ndTextBase.ndBorderStyle.FixedSingle
        Me.txt_Version.ForeColor = System.Drawing.Color.Blue
        Me.txt_Version.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.txt_Version.Location = New System.Drawing.Point(121, 42)
        Me.txt_Version.Name = "txt_Version"
        Me.txt_Version.ndAutoTab = PriviZo.Windows.Controls.ndTextc.AutoTabType.All
        Me.txt_Version.ndButtonImg1 = Nothing
        Me.txt_Version.ndButtonImg2 = Nothing
        Me.txt_Version.ndButtonImg3 = Nothing
        Me.txt_Version.ndMaxLength = 50
        Me.txt_Version.ndReadOnly = PriviZo.Windows.Controls.ndTextc.ReadOnlyType.NotReadOnly
        Me.txt_Version.ndReadOnlyHideButton = True
        Me.txt_Version.ndSelMark = True
        Me.txt_Version.ndTextBind = ""
        Me.txt_Version.ReadOnly = True
        Me.txt_Version.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txt_Version.Size = New System.Drawing.Size(274, 22)
        Me.txt_Version.TabIndex = 19
        Me.txt_Version.TabStop = False
        Me.txt_Version.Tag = Nothing
        Me.txt_Version.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        '
        'lbl_Version
        '
        Me.lbl_Version.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Version.Location = New System.Drawing.Point(16, 45)
        Me.lbl_Version.Name = "lbl_Version"
        Me.lbl_Version.ndAutoSize = False
        Me.lbl_Version.ndHideImage = False
        Me.lbl_Version.ndIconImage = Nothing
        Me.lbl_Version.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_Version.ndShadow = False
        Me.lbl_Version.Size = New System.Drawing.Size(93, 17)
        Me.lbl_Version.TabIndex = 20
        Me.lbl_Version.Text = "#软件版本"
        Me.lbl_Version.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.lbl_Message, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(18, 59)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(445, 303)
        Me.TableLayoutPanel1.TabIndex = 22
        '
        'Panel
        '
        Me.Panel.Controls.Add(Me.txt_Name)
        Me.Panel.Controls.Add(Me.txt_Version)
        Me.Panel.Controls.Add(Me.lbl_Name)
        Me.Panel.Controls.Add(Me.lbl_Version)
        Me.Panel.Controls.Add(Me.CB_Restart)
        Me.Panel.Controls.Add(Me.Cb_Install)
        Me.Panel.Controls.Add(Me.lbl_Description)
        Me.Panel.Controls.Add(Me.txt_Description)
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel.Location = New System.Drawing.Point(0, 26)
        Me.Panel.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(445, 277)
        Me.Panel.TabIndex = 20
        '
        'NewDownloadForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(478, 414)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.btn_confirm)
        Me.Controls.Add(Me.btn_exit)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(160, 115)
        Me.Name = "NewDownloadForm"
        Me.ndGuiPositionData = "185,70,39,73"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "#新建文件"
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        Me.Controls.SetChildIndex(Me.btn_exit, 0)
        Me.Controls.SetChildIndex(Me.btn_confirm, 0)
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_confirm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_exit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cb_Install As System.Windows.Forms.CheckBox
    Friend WithEvents CB_Restart As System.Windows.Forms.CheckBox
    Friend WithEvents btn_confirm As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_exit As PriviZo.Windows.Controls.ndButton
    Friend WithEvents lbl_Name As PriviZo.Windows.Controls.ndLabel
    Friend WithEvents txt_Name As PriviZo.Windows.Controls.ndTextc
    Friend WithEvents lbl_Description As PriviZo.Windows.Controls.ndLabel
    Friend WithEvents txt_Description As PriviZo.Windows.Controls.ndTextc
    Friend WithEvents lbl_Message As PriviZo.Windows.Controls.ndLabel
    Friend WithEvents txt_Version As PriviZo.Windows.Controls.ndTextc
    Friend WithEvents lbl_Version As PriviZo.Windows.Controls.ndLabel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel As System.Windows.Forms.Panel
End Class
