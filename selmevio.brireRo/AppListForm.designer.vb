<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppListForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppListForm))
        Me.lvwList = New System.Windows.Forms.ListView
        Me.pnlToolbar = New PriviZo.Windows.Controls.ndPanel
        Me.btnRestoreList = New PriviZo.Windows.Controls.ndButton
        Me.btn_Info = New PriviZo.Windows.Controls.ndButton
        Me.btnBackupList = New PriviZo.Windows.Controls.ndButton
        Me.btn_UnInstall = New PriviZo.Windows.Controls.ndButton
        Me.lbl_Description = New PriviZo.Windows.Controls.ndLabel
        Me.picIcon = New System.Windows.Forms.PictureBox
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlToolbar.SuspendLayout()
        CType(Me.btnRestoreList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Info, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnBackupList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_UnInstall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(507, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(21, 21)
        Me.btn_close.Visible = False
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(507, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(21, 21)
        Me.btn_maximize.Visible = False
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(486, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(21, 21)
        Me.btn_minimize.Visible = False
        '
        'lvwList
        '
        Me.lvwList.BackColor = System.Drawing.Color.White
        Me.lvwList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwList.Location = New System.Drawing.Point(0, 0)
        Me.lvwList.Name = "lvwList"
        Me.lvwList.Size = New System.Drawing.Size(538, 519)
        Me.lvwList.TabIndex = 3
        Me.lvwList.UseCompatibleStateImageBehavior = False
        '
        'pnlToolbar
        '
        Me.pnlToolbar.Controls.Add(Me.btnRestoreList)
        Me.pnlToolbar.Controls.Add(Me.btn_Info)
        Me.pnlToolbar.Controls.Add(Me.btnBackupList)
        Me.pnlToolbar.Controls.Add(Me.btn_UnInstall)
        Me.pnlToolbar.Controls.Add(Me.lbl_Description)
        Me.pnlToolbar.Controls.Add(Me.picIcon)
        Me.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlToolbar.Location = New System.Drawing.Point(0, 519)
        Me.pnlToolbar.Name = "pnlToolbar"
        Me.pnlToolbar.ndSplit = "1,5,1,1"
        Me.pnlToolbar.Size = New System.Drawing.Size(538, 73)
        Me.pnlToolbar.SizeMode = PriviZo.Windows.Controls.ndPanel.ndSizeMode.AutoSize
        Me.pnlToolbar.TabIndex = 2
        '
        'btnRestoreList
        '
        Me.btnRestoreList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRestoreList.BackColor = System.Drawing.Color.Transparent
        Me.btnRestoreList.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnRestoreList.Location = New System.Drawing.Point(229, 36)
        Me.btnRestoreList.Name = "btnRestoreList"
        Me.btnRestoreList.ndAutoSize = False
        Me.btnRestoreList.ndIconHoldPlace = True
        Me.btnRestoreList.ndIconImage = Nothing
        Me.btnRestoreList.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRestoreList.ndIconMore = False
        Me.btnRestoreList.ndImageMouseDown = Nothing
        Me.btnRestoreList.ndImageMouseHover = Nothing
        Me.btnRestoreList.ndImageMouseLeave = Nothing
        Me.btnRestoreList.ndShowToolTipOnButton = False
        Me.btnRestoreList.ndSplit = "3,3,3,3"
        Me.btnRestoreList.ndText = "#恢复程序"
        Me.btnRestoreList.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRestoreList.ndTextColor = System.Drawing.Color.White
        Me.btnRestoreList.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnRestoreList.ndToolTip = ""
        Me.btnRestoreList.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnRestoreList.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnRestoreList.Size = New System.Drawing.Size(95, 25)
        Me.btnRestoreList.TabIndex = 108
        Me.btnRestoreList.TabStop = False
        '
        'btn_Info
        '
        Me.btn_Info.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_Info.BackColor = System.Drawing.Color.Transparent
        Me.btn_Info.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Info.Location = New System.Drawing.Point(433, 36)
        Me.btn_Info.Name = "btn_Info"
        Me.btn_Info.ndAutoSize = False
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
        Me.btn_Info.ndTextColor = System.Drawing.Color.White
        Me.btn_Info.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Info.ndToolTip = ""
        Me.btn_Info.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_Info.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Info.Size = New System.Drawing.Size(95, 25)
        Me.btn_Info.TabIndex = 108
        Me.btn_Info.TabStop = False
        '
        'btnBackupList
        '
        Me.btnBackupList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBackupList.BackColor = System.Drawing.Color.Transparent
        Me.btnBackupList.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnBackupList.Location = New System.Drawing.Point(128, 36)
        Me.btnBackupList.Name = "btnBackupList"
        Me.btnBackupList.ndAutoSize = False
        Me.btnBackupList.ndIconHoldPlace = True
        Me.btnBackupList.ndIconImage = Nothing
        Me.btnBackupList.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBackupList.ndIconMore = False
        Me.btnBackupList.ndImageMouseDown = Nothing
        Me.btnBackupList.ndImageMouseHover = Nothing
        Me.btnBackupList.ndImageMouseLeave = Nothing
        Me.btnBackupList.ndShowToolTipOnButton = False
        Me.btnBackupList.ndSplit = "3,3,3,3"
        Me.btnBackupList.ndText = "#备份程序"
        Me.btnBackupList.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBackupList.ndTextColor = System.Drawing.Color.White
        Me.btnBackupList.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnBackupList.ndToolTip = ""
        Me.btnBackupList.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnBackupList.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnBackupList.Size = New System.Drawing.Size(95, 25)
        Me.btnBackupList.TabIndex = 108
        Me.btnBackupList.TabStop = False
        '
        'btn_UnInstall
        '
        Me.btn_UnInstall.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_UnInstall.BackColor = System.Drawing.Color.Transparent
        Me.btn_UnInstall.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_UnInstall.Location = New System.Drawing.Point(332, 36)
        Me.btn_UnInstall.Name = "btn_UnInstall"
        Me.btn_UnInstall.ndAutoSize = False
        Me.btn_UnInstall.ndIconHoldPlace = True
        Me.btn_UnInstall.ndIconImage = Nothing
        Me.btn_UnInstall.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_UnInstall.ndIconMore = False
        Me.btn_UnInstall.ndImageMouseDown = Nothing
        Me.btn_UnInstall.ndImageMouseHover = Nothing
        Me.btn_UnInstall.ndImageMouseLeave = Nothing
        Me.btn_UnInstall.ndShowToolTipOnButton = False
        Me.btn_UnInstall.ndSplit = "3,3,3,3"
        Me.btn_UnInstall.ndText = "#卸载"
        Me.btn_UnInstall.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_UnInstall.ndTextColor = System.Drawing.Color.White
        Me.btn_UnInstall.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_UnInstall.ndToolTip = ""
        Me.btn_UnInstall.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_UnInstall.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_UnInstall.Size = New System.Drawing.Size(95, 25)
        Me.btn_UnInstall.TabIndex = 108
        Me.btn_UnInstall.TabStop = False
        '
        'lbl_Description
        '
        Me.lbl_Description.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lbl_Description.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Description.ForeColor = System.Drawing.Color.White
        Me.lbl_Description.Location = New System.Drawing.Point(67, 7)
        Me.lbl_Description.Name = "lbl_Description"
        Me.lbl_Description.ndAutoSize = False
        Me.lbl_Description.ndHideImage = False
        Me.lbl_Description.ndIconImage = Nothing
        Me.lbl_Description.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_Description.ndShadow = False
        Me.lbl_Description.Size = New System.Drawing.Size(33, 60)
        Me.lbl_Description.TabIndex = 30
        '
        'picIcon
        '
        Me.picIcon.BackColor = System.Drawing.Color.Transparent
        Me.picIcon.Location = New System.Drawing.Point(10, 7)
        Me.picIcon.Name = "picIcon"
        Me.picIcon.Size = New System.Drawing.Size(48, 48)
        Me.picIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picIcon.TabIndex = 29
        Me.picIcon.TabStop = False
        '
        'AppListForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.ClientSize = New System.Drawing.Size(538, 592)
        Me.CloseBox = False
        Me.Controls.Add(Me.lvwList)
        Me.Controls.Add(Me.pnlToolbar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppListForm"
        Me.Controls.SetChildIndex(Me.pnlToolbar, 0)
        Me.Controls.SetChildIndex(Me.lvwList, 0)
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlToolbar.ResumeLayout(False)
        CType(Me.btnRestoreList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Info, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnBackupList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_UnInstall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvwList As System.Windows.Forms.ListView
    Friend WithEvents pnlToolbar As PriviZo.Windows.Controls.ndPanel
    Friend WithEvents picIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_Description As PriviZo.Windows.Controls.ndLabel
    Private WithEvents btn_Info As PriviZo.Windows.Controls.ndButton
    Private WithEvents btn_UnInstall As PriviZo.Windows.Controls.ndButton
    Private WithEvents btnRestoreList As PriviZo.Windows.Controls.ndButton
    Private WithEvents btnBackupList As PriviZo.Windows.Controls.ndButton
End Class
