Imports selmevio.ndWin32
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProcessForm
    Inherits GuiBaseForm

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProcessForm))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnExit = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btnKill = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btnShow = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btnRefresh = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.NdLayoutContainer1 = New PriviZo.Windows.Controls.ndLayoutContainer()
        Me.ndtvwTree = New PriviZo.Windows.Controls.ndTreeView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lvwList = New System.Windows.Forms.ListView()
        Me.PID = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnExit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnKill, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnShow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NdLayoutContainer1.Panel1.SuspendLayout()
        Me.NdLayoutContainer1.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(769, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(21, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(748, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(21, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(727, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(21, 21)
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "arrow.gif")
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "iPhone.ico")
        Me.ImageList2.Images.SetKeyName(1, "FolderClose")
        Me.ImageList2.Images.SetKeyName(2, "FolderOpen")
        Me.ImageList2.Images.SetKeyName(3, "files")
        Me.ImageList2.Images.SetKeyName(4, "process.png")
        Me.ImageList2.Images.SetKeyName(5, "task.png")
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.BackColor = System.Drawing.Color.Transparent
        Me.btnExit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExit.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnExit.Image = Nothing
        Me.btnExit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnExit.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnExit.LabelText = "Exit"
        Me.btnExit.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnExit.LabelTextColor = System.Drawing.Color.White
        Me.btnExit.Location = New System.Drawing.Point(715, 562)
        Me.btnExit.MouseDownImage = Nothing
        Me.btnExit.MouseHoverImage = Nothing
        Me.btnExit.MouseLeaveImage = Nothing
        Me.btnExit.Name = "btnExit"
        Me.btnExit.ndAutoSize = False
        Me.btnExit.ndGuiPositionData = "20,9,20,9"
        Me.btnExit.Size = New System.Drawing.Size(73, 26)
        Me.btnExit.TabIndex = 104
        Me.btnExit.TabStop = False
        '
        'btnKill
        '
        Me.btnKill.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.btnKill.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnKill.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnKill.Image = Nothing
        Me.btnKill.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnKill.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnKill.LabelText = "Terminate"
        Me.btnKill.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnKill.LabelTextColor = System.Drawing.Color.White
        Me.btnKill.Location = New System.Drawing.Point(297, 60)
        Me.btnKill.MouseDownImage = Nothing
        Me.btnKill.MouseHoverImage = Nothing
        Me.btnKill.MouseLeaveImage = Nothing
        Me.btnKill.Name = "btnKill"
        Me.btnKill.ndAutoSize = False
        Me.btnKill.ndGuiPositionData = "20,9,20,9"
        Me.btnKill.Size = New System.Drawing.Size(73, 23)
        Me.btnKill.TabIndex = 104
        Me.btnKill.TabStop = False
        '
        'btnShow
        '
        Me.btnShow.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.btnShow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShow.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnShow.Image = Nothing
        Me.btnShow.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnShow.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnShow.LabelText = "Display"
        Me.btnShow.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnShow.LabelTextColor = System.Drawing.Color.White
        Me.btnShow.Location = New System.Drawing.Point(219, 60)
        Me.btnShow.MouseDownImage = Nothing
        Me.btnShow.MouseHoverImage = Nothing
        Me.btnShow.MouseLeaveImage = Nothing
        Me.btnShow.Name = "btnShow"
        Me.btnShow.ndAutoSize = False
        Me.btnShow.ndGuiPositionData = "20,9,20,9"
        Me.btnShow.Size = New System.Drawing.Size(73, 23)
        Me.btnShow.TabIndex = 104
        Me.btnShow.TabStop = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(167, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.btnRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefresh.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.btnRefresh.Image = Nothing
        Me.btnRefresh.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnRefresh.LabelFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnRefresh.LabelText = "Refresh"
        Me.btnRefresh.LabelTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefresh.LabelTextColor = System.Drawing.Color.White
        Me.btnRefresh.Location = New System.Drawing.Point(17, 60)
        Me.btnRefresh.MouseDownImage = Nothing
        Me.btnRefresh.MouseHoverImage = Nothing
        Me.btnRefresh.MouseLeaveImage = Nothing
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.ndAutoSize = False
        Me.btnRefresh.ndGuiPositionData = "20,9,20,9"
        Me.btnRefresh.Size = New System.Drawing.Size(73, 23)
        Me.btnRefresh.TabIndex = 104
        Me.btnRefresh.TabStop = False
        '
        'NdLayoutContainer1
        '
        Me.NdLayoutContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NdLayoutContainer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.NdLayoutContainer1.Button1 = False
        Me.NdLayoutContainer1.Button1Enabled = False
        Me.NdLayoutContainer1.Button2 = False
        Me.NdLayoutContainer1.Button2Enabled = False
        Me.NdLayoutContainer1.Button3 = False
        Me.NdLayoutContainer1.Button3Enabled = False
        Me.NdLayoutContainer1.Button4 = False
        Me.NdLayoutContainer1.Button4Enabled = False
        Me.NdLayoutContainer1.InfoPanelVisible = False
        Me.NdLayoutContainer1.Location = New System.Drawing.Point(17, 88)
        Me.NdLayoutContainer1.Name = "NdLayoutContainer1"
        Me.NdLayoutContainer1.ndInfoTitle = "Title"
        Me.NdLayoutContainer1.ndStatusLeft = ""
        Me.NdLayoutContainer1.ndStatusRight = ""
        Me.NdLayoutContainer1.ndStatusRightIcon = Nothing
        Me.NdLayoutContainer1.ndStatusRightVisible = False
        Me.NdLayoutContainer1.Padding = New System.Windows.Forms.Padding(1)
        '
        'NdLayoutContainer1.Panel1
        '
        Me.NdLayoutContainer1.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.NdLayoutContainer1.Panel1.Controls.Add(Me.ndtvwTree)
        Me.NdLayoutContainer1.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.NdLayoutContainer1.Panel1.Margin = New System.Windows.Forms.Padding(0)
        Me.NdLayoutContainer1.Panel1.Name = "Panel1"
        Me.NdLayoutContainer1.Panel1.Size = New System.Drawing.Size(200, 432)
        Me.NdLayoutContainer1.Panel1.TabIndex = 0
        Me.NdLayoutContainer1.Panel1Width = 200
        '
        'NdLayoutContainer1.Panel2
        '
        Me.NdLayoutContainer1.Panel2.BackColor = System.Drawing.Color.White
        Me.NdLayoutContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.NdLayoutContainer1.Panel2.Location = New System.Drawing.Point(1, 0)
        Me.NdLayoutContainer1.Panel2.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.NdLayoutContainer1.Panel2.Name = "Panel2"
        Me.NdLayoutContainer1.Panel2.Size = New System.Drawing.Size(563, 455)
        Me.NdLayoutContainer1.Panel2.TabIndex = 1
        '
        'NdLayoutContainer1.Panel3
        '
        Me.NdLayoutContainer1.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.NdLayoutContainer1.Panel3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NdLayoutContainer1.Panel3.Location = New System.Drawing.Point(0, 433)
        Me.NdLayoutContainer1.Panel3.Margin = New System.Windows.Forms.Padding(0, 1, 0, 0)
        Me.NdLayoutContainer1.Panel3.Name = "Panel3"
        Me.NdLayoutContainer1.Panel3.Size = New System.Drawing.Size(200, 1)
        Me.NdLayoutContainer1.Panel3.TabIndex = 3
        '
        'NdLayoutContainer1.PanelStatus
        '
        Me.NdLayoutContainer1.PanelStatus.BackgroundImage = CType(resources.GetObject("NdLayoutContainer1.PanelStatus.BackgroundImage"), System.Drawing.Image)
        Me.NdLayoutContainer1.PanelStatus.Location = New System.Drawing.Point(1, 455)
        Me.NdLayoutContainer1.PanelStatus.Margin = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.NdLayoutContainer1.PanelStatus.Name = "PanelStatus"
        Me.NdLayoutContainer1.PanelStatus.Size = New System.Drawing.Size(563, 1)
        Me.NdLayoutContainer1.PanelStatus.TabIndex = 6
        Me.NdLayoutContainer1.Size = New System.Drawing.Size(766, 457)
        Me.NdLayoutContainer1.TabIndex = 106
        '
        'ndtvwTree
        '
        Me.ndtvwTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ndtvwTree.AutoScroll = True
        Me.ndtvwTree.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.ndtvwTree.ImageList = Me.ImageList2
        Me.ndtvwTree.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.ndtvwTree.Location = New System.Drawing.Point(0, 0)
        Me.ndtvwTree.Name = "ndtvwTree"
        Me.ndtvwTree.Size = New System.Drawing.Size(200, 432)
        Me.ndtvwTree.SuspendRefreshUI = False
        Me.ndtvwTree.TabIndex = 107
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.lvwList)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(564, 456)
        Me.Panel1.TabIndex = 3
        '
        'lvwList
        '
        Me.lvwList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwList.BackColor = System.Drawing.Color.White
        Me.lvwList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwList.FullRowSelect = True
        Me.lvwList.GridLines = True
        Me.lvwList.HideSelection = False
        Me.lvwList.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.lvwList.Location = New System.Drawing.Point(0, 0)
        Me.lvwList.MultiSelect = False
        Me.lvwList.Name = "lvwList"
        Me.lvwList.Size = New System.Drawing.Size(564, 456)
        Me.lvwList.SmallImageList = Me.ImageList1
        Me.lvwList.TabIndex = 2
        Me.lvwList.UseCompatibleStateImageBehavior = False
        Me.lvwList.View = System.Windows.Forms.View.Details
        '
        'PID
        '
        Me.PID.DisplayIndex = 0
        Me.PID.Text = "PID"
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.DisplayIndex = 1
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.DisplayIndex = 2
        Me.ColumnHeader2.Width = 330
        '
        'ProcessForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.ClientSize = New System.Drawing.Size(800, 600)
        Me.Controls.Add(Me.NdLayoutContainer1)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnShow)
        Me.Controls.Add(Me.btnKill)
        Me.Controls.Add(Me.btnRefresh)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "ProcessForm"
        Me.ndGuiPositionData = "185,70,39,73"
        Me.Resizeable = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Controls.SetChildIndex(Me.btnRefresh, 0)
        Me.Controls.SetChildIndex(Me.btnKill, 0)
        Me.Controls.SetChildIndex(Me.btnShow, 0)
        Me.Controls.SetChildIndex(Me.btnExit, 0)
        Me.Controls.SetChildIndex(Me.NdLayoutContainer1, 0)
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnExit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnKill, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnShow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NdLayoutContainer1.Panel1.ResumeLayout(False)
        Me.NdLayoutContainer1.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Private WithEvents btnExit As selmevio.ndWin32.ndPictureButton
    Private WithEvents btnKill As selmevio.ndWin32.ndPictureButton
    Private WithEvents btnShow As selmevio.ndWin32.ndPictureButton
    Private WithEvents btnRefresh As selmevio.ndWin32.ndPictureButton
    Friend WithEvents NdLayoutContainer1 As PriviZo.Windows.Controls.ndLayoutContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lvwList As System.Windows.Forms.ListView
    Friend WithEvents PID As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ndtvwTree As PriviZo.Windows.Controls.ndTreeView
End Class
