<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ndSearch
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.IconButton = New System.Windows.Forms.PictureBox()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btn_clear = New PriviZo.Windows.Controls.ndButton()
        CType(Me.IconButton, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_clear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'IconButton
        '
        Me.IconButton.BackColor = System.Drawing.Color.Transparent
        Me.IconButton.Image = My.Resources.Resources.SearchIcon1
        Me.IconButton.Location = New System.Drawing.Point(12, 8)
        Me.IconButton.Name = "IconButton"
        Me.IconButton.Size = New System.Drawing.Size(18, 14)
        Me.IconButton.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.IconButton.TabIndex = 0
        Me.IconButton.TabStop = False
        '
        'txtSearch
        '
        Me.txtSearch.BackColor = System.Drawing.Color.White
        Me.txtSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSearch.Location = New System.Drawing.Point(36, 8)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(80, 14)
        Me.txtSearch.TabIndex = 1
        '
        'Timer1
        '
        '
        'btn_clear
        '
        Me.btn_clear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_clear.BackColor = System.Drawing.Color.Transparent
        Me.btn_clear.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_clear.Location = New System.Drawing.Point(127, 8)
        Me.btn_clear.Name = "btn_clear"
        Me.btn_clear.ndAutoSize = True
        Me.btn_clear.ndIconHoldPlace = True
        Me.btn_clear.ndIconImage = Nothing
        Me.btn_clear.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_clear.ndIconMore = False
        Me.btn_clear.ndImageMouseDown = My.Resources.Resources.Clear_d
        Me.btn_clear.ndImageMouseHover = My.Resources.Resources.Clear
        Me.btn_clear.ndImageMouseLeave = My.Resources.Resources.Clear
        Me.btn_clear.ndShowToolTipOnButton = False
        Me.btn_clear.ndSplit = "3,3,3,3"
        Me.btn_clear.ndText = ""
        Me.btn_clear.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_clear.ndTextColor = System.Drawing.Color.White
        Me.btn_clear.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_clear.ndToolTip = ""
        Me.btn_clear.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_clear.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_clear.Size = New System.Drawing.Size(14, 14)
        Me.btn_clear.TabIndex = 2
        Me.btn_clear.TabStop = False
        '
        'ndSearch
        '
        Me.BackgroundImage = My.Resources.Resources.Search
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Controls.Add(Me.btn_clear)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.IconButton)
        Me.Name = "ndSearch"
        Me.Size = New System.Drawing.Size(155, 37)
        CType(Me.IconButton, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_clear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents IconButton As System.Windows.Forms.PictureBox
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btn_clear As PriviZo.Windows.Controls.ndButton

End Class
