<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ndPictureItem
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.chkImage = New System.Windows.Forms.CheckBox
        Me.picImage = New System.Windows.Forms.PictureBox
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkImage
        '
        Me.chkImage.AutoSize = True
        Me.chkImage.FlatAppearance.CheckedBackColor = System.Drawing.Color.White
        Me.chkImage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkImage.Location = New System.Drawing.Point(0, 0)
        Me.chkImage.Name = "chkImage"
        Me.chkImage.Size = New System.Drawing.Size(12, 11)
        Me.chkImage.TabIndex = 3
        Me.chkImage.UseVisualStyleBackColor = True
        '
        'picImage
        '
        Me.picImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picImage.BackColor = System.Drawing.Color.White
        Me.picImage.Location = New System.Drawing.Point(5, 5)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(70, 70)
        Me.picImage.TabIndex = 2
        Me.picImage.TabStop = False
        '
        'ndPictureItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.chkImage)
        Me.Controls.Add(Me.picImage)
        Me.Name = "ndPictureItem"
        Me.Size = New System.Drawing.Size(80, 80)
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents chkImage As System.Windows.Forms.CheckBox
    Private WithEvents picImage As System.Windows.Forms.PictureBox

End Class
