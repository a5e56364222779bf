<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CategoryManageForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CategoryManageForm))
        Me.ndLayout = New PriviZo.Windows.Controls.ndLayoutContainer
        Me.tvwList = New PriviZo.Windows.Controls.ndTreeView
        Me.lv_Manage = New System.Windows.Forms.ListView
        Me.btn_add = New PriviZo.Windows.Controls.ndButton
        Me.btn_Edit = New PriviZo.Windows.Controls.ndButton
        Me.btn_EditSofeware = New PriviZo.Windows.Controls.ndButton
        Me.btn_DeleteFile = New PriviZo.Windows.Controls.ndButton
        Me.btn_exit = New PriviZo.Windows.Controls.ndButton
        Me.btn_Delete = New PriviZo.Windows.Controls.ndButton
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ndLayout.Panel1.SuspendLayout()
        Me.ndLayout.Panel2.SuspendLayout()
        CType(Me.btn_add, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Edit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_EditSofeware, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_DeleteFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_exit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Delete, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(801, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(39, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(772, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(29, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(741, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(31, 21)
        '
        'ndLayout
        '
        Me.ndLayout.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ndLayout.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.ndLayout.Button1 = False
        Me.ndLayout.Button1Enabled = True
        Me.ndLayout.Button2 = False
        Me.ndLayout.Button2Enabled = True
        Me.ndLayout.Button3 = False
        Me.ndLayout.Button3Enabled = True
        Me.ndLayout.Button4 = False
        Me.ndLayout.Button4Enabled = True
        Me.ndLayout.InfoPanelVisible = False
        Me.ndLayout.Location = New System.Drawing.Point(16, 87)
        Me.ndLayout.Name = "ndLayout"
        Me.ndLayout.ndInfoTitle = "Title"
        Me.ndLayout.ndStatusLeft = ""
        Me.ndLayout.ndStatusRight = ""
        Me.ndLayout.ndStatusRightIcon = Nothing
        Me.ndLayout.ndStatusRightVisible = False
        Me.ndLayout.Padding = New System.Windows.Forms.Padding(1)
        '
        'ndLayout.Panel1
        '
        Me.ndLayout.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ndLayout.Panel1.Controls.Add(Me.tvwList)
        Me.ndLayout.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.ndLayout.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.ndLayout.Panel1.Name = "Panel1"
        Me.ndLayout.Panel1.Size = New System.Drawing.Size(200, 497)
        Me.ndLayout.Panel1.TabIndex = 0
        Me.ndLayout.Panel1Width = 200
        '
        'ndLayout.Panel2
        '
        Me.ndLayout.Panel2.BackColor = System.Drawing.Color.White
        Me.ndLayout.Panel2.Controls.Add(Me.lv_Manage)
        Me.ndLayout.Panel2.Location = New System.Drawing.Point(1, 0)
        Me.ndLayout.Panel2.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.ndLayout.Panel2.Name = "Panel2"
        Me.ndLayout.Panel2.Size = New System.Drawing.Size(616, 520)
        Me.ndLayout.Panel2.TabIndex = 1
        '
        'ndLayout.Panel3
        '
        Me.ndLayout.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.ndLayout.Panel3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ndLayout.Panel3.Location = New System.Drawing.Point(0, 498)
        Me.ndLayout.Panel3.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.ndLayout.Panel3.Name = "Panel3"
        Me.ndLayout.Panel3.Size = New System.Drawing.Size(200, 1)
        Me.ndLayout.Panel3.TabIndex = 3
        '
        'ndLayout.PanelStatus
        '
        Me.ndLayout.PanelStatus.BackgroundImage = CType(resources.GetObject("ndLayout.PanelStatus.BackgroundImage"), System.Drawing.Image)
        Me.ndLayout.PanelStatus.Location = New System.Drawing.Point(1, 520)
        Me.ndLayout.PanelStatus.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.ndLayout.PanelStatus.Name = "PanelStatus"
        Me.ndLayout.PanelStatus.Size = New System.Drawing.Size(616, 1)
        Me.ndLayout.PanelStatus.TabIndex = 6
        Me.ndLayout.Size = New System.Drawing.Size(819, 522)
        Me.ndLayout.TabIndex = 0
        '
        'tvwList
        '
        Me.tvwList.AutoScroll = True
        Me.tvwList.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.tvwList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvwList.ImageList = Nothing
        Me.tvwList.Location = New System.Drawing.Point(0, 0)
        Me.tvwList.Margin = New System.Windows.Forms.Padding(0)
        Me.tvwList.Name = "tvwList"
        Me.tvwList.Size = New System.Drawing.Size(200, 497)
        Me.tvwList.SuspendRefreshUI = False
        Me.tvwList.TabIndex = 0
        '
        'lv_Manage
        '
        Me.lv_Manage.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lv_Manage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lv_Manage.Location = New System.Drawing.Point(0, 0)
        Me.lv_Manage.Margin = New System.Windows.Forms.Padding(0)
        Me.lv_Manage.Name = "lv_Manage"
        Me.lv_Manage.Size = New System.Drawing.Size(616, 520)
        Me.lv_Manage.TabIndex = 0
        Me.lv_Manage.UseCompatibleStateImageBehavior = False
        '
        'btn_add
        '
        Me.btn_add.BackColor = System.Drawing.Color.Transparent
        Me.btn_add.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_add.Location = New System.Drawing.Point(16, 58)
        Me.btn_add.Name = "btn_add"
        Me.btn_add.ndAutoSize = False
        Me.btn_add.ndIconHoldPlace = True
        Me.btn_add.ndIconImage = Nothing
        Me.btn_add.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_add.ndIconMore = False
        Me.btn_add.ndImageMouseDown = Nothing
        Me.btn_add.ndImageMouseHover = Nothing
        Me.btn_add.ndImageMouseLeave = Nothing
        Me.btn_add.ndShowToolTipOnButton = False
        Me.btn_add.ndSplit = "3,3,3,3"
        Me.btn_add.ndText = "#新建分类"
        Me.btn_add.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_add.ndTextColor = System.Drawing.Color.White
        Me.btn_add.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_add.ndToolTip = ""
        Me.btn_add.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_add.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_add.Size = New System.Drawing.Size(102, 23)
        Me.btn_add.TabIndex = 14
        Me.btn_add.TabStop = False
        '
        'btn_Edit
        '
        Me.btn_Edit.BackColor = System.Drawing.Color.Transparent
        Me.btn_Edit.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Edit.Location = New System.Drawing.Point(121, 58)
        Me.btn_Edit.Name = "btn_Edit"
        Me.btn_Edit.ndAutoSize = False
        Me.btn_Edit.ndIconHoldPlace = True
        Me.btn_Edit.ndIconImage = Nothing
        Me.btn_Edit.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_Edit.ndIconMore = False
        Me.btn_Edit.ndImageMouseDown = Nothing
        Me.btn_Edit.ndImageMouseHover = Nothing
        Me.btn_Edit.ndImageMouseLeave = Nothing
        Me.btn_Edit.ndShowToolTipOnButton = False
        Me.btn_Edit.ndSplit = "3,3,3,3"
        Me.btn_Edit.ndText = "#重命名分类"
        Me.btn_Edit.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_Edit.ndTextColor = System.Drawing.Color.White
        Me.btn_Edit.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Edit.ndToolTip = ""
        Me.btn_Edit.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_Edit.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Edit.Size = New System.Drawing.Size(98, 23)
        Me.btn_Edit.TabIndex = 14
        Me.btn_Edit.TabStop = False
        '
        'btn_EditSofeware
        '
        Me.btn_EditSofeware.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_EditSofeware.BackColor = System.Drawing.Color.Transparent
        Me.btn_EditSofeware.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_EditSofeware.Location = New System.Drawing.Point(601, 58)
        Me.btn_EditSofeware.Name = "btn_EditSofeware"
        Me.btn_EditSofeware.ndAutoSize = False
        Me.btn_EditSofeware.ndIconHoldPlace = True
        Me.btn_EditSofeware.ndIconImage = Nothing
        Me.btn_EditSofeware.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_EditSofeware.ndIconMore = False
        Me.btn_EditSofeware.ndImageMouseDown = Nothing
        Me.btn_EditSofeware.ndImageMouseHover = Nothing
        Me.btn_EditSofeware.ndImageMouseLeave = Nothing
        Me.btn_EditSofeware.ndShowToolTipOnButton = False
        Me.btn_EditSofeware.ndSplit = "3,3,3,3"
        Me.btn_EditSofeware.ndText = "#重命名软件"
        Me.btn_EditSofeware.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_EditSofeware.ndTextColor = System.Drawing.Color.White
        Me.btn_EditSofeware.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_EditSofeware.ndToolTip = ""
        Me.btn_EditSofeware.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_EditSofeware.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_EditSofeware.Size = New System.Drawing.Size(98, 23)
        Me.btn_EditSofeware.TabIndex = 14
        Me.btn_EditSofeware.TabStop = False
        '
        'btn_DeleteFile
        '
        Me.btn_DeleteFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_DeleteFile.BackColor = System.Drawing.Color.Transparent
        Me.btn_DeleteFile.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_DeleteFile.Location = New System.Drawing.Point(704, 58)
        Me.btn_DeleteFile.Name = "btn_DeleteFile"
        Me.btn_DeleteFile.ndAutoSize = False
        Me.btn_DeleteFile.ndIconHoldPlace = True
        Me.btn_DeleteFile.ndIconImage = Nothing
        Me.btn_DeleteFile.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_DeleteFile.ndIconMore = False
        Me.btn_DeleteFile.ndImageMouseDown = Nothing
        Me.btn_DeleteFile.ndImageMouseHover = Nothing
        Me.btn_DeleteFile.ndImageMouseLeave = Nothing
        Me.btn_DeleteFile.ndShowToolTipOnButton = False
        Me.btn_DeleteFile.ndSplit = "3,3,3,3"
        Me.btn_DeleteFile.ndText = "#从此分类中移除"
        Me.btn_DeleteFile.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_DeleteFile.ndTextColor = System.Drawing.Color.White
        Me.btn_DeleteFile.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_DeleteFile.ndToolTip = ""
        Me.btn_DeleteFile.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_DeleteFile.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_DeleteFile.Size = New System.Drawing.Size(130, 23)
        Me.btn_DeleteFile.TabIndex = 14
        Me.btn_DeleteFile.TabStop = False
        '
        'btn_exit
        '
        Me.btn_exit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_exit.BackColor = System.Drawing.Color.Transparent
        Me.btn_exit.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_exit.Location = New System.Drawing.Point(761, 624)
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
        Me.btn_exit.ndText = "#关闭"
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
        'btn_Delete
        '
        Me.btn_Delete.BackColor = System.Drawing.Color.Transparent
        Me.btn_Delete.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Delete.Location = New System.Drawing.Point(222, 58)
        Me.btn_Delete.Name = "btn_Delete"
        Me.btn_Delete.ndAutoSize = False
        Me.btn_Delete.ndIconHoldPlace = True
        Me.btn_Delete.ndIconImage = Nothing
        Me.btn_Delete.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_Delete.ndIconMore = False
        Me.btn_Delete.ndImageMouseDown = Nothing
        Me.btn_Delete.ndImageMouseHover = Nothing
        Me.btn_Delete.ndImageMouseLeave = Nothing
        Me.btn_Delete.ndShowToolTipOnButton = False
        Me.btn_Delete.ndSplit = "3,3,3,3"
        Me.btn_Delete.ndText = "#删除分类"
        Me.btn_Delete.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn_Delete.ndTextColor = System.Drawing.Color.White
        Me.btn_Delete.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Delete.ndToolTip = ""
        Me.btn_Delete.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btn_Delete.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btn_Delete.Size = New System.Drawing.Size(100, 23)
        Me.btn_Delete.TabIndex = 14
        Me.btn_Delete.TabStop = False
        '
        'CategoryManageForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.ClientSize = New System.Drawing.Size(850, 660)
        Me.Controls.Add(Me.btn_exit)
        Me.Controls.Add(Me.btn_DeleteFile)
        Me.Controls.Add(Me.btn_EditSofeware)
        Me.Controls.Add(Me.btn_Delete)
        Me.Controls.Add(Me.btn_Edit)
        Me.Controls.Add(Me.btn_add)
        Me.Controls.Add(Me.ndLayout)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(160, 115)
        Me.Name = "CategoryManageForm"
        Me.ndGuiPositionData = "185,70,39,73"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "#分类管理"
        Me.Controls.SetChildIndex(Me.ndLayout, 0)
        Me.Controls.SetChildIndex(Me.btn_add, 0)
        Me.Controls.SetChildIndex(Me.btn_Edit, 0)
        Me.Controls.SetChildIndex(Me.btn_Delete, 0)
        Me.Controls.SetChildIndex(Me.btn_EditSofeware, 0)
        Me.Controls.SetChildIndex(Me.btn_DeleteFile, 0)
        Me.Controls.SetChildIndex(Me.btn_exit, 0)
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ndLayout.Panel1.ResumeLayout(False)
        Me.ndLayout.Panel2.ResumeLayout(False)
        CType(Me.btn_add, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Edit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_EditSofeware, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_DeleteFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_exit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Delete, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ndLayout As PriviZo.Windows.Controls.ndLayoutContainer
    Friend WithEvents btn_add As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_Edit As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_EditSofeware As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_DeleteFile As PriviZo.Windows.Controls.ndButton
    Friend WithEvents tvwList As PriviZo.Windows.Controls.ndTreeView
    Friend WithEvents lv_Manage As System.Windows.Forms.ListView
    Friend WithEvents btn_exit As PriviZo.Windows.Controls.ndButton
    Friend WithEvents btn_Delete As PriviZo.Windows.Controls.ndButton
End Class
