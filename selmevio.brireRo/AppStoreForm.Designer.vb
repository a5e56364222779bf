<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppStoreForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppStoreForm))
        Me.wbWebSite = New System.Windows.Forms.WebBrowser
        Me.NdPanel1 = New PriviZo.Windows.Controls.ndPanel
        Me.prgSingle = New PriviZo.Windows.Controls.ndProgressBar
        Me.lbl_info = New System.Windows.Forms.Label
        Me.ndLayout = New System.Windows.Forms.TableLayoutPanel
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NdPanel1.SuspendLayout()
        Me.ndLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(532, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(21, 21)
        Me.btn_close.Visible = False
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(532, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(21, 21)
        Me.btn_maximize.Visible = False
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(511, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(21, 21)
        Me.btn_minimize.Visible = False
        '
        'wbWebSite
        '
        Me.wbWebSite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbWebSite.Location = New System.Drawing.Point(0, 0)
        Me.wbWebSite.Margin = New System.Windows.Forms.Padding(0)
        Me.wbWebSite.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbWebSite.Name = "wbWebSite"
        Me.wbWebSite.Size = New System.Drawing.Size(563, 537)
        Me.wbWebSite.TabIndex = 0
        '
        'NdPanel1
        '
        Me.NdPanel1.BackgroundImage = CType(resources.GetObject("NdPanel1.BackgroundImage"), System.Drawing.Image)
        Me.NdPanel1.Controls.Add(Me.prgSingle)
        Me.NdPanel1.Controls.Add(Me.lbl_info)
        Me.NdPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NdPanel1.Location = New System.Drawing.Point(0, 537)
        Me.NdPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.NdPanel1.Name = "NdPanel1"
        Me.NdPanel1.ndBackgroundImage = Nothing
        Me.NdPanel1.ndSplit = "0,0,0,0"
        Me.NdPanel1.Size = New System.Drawing.Size(563, 23)
        Me.NdPanel1.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.ResetSize
        Me.NdPanel1.TabIndex = 1
        '
        'prgSingle
        '
        Me.prgSingle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgSingle.BackColor = System.Drawing.Color.Transparent
        Me.prgSingle.Location = New System.Drawing.Point(422, 4)
        Me.prgSingle.Maximum = CType(100, Long)
        Me.prgSingle.Minimum = CType(0, Long)
        Me.prgSingle.Name = "prgSingle"
        Me.prgSingle.Size = New System.Drawing.Size(137, 16)
        Me.prgSingle.StateText = ""
        Me.prgSingle.StateTextTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.prgSingle.TabIndex = 15
        Me.prgSingle.Text = "NdProgressBar1"
        Me.prgSingle.Value = CType(0, Long)
        '
        'lbl_info
        '
        Me.lbl_info.AutoSize = True
        Me.lbl_info.BackColor = System.Drawing.Color.Transparent
        Me.lbl_info.Location = New System.Drawing.Point(5, 5)
        Me.lbl_info.Name = "lbl_info"
        Me.lbl_info.Size = New System.Drawing.Size(77, 12)
        Me.lbl_info.TabIndex = 16
        Me.lbl_info.Text = "正在连接网络"
        '
        'ndLayout
        '
        Me.ndLayout.ColumnCount = 1
        Me.ndLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ndLayout.Controls.Add(Me.wbWebSite, 0, 0)
        Me.ndLayout.Controls.Add(Me.NdPanel1, 0, 1)
        Me.ndLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ndLayout.Location = New System.Drawing.Point(0, 0)
        Me.ndLayout.Name = "ndLayout"
        Me.ndLayout.RowCount = 2
        Me.ndLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ndLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.ndLayout.Size = New System.Drawing.Size(563, 560)
        Me.ndLayout.TabIndex = 2
        '
        'AppStoreForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.ClientSize = New System.Drawing.Size(563, 560)
        Me.CloseBox = False
        Me.Controls.Add(Me.ndLayout)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppStoreForm"
        Me.Controls.SetChildIndex(Me.ndLayout, 0)
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NdPanel1.ResumeLayout(False)
        Me.NdPanel1.PerformLayout()
        Me.ndLayout.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents wbWebSite As System.Windows.Forms.WebBrowser
    Friend WithEvents NdPanel1 As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents ndLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents prgSingle As PriviZo.Windows.Controls.ndProgressBar
    Friend WithEvents lbl_info As System.Windows.Forms.Label
End Class
