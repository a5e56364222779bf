<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoClearSMSForm
    Inherits selmevio.ndWin32.GuiBaseForm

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoClearSMSForm))
        Me.GroupBoxTime = New System.Windows.Forms.GroupBox()
        Me.DateTimePickerEnd = New System.Windows.Forms.DateTimePicker()
        Me.DateTimePickerStart = New System.Windows.Forms.DateTimePicker()
        Me.lblDateEnd = New System.Windows.Forms.Label()
        Me.lblDateStart = New System.Windows.Forms.Label()
        Me.btnClear = New PriviZo.Windows.Controls.ndButton()
        Me.GroupBoxType = New System.Windows.Forms.GroupBox()
        Me.NdProgressBar = New PriviZo.Windows.Controls.ndProgressBar()
        Me.chkDel = New System.Windows.Forms.CheckBox()
        Me.chkSent = New System.Windows.Forms.CheckBox()
        Me.chkReceive = New System.Windows.Forms.CheckBox()
        Me.chkSend = New System.Windows.Forms.CheckBox()
        Me.chkDraft = New System.Windows.Forms.CheckBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxTime.SuspendLayout()
        CType(Me.btnClear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxType.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(329, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(39, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(300, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(29, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(269, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(31, 21)
        '
        'GroupBoxTime
        '
        Me.GroupBoxTime.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxTime.Controls.Add(Me.DateTimePickerEnd)
        Me.GroupBoxTime.Controls.Add(Me.DateTimePickerStart)
        Me.GroupBoxTime.Controls.Add(Me.lblDateEnd)
        Me.GroupBoxTime.Controls.Add(Me.lblDateStart)
        Me.GroupBoxTime.Location = New System.Drawing.Point(21, 54)
        Me.GroupBoxTime.Name = "GroupBoxTime"
        Me.GroupBoxTime.Size = New System.Drawing.Size(338, 116)
        Me.GroupBoxTime.TabIndex = 0
        Me.GroupBoxTime.TabStop = False
        Me.GroupBoxTime.Text = "#按时间段"
        '
        'DateTimePickerEnd
        '
        Me.DateTimePickerEnd.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.DateTimePickerEnd.Location = New System.Drawing.Point(103, 72)
        Me.DateTimePickerEnd.Name = "DateTimePickerEnd"
        Me.DateTimePickerEnd.Size = New System.Drawing.Size(200, 21)
        Me.DateTimePickerEnd.TabIndex = 3
        '
        'DateTimePickerStart
        '
        Me.DateTimePickerStart.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.DateTimePickerStart.Location = New System.Drawing.Point(103, 30)
        Me.DateTimePickerStart.Name = "DateTimePickerStart"
        Me.DateTimePickerStart.Size = New System.Drawing.Size(200, 21)
        Me.DateTimePickerStart.TabIndex = 2
        '
        'lblDateEnd
        '
        Me.lblDateEnd.AutoSize = True
        Me.lblDateEnd.Location = New System.Drawing.Point(23, 76)
        Me.lblDateEnd.Name = "lblDateEnd"
        Me.lblDateEnd.Size = New System.Drawing.Size(59, 12)
        Me.lblDateEnd.TabIndex = 1
        Me.lblDateEnd.Text = "#结束时间"
        '
        'lblDateStart
        '
        Me.lblDateStart.AutoSize = True
        Me.lblDateStart.Location = New System.Drawing.Point(23, 34)
        Me.lblDateStart.Name = "lblDateStart"
        Me.lblDateStart.Size = New System.Drawing.Size(59, 12)
        Me.lblDateStart.TabIndex = 1
        Me.lblDateStart.Text = "#开始时间"
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.Transparent
        Me.btnClear.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnClear.Location = New System.Drawing.Point(214, 119)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.ndAutoSize = False
        Me.btnClear.ndIconHoldPlace = True
        Me.btnClear.ndIconImage = Nothing
        Me.btnClear.ndIconImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClear.ndIconMore = False
        Me.btnClear.ndImageMouseDown = CType(resources.GetObject("btnClear.ndImageMouseDown"), System.Drawing.Image)
        Me.btnClear.ndImageMouseHover = CType(resources.GetObject("btnClear.ndImageMouseHover"), System.Drawing.Image)
        Me.btnClear.ndImageMouseLeave = CType(resources.GetObject("btnClear.ndImageMouseLeave"), System.Drawing.Image)
        Me.btnClear.ndShowToolTipOnButton = False
        Me.btnClear.ndSplit = "3,3,3,3"
        Me.btnClear.ndText = "#清理短信"
        Me.btnClear.ndTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClear.ndTextColor = System.Drawing.Color.White
        Me.btnClear.ndTextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnClear.ndToolTip = ""
        Me.btnClear.ndToolTipColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(117, Byte), Integer), CType(CType(117, Byte), Integer))
        Me.btnClear.ndToolTipFont = New System.Drawing.Font("宋体", 9.0!)
        Me.btnClear.Size = New System.Drawing.Size(89, 23)
        Me.btnClear.TabIndex = 4
        Me.btnClear.TabStop = False
        '
        'GroupBoxType
        '
        Me.GroupBoxType.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxType.Controls.Add(Me.NdProgressBar)
        Me.GroupBoxType.Controls.Add(Me.chkDel)
        Me.GroupBoxType.Controls.Add(Me.chkSent)
        Me.GroupBoxType.Controls.Add(Me.chkReceive)
        Me.GroupBoxType.Controls.Add(Me.chkSend)
        Me.GroupBoxType.Controls.Add(Me.chkDraft)
        Me.GroupBoxType.Controls.Add(Me.btnClear)
        Me.GroupBoxType.Location = New System.Drawing.Point(21, 176)
        Me.GroupBoxType.Name = "GroupBoxType"
        Me.GroupBoxType.Size = New System.Drawing.Size(338, 187)
        Me.GroupBoxType.TabIndex = 39
        Me.GroupBoxType.TabStop = False
        Me.GroupBoxType.Text = "#短信类型"
        '
        'NdProgressBar
        '
        Me.NdProgressBar.BackColor = System.Drawing.Color.Transparent
        Me.NdProgressBar.Location = New System.Drawing.Point(39, 148)
        Me.NdProgressBar.Maximum = CType(100, Long)
        Me.NdProgressBar.Minimum = CType(0, Long)
        Me.NdProgressBar.Name = "NdProgressBar"
        Me.NdProgressBar.Size = New System.Drawing.Size(264, 18)
        Me.NdProgressBar.StateText = ""
        Me.NdProgressBar.StateTextTextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.NdProgressBar.TabIndex = 10
        Me.NdProgressBar.Text = "NdProgressBar1"
        Me.NdProgressBar.Value = CType(0, Long)
        '
        'chkDel
        '
        Me.chkDel.AutoSize = True
        Me.chkDel.Location = New System.Drawing.Point(44, 93)
        Me.chkDel.Name = "chkDel"
        Me.chkDel.Size = New System.Drawing.Size(102, 16)
        Me.chkDel.TabIndex = 9
        Me.chkDel.Text = "#已删除邮件箱"
        Me.chkDel.UseVisualStyleBackColor = True
        '
        'chkSent
        '
        Me.chkSent.AutoSize = True
        Me.chkSent.Location = New System.Drawing.Point(185, 62)
        Me.chkSent.Name = "chkSent"
        Me.chkSent.Size = New System.Drawing.Size(102, 16)
        Me.chkSent.TabIndex = 8
        Me.chkSent.Text = "#已发送邮件箱"
        Me.chkSent.UseVisualStyleBackColor = True
        '
        'chkReceive
        '
        Me.chkReceive.AutoSize = True
        Me.chkReceive.Location = New System.Drawing.Point(44, 62)
        Me.chkReceive.Name = "chkReceive"
        Me.chkReceive.Size = New System.Drawing.Size(66, 16)
        Me.chkReceive.TabIndex = 7
        Me.chkReceive.Text = "#收件箱"
        Me.chkReceive.UseVisualStyleBackColor = True
        '
        'chkSend
        '
        Me.chkSend.AutoSize = True
        Me.chkSend.Location = New System.Drawing.Point(185, 32)
        Me.chkSend.Name = "chkSend"
        Me.chkSend.Size = New System.Drawing.Size(66, 16)
        Me.chkSend.TabIndex = 6
        Me.chkSend.Text = "#发件箱"
        Me.chkSend.UseVisualStyleBackColor = True
        '
        'chkDraft
        '
        Me.chkDraft.AutoSize = True
        Me.chkDraft.Location = New System.Drawing.Point(44, 32)
        Me.chkDraft.Name = "chkDraft"
        Me.chkDraft.Size = New System.Drawing.Size(66, 16)
        Me.chkDraft.TabIndex = 5
        Me.chkDraft.Text = "#草稿箱"
        Me.chkDraft.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'AutoClearSMSForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(378, 418)
        Me.Controls.Add(Me.GroupBoxTime)
        Me.Controls.Add(Me.GroupBoxType)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AutoClearSMSForm"
        Me.ndGuiPositionData = "183,70,39,73"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "#清理短信"
        Me.Controls.SetChildIndex(Me.GroupBoxType, 0)
        Me.Controls.SetChildIndex(Me.GroupBoxTime, 0)
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxTime.ResumeLayout(False)
        Me.GroupBoxTime.PerformLayout()
        CType(Me.btnClear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxType.ResumeLayout(False)
        Me.GroupBoxType.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxTime As System.Windows.Forms.GroupBox
    Friend WithEvents btnClear As PriviZo.Windows.Controls.ndButton
    Friend WithEvents DateTimePickerEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents DateTimePickerStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDateEnd As System.Windows.Forms.Label
    Friend WithEvents lblDateStart As System.Windows.Forms.Label
    Friend WithEvents GroupBoxType As System.Windows.Forms.GroupBox
    Friend WithEvents chkDel As System.Windows.Forms.CheckBox
    Friend WithEvents chkSent As System.Windows.Forms.CheckBox
    Friend WithEvents chkReceive As System.Windows.Forms.CheckBox
    Friend WithEvents chkSend As System.Windows.Forms.CheckBox
    Friend WithEvents chkDraft As System.Windows.Forms.CheckBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents NdProgressBar As PriviZo.Windows.Controls.ndProgressBar
End Class
