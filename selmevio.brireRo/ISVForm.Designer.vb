<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ISVForm
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ISVForm))
        Me.ndLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.wbWebSite = New System.Windows.Forms.WebBrowser()
        Me.NdPanel1 = New PriviZo.Windows.Controls.ndPanel()
        Me.prgSingle = New PriviZo.Windows.Controls.ndProgressBar()
        Me.lbl_info = New System.Windows.Forms.Label()
        Me.ndLayout.SuspendLayout()
        Me.NdPanel1.SuspendLayout()
        Me.SuspendLayout()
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
        Me.ndLayout.Size = New System.Drawing.Size(582, 513)
        Me.ndLayout.TabIndex = 3
        '
        'wbWebSite
        '
        Me.wbWebSite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbWebSite.Location = New System.Drawing.Point(0, 0)
        Me.wbWebSite.Margin = New System.Windows.Forms.Padding(0)
        Me.wbWebSite.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbWebSite.Name = "wbWebSite"
        Me.wbWebSite.Size = New System.Drawing.Size(582, 490)
        Me.wbWebSite.TabIndex = 0
        '
        'NdPanel1
        '
        Me.NdPanel1.BackgroundImage = CType(resources.GetObject("NdPanel1.BackgroundImage"), System.Drawing.Image)
        Me.NdPanel1.Controls.Add(Me.prgSingle)
        Me.NdPanel1.Controls.Add(Me.lbl_info)
        Me.NdPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NdPanel1.Location = New System.Drawing.Point(0, 490)
        Me.NdPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.NdPanel1.Name = "NdPanel1"
        Me.NdPanel1.ndBackgroundImage = Nothing
        Me.NdPanel1.ndSplit = "0,0,0,0"
        Me.NdPanel1.Size = New System.Drawing.Size(582, 23)
        Me.NdPanel1.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.Vertical
        Me.NdPanel1.TabIndex = 1
        '
        'prgSingle
        '
        Me.prgSingle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgSingle.BackColor = System.Drawing.Color.Transparent
        Me.prgSingle.Location = New System.Drawing.Point(422, 4)
        Me.prgSingle.Maximum = CType(100.0!, Long)
        Me.prgSingle.Minimum = CType(0.0!, Long)
        Me.prgSingle.Name = "prgSingle"
        Me.prgSingle.Size = New System.Drawing.Size(156, 16)
        Me.prgSingle.StateText = ""
        Me.prgSingle.StateTextTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.prgSingle.TabIndex = 15
        Me.prgSingle.Text = "NdProgressBar1"
        Me.prgSingle.Value = CType(0.0!, Long)
        '
        'lbl_info
        '
        Me.lbl_info.AutoSize = True
        Me.lbl_info.BackColor = System.Drawing.Color.Transparent
        Me.lbl_info.Location = New System.Drawing.Point(5, 5)
        Me.lbl_info.Name = "lbl_info"
        Me.lbl_info.Size = New System.Drawing.Size(83, 12)
        Me.lbl_info.TabIndex = 16
        Me.lbl_info.Text = "正在连接网络"
        '
        'ISVForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(582, 513)
        Me.Controls.Add(Me.ndLayout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "ISVForm"
        Me.Text = "ISVForm"
        Me.ndLayout.ResumeLayout(False)
        Me.NdPanel1.ResumeLayout(False)
        Me.NdPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ndLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents wbWebSite As System.Windows.Forms.WebBrowser
    Friend WithEvents NdPanel1 As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents prgSingle As PriviZo.Windows.Controls.ndProgressBar
    Friend WithEvents lbl_info As System.Windows.Forms.Label
End Class
