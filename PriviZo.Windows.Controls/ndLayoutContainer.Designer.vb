<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ndLayoutContainer
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ndLayoutContainer))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlStatus = New PriviZo.Windows.Controls.ndLayoutPanel()
        Me.lbl_Status_Right = New PriviZo.Windows.Controls.ndLabel()
        Me.ndPanel2 = New PriviZo.Windows.Controls.ndLayoutPanel()
        Me.ndPanel1 = New PriviZo.Windows.Controls.ndLayoutPanel()
        Me.ndPanel3 = New PriviZo.Windows.Controls.ndLayoutPanel()
        Me.pnlTools = New System.Windows.Forms.Panel()
        Me.ndButton2 = New PriviZo.Windows.Controls.ndButton()
        Me.ndButton4 = New PriviZo.Windows.Controls.ndButton()
        Me.ndButton3 = New PriviZo.Windows.Controls.ndButton()
        Me.ndButton1 = New PriviZo.Windows.Controls.ndButton()
        Me.Spliter = New System.Windows.Forms.PictureBox()
        Me.lbl_Status_Left = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.pnlStatus.SuspendLayout()
        Me.pnlTools.SuspendLayout()
        CType(Me.ndButton2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ndButton4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ndButton3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ndButton1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Spliter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ndPanel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ndPanel3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlTools, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(1, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 135.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(710, 418)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.pnlStatus, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ndPanel2, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(200, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel1.SetRowSpan(Me.TableLayoutPanel2, 3)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(510, 418)
        Me.TableLayoutPanel2.TabIndex = 7
        '
        'pnlStatus
        '
        Me.pnlStatus.BackgroundImage = CType(resources.GetObject("pnlStatus.BackgroundImage"), System.Drawing.Image)
        Me.pnlStatus.Controls.Add(Me.lbl_Status_Right)
        Me.pnlStatus.Location = New System.Drawing.Point(1, 395)
        Me.pnlStatus.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.pnlStatus.Name = "pnlStatus"
        Me.pnlStatus.Size = New System.Drawing.Size(509, 23)
        Me.pnlStatus.TabIndex = 6
        '
        'lbl_Status_Right
        '
        Me.lbl_Status_Right.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Status_Right.Location = New System.Drawing.Point(5, 5)
        Me.lbl_Status_Right.Name = "lbl_Status_Right"
        Me.lbl_Status_Right.ndAutoSize = True
        Me.lbl_Status_Right.ndHideImage = False
        Me.lbl_Status_Right.ndIconImage = Nothing
        Me.lbl_Status_Right.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_Status_Right.ndShadow = False
        Me.lbl_Status_Right.Size = New System.Drawing.Size(2, 2)
        Me.lbl_Status_Right.TabIndex = 0
        '
        'ndPanel2
        '
        Me.ndPanel2.BackColor = System.Drawing.Color.White
        Me.ndPanel2.Location = New System.Drawing.Point(1, 0)
        Me.ndPanel2.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.ndPanel2.Name = "ndPanel2"
        Me.ndPanel2.Size = New System.Drawing.Size(509, 395)
        Me.ndPanel2.TabIndex = 1
        '
        'ndPanel1
        '
        Me.ndPanel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ndPanel1.Location = New System.Drawing.Point(0, 0)
        Me.ndPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.ndPanel1.Name = "ndPanel1"
        Me.ndPanel1.Size = New System.Drawing.Size(200, 260)
        Me.ndPanel1.TabIndex = 0
        '
        'ndPanel3
        '
        Me.ndPanel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ndPanel3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ndPanel3.Location = New System.Drawing.Point(0, 261)
        Me.ndPanel3.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.ndPanel3.Name = "ndPanel3"
        Me.ndPanel3.Size = New System.Drawing.Size(200, 134)
        Me.ndPanel3.TabIndex = 3
        '
        'pnlTools
        '
        Me.pnlTools.BackgroundImage = CType(resources.GetObject("pnlTools.BackgroundImage"), System.Drawing.Image)
        Me.pnlTools.Controls.Add(Me.ndButton2)
        Me.pnlTools.Controls.Add(Me.ndButton4)
        Me.pnlTools.Controls.Add(Me.ndButton3)
        Me.pnlTools.Controls.Add(Me.ndButton1)
        Me.pnlTools.Controls.Add(Me.Spliter)
        Me.pnlTools.Controls.Add(Me.lbl_Status_Left)
        Me.pnlTools.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTools.Location = New System.Drawing.Point(0, 395)
        Me.pnlTools.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlTools.Name = "pnlTools"
        Me.pnlTools.Size = New System.Drawing.Size(200, 23)
        Me.pnlTools.TabIndex = 4
        '
        'ndButton2
        '
        Me.ndButton2.BackColor = System.Drawing.Color.Transparent
        Me.ndButton2.BackgroundImage = My.Resources.Resources.ButtonBackground
        Me.ndButton2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ndButton2.Location = New System.Drawing.Point(31, 1)
        Me.ndButton2.Name = "ndButton2"
        Me.ndButton2.ndAutoSize = False
        Me.ndButton2.ndIconImage = Nothing
        Me.ndButton2.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ndButton2.ndImageMouseDown = My.Resources.Resources.button_remove_d
        Me.ndButton2.ndImageMouseHover = My.Resources.Resources.button_remove
        Me.ndButton2.ndImageMouseLeave = My.Resources.Resources.button_remove
        Me.ndButton2.ndShowToolTipOnButton = False
        Me.ndButton2.ndSplit = "3,3,3,3"
        Me.ndButton2.ndText = ""
        Me.ndButton2.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ndButton2.ndTextColor = System.Drawing.Color.White
        Me.ndButton2.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ndButton2.ndToolTip = ""
        Me.ndButton2.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.ndButton2.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.ndButton2.Size = New System.Drawing.Size(32, 22)
        Me.ndButton2.TabIndex = 3
        Me.ndButton2.TabStop = False
        '
        'ndButton4
        '
        Me.ndButton4.BackColor = System.Drawing.Color.Transparent
        Me.ndButton4.BackgroundImage = My.Resources.Resources.ButtonBackground
        Me.ndButton4.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ndButton4.Location = New System.Drawing.Point(93, 0)
        Me.ndButton4.Name = "ndButton4"
        Me.ndButton4.ndAutoSize = False
        Me.ndButton4.ndIconImage = Nothing
        Me.ndButton4.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ndButton4.ndImageMouseDown = My.Resources.Resources.button_option_d
        Me.ndButton4.ndImageMouseHover = My.Resources.Resources.button_option
        Me.ndButton4.ndImageMouseLeave = My.Resources.Resources.button_option
        Me.ndButton4.ndShowToolTipOnButton = False
        Me.ndButton4.ndSplit = "3,3,3,3"
        Me.ndButton4.ndText = ""
        Me.ndButton4.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ndButton4.ndTextColor = System.Drawing.Color.White
        Me.ndButton4.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ndButton4.ndToolTip = ""
        Me.ndButton4.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.ndButton4.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.ndButton4.Size = New System.Drawing.Size(32, 22)
        Me.ndButton4.TabIndex = 2
        Me.ndButton4.TabStop = False
        '
        'ndButton3
        '
        Me.ndButton3.BackColor = System.Drawing.Color.Transparent
        Me.ndButton3.BackgroundImage = My.Resources.Resources.ButtonBackground
        Me.ndButton3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ndButton3.Location = New System.Drawing.Point(62, 1)
        Me.ndButton3.Name = "ndButton3"
        Me.ndButton3.ndAutoSize = False
        Me.ndButton3.ndIconImage = Nothing
        Me.ndButton3.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ndButton3.ndImageMouseDown = My.Resources.Resources.button_hide_d
        Me.ndButton3.ndImageMouseHover = My.Resources.Resources.button_hide
        Me.ndButton3.ndImageMouseLeave = My.Resources.Resources.button_hide
        Me.ndButton3.ndShowToolTipOnButton = False
        Me.ndButton3.ndSplit = "3,3,3,3"
        Me.ndButton3.ndText = ""
        Me.ndButton3.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ndButton3.ndTextColor = System.Drawing.Color.White
        Me.ndButton3.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ndButton3.ndToolTip = ""
        Me.ndButton3.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.ndButton3.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.ndButton3.Size = New System.Drawing.Size(32, 22)
        Me.ndButton3.TabIndex = 1
        Me.ndButton3.TabStop = False
        '
        'ndButton1
        '
        Me.ndButton1.BackColor = System.Drawing.Color.Transparent
        Me.ndButton1.BackgroundImage = My.Resources.Resources.ButtonBackground
        Me.ndButton1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ndButton1.Location = New System.Drawing.Point(0, 1)
        Me.ndButton1.Name = "ndButton1"
        Me.ndButton1.ndAutoSize = False
        Me.ndButton1.ndIconImage = Nothing
        Me.ndButton1.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ndButton1.ndImageMouseDown = My.Resources.Resources.button_add_d
        Me.ndButton1.ndImageMouseHover = My.Resources.Resources.button_add
        Me.ndButton1.ndImageMouseLeave = My.Resources.Resources.button_add
        Me.ndButton1.ndShowToolTipOnButton = False
        Me.ndButton1.ndSplit = "3,3,3,3"
        Me.ndButton1.ndText = ""
        Me.ndButton1.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ndButton1.ndTextColor = System.Drawing.Color.White
        Me.ndButton1.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ndButton1.ndToolTip = ""
        Me.ndButton1.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.ndButton1.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.ndButton1.Size = New System.Drawing.Size(32, 22)
        Me.ndButton1.TabIndex = 0
        Me.ndButton1.TabStop = False
        '
        'Spliter
        '
        Me.Spliter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Spliter.BackColor = System.Drawing.Color.Transparent
        Me.Spliter.Cursor = System.Windows.Forms.Cursors.VSplit
        Me.Spliter.Image = CType(resources.GetObject("Spliter.Image"), System.Drawing.Image)
        Me.Spliter.Location = New System.Drawing.Point(186, 7)
        Me.Spliter.Name = "Spliter"
        Me.Spliter.Size = New System.Drawing.Size(8, 11)
        Me.Spliter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Spliter.TabIndex = 0
        Me.Spliter.TabStop = False
        '
        'lbl_Status_Left
        '
        Me.lbl_Status_Left.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_Status_Left.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Status_Left.Location = New System.Drawing.Point(129, 6)
        Me.lbl_Status_Left.Name = "lbl_Status_Left"
        Me.lbl_Status_Left.Size = New System.Drawing.Size(51, 12)
        Me.lbl_Status_Left.TabIndex = 0
        Me.lbl_Status_Left.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ndLayoutContainer
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "ndLayoutContainer"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Size = New System.Drawing.Size(712, 420)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.pnlStatus.ResumeLayout(False)
        Me.pnlTools.ResumeLayout(False)
        Me.pnlTools.PerformLayout()
        CType(Me.ndButton2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ndButton4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ndButton3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ndButton1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Spliter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ndPanel1 As PriviZo.Windows.Controls.ndLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ndPanel3 As PriviZo.Windows.Controls.ndLayoutPanel
    Friend WithEvents pnlTools As System.Windows.Forms.Panel
    Friend WithEvents ndButton3 As PriviZo.Windows.Controls.ndButton
    Friend WithEvents ndButton1 As PriviZo.Windows.Controls.ndButton
    Friend WithEvents Spliter As System.Windows.Forms.PictureBox
    Friend WithEvents ndButton4 As PriviZo.Windows.Controls.ndButton
    Friend WithEvents ndButton2 As PriviZo.Windows.Controls.ndButton
    Friend WithEvents lbl_Status_Left As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlStatus As PriviZo.Windows.Controls.ndLayoutPanel
    Friend WithEvents lbl_Status_Right As PriviZo.Windows.Controls.ndLabel
    Friend WithEvents ndPanel2 As PriviZo.Windows.Controls.ndLayoutPanel

End Class
