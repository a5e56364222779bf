<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewSMS
    Inherits selmevio.ndWin32.GuiBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewSMS))
        Me.lbl_Title = New System.Windows.Forms.Label()
        Me.txt_SMS = New System.Windows.Forms.TextBox()
        Me.lbl_Status = New System.Windows.Forms.Label()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.btn_Prev = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btn_Next = New selmevio.ndWin32.ndPictureButton(Me.components)
        Me.btn_Reply = New selmevio.ndWin32.ndPictureButton(Me.components)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Prev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Next, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btn_Reply, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.Location = New System.Drawing.Point(271, 0)
        Me.btn_close.MouseDownImage = CType(resources.GetObject("btn_close.MouseDownImage"), System.Drawing.Image)
        Me.btn_close.MouseHoverImage = CType(resources.GetObject("btn_close.MouseHoverImage"), System.Drawing.Image)
        Me.btn_close.MouseLeaveImage = CType(resources.GetObject("btn_close.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_close.Size = New System.Drawing.Size(39, 21)
        '
        'btn_maximize
        '
        Me.btn_maximize.Image = CType(resources.GetObject("btn_maximize.Image"), System.Drawing.Image)
        Me.btn_maximize.Location = New System.Drawing.Point(232, 0)
        Me.btn_maximize.MouseDownImage = CType(resources.GetObject("btn_maximize.MouseDownImage"), System.Drawing.Image)
        Me.btn_maximize.MouseHoverImage = CType(resources.GetObject("btn_maximize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_maximize.MouseLeaveImage = CType(resources.GetObject("btn_maximize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_maximize.Size = New System.Drawing.Size(39, 21)
        '
        'btn_minimize
        '
        Me.btn_minimize.Image = CType(resources.GetObject("btn_minimize.Image"), System.Drawing.Image)
        Me.btn_minimize.Location = New System.Drawing.Point(201, 0)
        Me.btn_minimize.MouseDownImage = CType(resources.GetObject("btn_minimize.MouseDownImage"), System.Drawing.Image)
        Me.btn_minimize.MouseHoverImage = CType(resources.GetObject("btn_minimize.MouseHoverImage"), System.Drawing.Image)
        Me.btn_minimize.MouseLeaveImage = CType(resources.GetObject("btn_minimize.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_minimize.Size = New System.Drawing.Size(31, 21)
        '
        'lbl_Title
        '
        Me.lbl_Title.AutoSize = True
        Me.lbl_Title.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Title.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Title.Location = New System.Drawing.Point(4, 5)
        Me.lbl_Title.Name = "lbl_Title"
        Me.lbl_Title.Size = New System.Drawing.Size(42, 14)
        Me.lbl_Title.TabIndex = 0
        Me.lbl_Title.Text = "#Title"
        '
        'txt_SMS
        '
        Me.txt_SMS.BackColor = System.Drawing.Color.White
        Me.txt_SMS.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_SMS.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.txt_SMS.Location = New System.Drawing.Point(90, 36)
        Me.txt_SMS.Multiline = True
        Me.txt_SMS.Name = "txt_SMS"
        Me.txt_SMS.ReadOnly = True
        Me.txt_SMS.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_SMS.Size = New System.Drawing.Size(213, 82)
        Me.txt_SMS.TabIndex = 1
        '
        'lbl_Status
        '
        Me.lbl_Status.AutoSize = True
        Me.lbl_Status.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Status.ForeColor = System.Drawing.Color.Blue
        Me.lbl_Status.Location = New System.Drawing.Point(12, 129)
        Me.lbl_Status.Name = "lbl_Status"
        Me.lbl_Status.Size = New System.Drawing.Size(23, 12)
        Me.lbl_Status.TabIndex = 4
        Me.lbl_Status.Text = "1/1"
        '
        'Timer
        '
        Me.Timer.Interval = 10000
        '
        'btn_Prev
        '
        Me.btn_Prev.BackColor = System.Drawing.Color.Transparent
        Me.btn_Prev.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Prev.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Prev.Image = Nothing
        Me.btn_Prev.LabelFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Prev.LabelText = "#上一条"
        Me.btn_Prev.LabelTextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Prev.LabelTextColor = System.Drawing.Color.Black
        Me.btn_Prev.Location = New System.Drawing.Point(179, 124)
        Me.btn_Prev.MouseDownImage = Nothing
        Me.btn_Prev.MouseHoverImage = Nothing
        Me.btn_Prev.MouseLeaveImage = Nothing
        Me.btn_Prev.Name = "btn_Prev"
        Me.btn_Prev.ndAutoSize = False
        Me.btn_Prev.ndGuiPositionData = "0,0,0,0"
        Me.btn_Prev.Size = New System.Drawing.Size(60, 19)
        Me.btn_Prev.TabIndex = 39
        Me.btn_Prev.TabStop = False
        '
        'btn_Next
        '
        Me.btn_Next.BackColor = System.Drawing.Color.Transparent
        Me.btn_Next.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Next.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Next.Image = Nothing
        Me.btn_Next.LabelFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Next.LabelText = "#下一条"
        Me.btn_Next.LabelTextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Next.LabelTextColor = System.Drawing.Color.Black
        Me.btn_Next.Location = New System.Drawing.Point(245, 124)
        Me.btn_Next.MouseDownImage = Nothing
        Me.btn_Next.MouseHoverImage = Nothing
        Me.btn_Next.MouseLeaveImage = Nothing
        Me.btn_Next.Name = "btn_Next"
        Me.btn_Next.ndAutoSize = False
        Me.btn_Next.ndGuiPositionData = "0,0,0,0"
        Me.btn_Next.Size = New System.Drawing.Size(60, 19)
        Me.btn_Next.TabIndex = 39
        Me.btn_Next.TabStop = False
        '
        'btn_Reply
        '
        Me.btn_Reply.BackColor = System.Drawing.Color.White
        Me.btn_Reply.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn_Reply.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Reply.Image = CType(resources.GetObject("btn_Reply.Image"), System.Drawing.Image)
        Me.btn_Reply.LabelFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btn_Reply.LabelText = "#回复"
        Me.btn_Reply.LabelTextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Reply.LabelTextColor = System.Drawing.Color.White
        Me.btn_Reply.Location = New System.Drawing.Point(90, 122)
        Me.btn_Reply.MouseDownImage = CType(resources.GetObject("btn_Reply.MouseDownImage"), System.Drawing.Image)
        Me.btn_Reply.MouseHoverImage = CType(resources.GetObject("btn_Reply.MouseHoverImage"), System.Drawing.Image)
        Me.btn_Reply.MouseLeaveImage = CType(resources.GetObject("btn_Reply.MouseLeaveImage"), System.Drawing.Image)
        Me.btn_Reply.Name = "btn_Reply"
        Me.btn_Reply.ndAutoSize = False
        Me.btn_Reply.ndGuiPositionData = "20,9,20,9"
        Me.btn_Reply.Size = New System.Drawing.Size(60, 21)
        Me.btn_Reply.TabIndex = 39
        Me.btn_Reply.TabStop = False
        '
        'NewSMS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(320, 150)
        Me.Controls.Add(Me.btn_Next)
        Me.Controls.Add(Me.btn_Reply)
        Me.Controls.Add(Me.btn_Prev)
        Me.Controls.Add(Me.lbl_Status)
        Me.Controls.Add(Me.txt_SMS)
        Me.Controls.Add(Me.lbl_Title)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(-2000, -2000)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewSMS"
        Me.ndGuiPositionData = "100,5,5,5"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "NewSMS"
        Me.Controls.SetChildIndex(Me.lbl_Title, 0)
        Me.Controls.SetChildIndex(Me.btn_minimize, 0)
        Me.Controls.SetChildIndex(Me.btn_maximize, 0)
        Me.Controls.SetChildIndex(Me.txt_SMS, 0)
        Me.Controls.SetChildIndex(Me.lbl_Status, 0)
        Me.Controls.SetChildIndex(Me.btn_Prev, 0)
        Me.Controls.SetChildIndex(Me.btn_Reply, 0)
        Me.Controls.SetChildIndex(Me.btn_Next, 0)
        Me.Controls.SetChildIndex(Me.btn_close, 0)
        CType(Me.btn_close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_maximize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_minimize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Prev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Next, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btn_Reply, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_Title As System.Windows.Forms.Label
    Friend WithEvents txt_SMS As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Status As System.Windows.Forms.Label
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Friend WithEvents btn_Prev As selmevio.ndWin32.ndPictureButton
    Friend WithEvents btn_Next As selmevio.ndWin32.ndPictureButton
    Friend WithEvents btn_Reply As selmevio.ndWin32.ndPictureButton
End Class
