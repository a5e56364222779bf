<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CategoryAddForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CategoryAddForm))
        Me.nd_btn_save = New PriviZo.Windows.Controls.ndButton
        Me.btn_exit = New PriviZo.Windows.Controls.ndButton
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nd_btn_save, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_exit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(342, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(39, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(313, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(29, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(282, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(31, 21)
        '
        'nd_btn_save
        '
        Me.nd_btn_save.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nd_btn_save.BackColor = System.Drawing.Color.Transparent
        Me.nd_btn_save.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.nd_btn_save.Location = New System.Drawing.Point(223, 165)
        Me.nd_btn_save.Name = "nd_btn_save"
        Me.nd_btn_save.ndAutoSize = False
        Me.nd_btn_save.ndIconHoldPlace = True
        Me.nd_btn_save.ndIconImage = Nothing
        Me.nd_btn_save.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.nd_btn_save.ndIconMore = False
        Me.nd_btn_save.ndImageMouseDown = Nothing
        Me.nd_btn_save.ndImageMouseHover = Nothing
        Me.nd_btn_save.ndImageMouseLeave = Nothing
        Me.nd_btn_save.ndShowToolTipOnButton = False
        Me.nd_btn_save.ndSplit = "3,3,3,3"
        Me.nd_btn_save.ndText = "#确定"
        Me.nd_btn_save.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.nd_btn_save.ndTextColor = System.Drawing.Color.White
        Me.nd_btn_save.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.nd_btn_save.ndToolTip = ""
        Me.nd_btn_save.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.nd_btn_save.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.nd_btn_save.Size = New System.Drawing.Size(73, 26)
        Me.nd_btn_save.TabIndex = 39
        Me.nd_btn_save.TabStop = False
        '
        'btn_exit
        '
        Me.btn_exit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_exit.BackColor = System.Drawing.Color.Transparent
        Me.btn_exit.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_exit.Location = New System.Drawing.Point(302, 165)
        Me.btn_exit.Name = "btn_exit"
        Me.btn_exit.ndAutoSize = False
        Me.btn_exit.ndIconHoldPlace = True
        Me.btn_exit.ndIconImage = Nothing
        Me.btn_exit.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_exit.ndIconMore = False
        Me.btn_exit.ndImageMouseDown = Nothing
        Me.btn_exit.ndImageMouseHover = Nothing
        Me.btn_exit.ndImageMouseLeave = Nothing
        Me.btn_exit.ndShowToolTipOnButton = False
        Me.btn_exit.ndSplit = "3,3,3,3"
        Me.btn_exit.ndText = "#关闭"
        Me.btn_exit.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_exit.ndTextColor = System.Drawing.Color.White
        Me.btn_exit.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_exit.ndToolTip = ""
        Me.btn_exit.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_exit.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_exit.Size = New System.Drawing.Size(73, 26)
        Me.btn_exit.TabIndex = 38
        Me.btn_exit.TabStop = False
        '
        'txtName
        '
        Me.txtName.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.txtName.Location = New System.Drawing.Point(88, 91)
        Me.txtName.MaxLength = 50
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(264, 21)
        Me.txtName.TabIndex = 43
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.Color.Transparent
        Me.lblName.Location = New System.Drawing.Point(12, 89)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(70, 23)
        Me.lblName.TabIndex = 42
        Me.lblName.Text = "#名称："
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CategoryAddForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.ClientSize = New System.Drawing.Size(391, 201)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.nd_btn_save)
        Me.Controls.Add(Me.btn_exit)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(160, 115)
        Me.Name = "CategoryAddForm"
        Me.ndGuiPositionData = "185,70,39,73"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "新建分类"
        Me.Controls.SetChildIndex(Me.btn_exit, 0)
        Me.Controls.SetChildIndex(Me.nd_btn_save, 0)
        Me.Controls.SetChildIndex(Me.lblName, 0)
        Me.Controls.SetChildIndex(Me.txtName, 0)
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nd_btn_save, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_exit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nd_btn_save As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_exit As PriviZo.Windows.Controls.ndButton
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
End Class
