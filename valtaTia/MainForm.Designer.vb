<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.pic_Title = New System.Windows.Forms.PictureBox
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.pnl_Update = New System.Windows.Forms.Panel
        Me.btn_CodesUpdateNow = New System.Windows.Forms.Button
        Me.btn_UpdateLater = New System.Windows.Forms.Button
        Me.btn_UpdateNow = New System.Windows.Forms.Button
        Me.lbl_LocalUpdate = New System.Windows.Forms.Label
        Me.pnl_Download = New System.Windows.Forms.Panel
        Me.btn_Cancel = New System.Windows.Forms.Button
        Me.lblSingleProgress = New System.Windows.Forms.Label
        Me.pgbSingle = New System.Windows.Forms.ProgressBar
        CType(Me.pic_Title, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_Update.SuspendLayout()
        Me.pnl_Download.SuspendLayout()
        Me.SuspendLayout()
        '
        'pic_Title
        '
        Me.pic_Title.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pic_Title.Image = My.Resources.Resources.Launch
        Me.pic_Title.Location = New System.Drawing.Point(10, 12)
        Me.pic_Title.Name = "pic_Title"
        Me.pic_Title.Size = New System.Drawing.Size(454, 154)
        Me.pic_Title.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pic_Title.TabIndex = 14
        Me.pic_Title.TabStop = False
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        '
        'pnl_Update
        '
        Me.pnl_Update.Controls.Add(Me.btn_CodesUpdateNow)
        Me.pnl_Update.Controls.Add(Me.btn_UpdateLater)
        Me.pnl_Update.Controls.Add(Me.btn_UpdateNow)
        Me.pnl_Update.Controls.Add(Me.lbl_LocalUpdate)
        Me.pnl_Update.Location = New System.Drawing.Point(10, 286)
        Me.pnl_Update.Name = "pnl_Update"
        Me.pnl_Update.Size = New System.Drawing.Size(454, 108)
        Me.pnl_Update.TabIndex = 21
        '
        'btn_CodesUpdateNow
        '
        Me.btn_CodesUpdateNow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_CodesUpdateNow.Location = New System.Drawing.Point(222, 49)
        Me.btn_CodesUpdateNow.Name = "btn_CodesUpdateNow"
        Me.btn_CodesUpdateNow.Size = New System.Drawing.Size(107, 25)
        Me.btn_CodesUpdateNow.TabIndex = 20
        Me.btn_CodesUpdateNow.Text = "现在更新"
        Me.btn_CodesUpdateNow.UseVisualStyleBackColor = True
        '
        'btn_UpdateLater
        '
        Me.btn_UpdateLater.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_UpdateLater.Location = New System.Drawing.Point(335, 80)
        Me.btn_UpdateLater.Name = "btn_UpdateLater"
        Me.btn_UpdateLater.Size = New System.Drawing.Size(116, 25)
        Me.btn_UpdateLater.TabIndex = 19
        Me.btn_UpdateLater.Text = "稍后再升级"
        Me.btn_UpdateLater.UseVisualStyleBackColor = True
        '
        'btn_UpdateNow
        '
        Me.btn_UpdateNow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_UpdateNow.Location = New System.Drawing.Point(222, 80)
        Me.btn_UpdateNow.Name = "btn_UpdateNow"
        Me.btn_UpdateNow.Size = New System.Drawing.Size(107, 25)
        Me.btn_UpdateNow.TabIndex = 18
        Me.btn_UpdateNow.Text = "现在升级"
        Me.btn_UpdateNow.UseVisualStyleBackColor = True
        '
        'lbl_LocalUpdate
        '
        Me.lbl_LocalUpdate.AutoSize = True
        Me.lbl_LocalUpdate.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lbl_LocalUpdate.Location = New System.Drawing.Point(0, 9)
        Me.lbl_LocalUpdate.Name = "lbl_LocalUpdate"
        Me.lbl_LocalUpdate.Size = New System.Drawing.Size(83, 12)
        Me.lbl_LocalUpdate.TabIndex = 17
        Me.lbl_LocalUpdate.Text = "有了新的更新"
        '
        'pnl_Download
        '
        Me.pnl_Download.Controls.Add(Me.btn_Cancel)
        Me.pnl_Download.Controls.Add(Me.lblSingleProgress)
        Me.pnl_Download.Controls.Add(Me.pgbSingle)
        Me.pnl_Download.Location = New System.Drawing.Point(10, 172)
        Me.pnl_Download.Name = "pnl_Download"
        Me.pnl_Download.Size = New System.Drawing.Size(454, 108)
        Me.pnl_Download.TabIndex = 20
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Cancel.Location = New System.Drawing.Point(335, 80)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(116, 25)
        Me.btn_Cancel.TabIndex = 20
        Me.btn_Cancel.Text = "取消(&C)"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'lblSingleProgress
        '
        Me.lblSingleProgress.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblSingleProgress.Location = New System.Drawing.Point(0, 26)
        Me.lblSingleProgress.Name = "lblSingleProgress"
        Me.lblSingleProgress.Size = New System.Drawing.Size(451, 12)
        Me.lblSingleProgress.TabIndex = 17
        Me.lblSingleProgress.Text = "下载进度"
        '
        'pgbSingle
        '
        Me.pgbSingle.BackColor = System.Drawing.Color.White
        Me.pgbSingle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.pgbSingle.Location = New System.Drawing.Point(2, 46)
        Me.pgbSingle.Name = "pgbSingle"
        Me.pgbSingle.Size = New System.Drawing.Size(449, 21)
        Me.pgbSingle.TabIndex = 14
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(474, 409)
        Me.Controls.Add(Me.pnl_Update)
        Me.Controls.Add(Me.pnl_Download)
        Me.Controls.Add(Me.pic_Title)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "91手机助手更新程序"
        CType(Me.pic_Title, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Update.ResumeLayout(False)
        Me.pnl_Update.PerformLayout()
        Me.pnl_Download.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pic_Title As System.Windows.Forms.PictureBox
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents pnl_Update As System.Windows.Forms.Panel
    Friend WithEvents btn_CodesUpdateNow As System.Windows.Forms.Button
    Friend WithEvents btn_UpdateLater As System.Windows.Forms.Button
    Friend WithEvents btn_UpdateNow As System.Windows.Forms.Button
    Friend WithEvents lbl_LocalUpdate As System.Windows.Forms.Label
    Friend WithEvents pnl_Download As System.Windows.Forms.Panel
    Friend WithEvents btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents lblSingleProgress As System.Windows.Forms.Label
    Friend WithEvents pgbSingle As System.Windows.Forms.ProgressBar

End Class
