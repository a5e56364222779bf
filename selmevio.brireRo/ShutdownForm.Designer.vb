<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShutdownForm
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

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShutdownForm))
        Me.pnl_Shutdown = New PriviZo.Windows.Controls.ndPanel(Me.components)
        Me.btn_shutdown_Confirm = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.pnl_Reboot = New PriviZo.Windows.Controls.ndPanel(Me.components)
        Me.btn_reboot_Confirm = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btn_shutdown = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btn_reboot = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.pnl_Func1 = New PriviZo.Windows.Controls.ndPanel(Me.components)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_Shutdown.SuspendLayout()
        CType(Me.btn_shutdown_Confirm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_Reboot.SuspendLayout()
        CType(Me.btn_reboot_Confirm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_shutdown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_reboot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_Func1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(364, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(21, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(343, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(21, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(322, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(21, 21)
        '
        'pnl_Shutdown
        '
        Me.pnl_Shutdown.BackColor = System.Drawing.Color.Transparent
        Me.pnl_Shutdown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnl_Shutdown.Controls.Add(Me.btn_shutdown_Confirm)
        Me.pnl_Shutdown.Location = New System.Drawing.Point(101, 206)
        Me.pnl_Shutdown.Name = "pnl_Shutdown"
        Me.pnl_Shutdown.ndBackgroundImage = Nothing
        Me.pnl_Shutdown.ndGuiPositionData = "0,0,0,0"
        Me.pnl_Shutdown.Size = New System.Drawing.Size(205, 98)
        Me.pnl_Shutdown.TabIndex = 48
        '
        'btn_shutdown_Confirm
        '
        Me.btn_shutdown_Confirm.BackColor = System.Drawing.Color.Transparent
        Me.btn_shutdown_Confirm.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_shutdown_Confirm.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_shutdown_Confirm.Image = CType(resources.GetObject("btn_shutdown_Confirm.Image"), System.Drawing.Image)
        Me.btn_shutdown_Confirm.LabelFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_shutdown_Confirm.LabelText = "#确认关机"
        Me.btn_shutdown_Confirm.LabelTextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_shutdown_Confirm.LabelTextColor = System.Drawing.Color.White
        Me.btn_shutdown_Confirm.Location = New System.Drawing.Point(64, 10)
        Me.btn_shutdown_Confirm.MouseDownImage = CType(resources.GetObject("btn_shutdown_Confirm.MouseDownImage"), System.Drawing.Image)
        Me.btn_shutdown_Confirm.MouseHoverImage = CType(resources.GetObject("btn_shutdown_Confirm.MouseHoverImage"), System.Drawing.Image)
        Me.btn_shutdown_Confirm.MouseLeaveImage = CType(resources.GetObject("btn_shutdown_Confirm.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_shutdown_Confirm.Name = "btn_shutdown_Confirm"
        Me.btn_shutdown_Confirm.ndAutoSize = True
        Me.btn_shutdown_Confirm.ndGuiPositionData = "0,0,0,0"
        Me.btn_shutdown_Confirm.Size = New System.Drawing.Size(64, 76)
        Me.btn_shutdown_Confirm.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.btn_shutdown_Confirm.TabIndex = 2
        Me.btn_shutdown_Confirm.TabStop = False
        '
        'pnl_Reboot
        '
        Me.pnl_Reboot.BackColor = System.Drawing.Color.Transparent
        Me.pnl_Reboot.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnl_Reboot.Controls.Add(Me.btn_reboot_Confirm)
        Me.pnl_Reboot.Location = New System.Drawing.Point(328, 206)
        Me.pnl_Reboot.Name = "pnl_Reboot"
        Me.pnl_Reboot.ndBackgroundImage = Nothing
        Me.pnl_Reboot.ndGuiPositionData = "0,0,0,0"
        Me.pnl_Reboot.Size = New System.Drawing.Size(205, 98)
        Me.pnl_Reboot.TabIndex = 48
        '
        'btn_reboot_Confirm
        '
        Me.btn_reboot_Confirm.BackColor = System.Drawing.Color.Transparent
        Me.btn_reboot_Confirm.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_reboot_Confirm.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_reboot_Confirm.Image = CType(resources.GetObject("btn_reboot_Confirm.Image"), System.Drawing.Image)
        Me.btn_reboot_Confirm.LabelFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_reboot_Confirm.LabelText = "#确认重启"
        Me.btn_reboot_Confirm.LabelTextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_reboot_Confirm.LabelTextColor = System.Drawing.Color.White
        Me.btn_reboot_Confirm.Location = New System.Drawing.Point(64, 10)
        Me.btn_reboot_Confirm.MouseDownImage = CType(resources.GetObject("btn_reboot_Confirm.MouseDownImage"), System.Drawing.Image)
        Me.btn_reboot_Confirm.MouseHoverImage = CType(resources.GetObject("btn_reboot_Confirm.MouseHoverImage"), System.Drawing.Image)
        Me.btn_reboot_Confirm.MouseLeaveImage = CType(resources.GetObject("btn_reboot_Confirm.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_reboot_Confirm.Name = "btn_reboot_Confirm"
        Me.btn_reboot_Confirm.ndAutoSize = True
        Me.btn_reboot_Confirm.ndGuiPositionData = "0,0,0,0"
        Me.btn_reboot_Confirm.Size = New System.Drawing.Size(64, 76)
        Me.btn_reboot_Confirm.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.btn_reboot_Confirm.TabIndex = 1
        Me.btn_reboot_Confirm.TabStop = False
        '
        'btn_shutdown
        '
        Me.btn_shutdown.BackColor = System.Drawing.Color.Transparent
        Me.btn_shutdown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_shutdown.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_shutdown.Image = CType(resources.GetObject("btn_shutdown.Image"), System.Drawing.Image)
        Me.btn_shutdown.LabelFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_shutdown.LabelText = "#关机"
        Me.btn_shutdown.LabelTextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_shutdown.LabelTextColor = System.Drawing.Color.White
        Me.btn_shutdown.Location = New System.Drawing.Point(119, 9)
        Me.btn_shutdown.MouseDownImage = CType(resources.GetObject("btn_shutdown.MouseDownImage"), System.Drawing.Image)
        Me.btn_shutdown.MouseHoverImage = CType(resources.GetObject("btn_shutdown.MouseHoverImage"), System.Drawing.Image)
        Me.btn_shutdown.MouseLeaveImage = CType(resources.GetObject("btn_shutdown.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_shutdown.Name = "btn_shutdown"
        Me.btn_shutdown.ndAutoSize = False
        Me.btn_shutdown.ndGuiPositionData = "20,9,20,9"
        Me.btn_shutdown.Size = New System.Drawing.Size(64, 76)
        Me.btn_shutdown.TabIndex = 2
        Me.btn_shutdown.TabStop = False
        '
        'btn_reboot
        '
        Me.btn_reboot.BackColor = System.Drawing.Color.Transparent
        Me.btn_reboot.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_reboot.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_reboot.Image = CType(resources.GetObject("btn_reboot.Image"), System.Drawing.Image)
        Me.btn_reboot.LabelFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_reboot.LabelText = "#重新启动"
        Me.btn_reboot.LabelTextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_reboot.LabelTextColor = System.Drawing.Color.White
        Me.btn_reboot.Location = New System.Drawing.Point(21, 9)
        Me.btn_reboot.MouseDownImage = CType(resources.GetObject("btn_reboot.MouseDownImage"), System.Drawing.Image)
        Me.btn_reboot.MouseHoverImage = CType(resources.GetObject("btn_reboot.MouseHoverImage"), System.Drawing.Image)
        Me.btn_reboot.MouseLeaveImage = CType(resources.GetObject("btn_reboot.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_reboot.Name = "btn_reboot"
        Me.btn_reboot.ndAutoSize = True
        Me.btn_reboot.ndGuiPositionData = "0,0,0,0"
        Me.btn_reboot.Size = New System.Drawing.Size(64, 76)
        Me.btn_reboot.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.btn_reboot.TabIndex = 1
        Me.btn_reboot.TabStop = False
        '
        'pnl_Func1
        '
        Me.pnl_Func1.BackColor = System.Drawing.Color.Transparent
        Me.pnl_Func1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.pnl_Func1.Controls.Add(Me.btn_reboot)
        Me.pnl_Func1.Controls.Add(Me.btn_shutdown)
        Me.pnl_Func1.Location = New System.Drawing.Point(101, 83)
        Me.pnl_Func1.Name = "pnl_Func1"
        Me.pnl_Func1.ndBackgroundImage = Nothing
        Me.pnl_Func1.ndGuiPositionData = "0,0,0,0"
        Me.pnl_Func1.Size = New System.Drawing.Size(191, 91)
        Me.pnl_Func1.TabIndex = 48
        '
        'ShutdownForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 226)
        Me.Controls.Add(Me.pnl_Func1)
        Me.Controls.Add(Me.pnl_Shutdown)
        Me.Controls.Add(Me.pnl_Reboot)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ShutdownForm"
        Me.ndGuiPositionData = "185,70,39,73"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        Me.TransparencyKey = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(198, Byte), Integer))
        Me.Controls.SetChildIndex(Me.pnl_Reboot, 0)
        Me.Controls.SetChildIndex(Me.pnl_Shutdown, 0)
        Me.Controls.SetChildIndex(Me.pnl_Func1, 0)
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Shutdown.ResumeLayout(False)
        Me.pnl_Shutdown.PerformLayout()
        CType(Me.btn_shutdown_Confirm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Reboot.ResumeLayout(False)
        Me.pnl_Reboot.PerformLayout()
        CType(Me.btn_reboot_Confirm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_shutdown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_reboot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Func1.ResumeLayout(False)
        Me.pnl_Func1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnl_Shutdown As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents btn_shutdown_Confirm As selmevio.ndWin32.ndPictureButton
    Friend WithEvents pnl_Reboot As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents btn_reboot_Confirm As selmevio.ndWin32.ndPictureButton
    Friend WithEvents btn_shutdown As selmevio.ndWin32.ndPictureButton
    Friend WithEvents btn_reboot As selmevio.ndWin32.ndPictureButton
    Friend WithEvents pnl_Func1 As PriviZo.Windows.Controls.ndPanel
End Class
