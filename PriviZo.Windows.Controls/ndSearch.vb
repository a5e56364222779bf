''' <summary>
''' A search box user control that wraps an inner text box, shows grey placeholder tip text while
''' the box is empty, and redraws a stretched background image that changes on focus. Each real edit
''' records the time of the first change since the last notification. Timer1's tick compares the
''' elapsed seconds with TimerInterval and raises TextChangedByTimer once for that batch of edits.
''' The clear button raises the same event at once. Key and text events of the inner box are
''' re-raised with the inner box as sender, and m_blnOnChangeTipText keeps placeholder swaps from
''' counting as edits.
''' </summary>
<System.ComponentModel.DefaultEvent("TextChangedByTimer")> Public Class ndSearch
#Region "变量及类定义"

    ''' <summary>
    ''' True only while this control itself writes or removes the placeholder, so
    ''' txtSearch_TextChanged ignores those writes.
    ''' </summary>
    Private m_blnOnChangeTipText As Boolean
    ''' <summary>
    ''' Seconds, because it is compared with differences of DateAndTime.Timer values in Timer1_Tick.
    ''' </summary>
    Private m_TimerInterval As Double
    ''' <summary>
    ''' DateAndTime.Timer value (seconds since midnight) of the first edit since the last
    ''' TextChangedByTimer; 0 means no edit is pending.
    ''' </summary>
    Private m_dblLastKeyTime As Double
#End Region

#Region "事件定义_自定义控件"
    ''' <summary>
    ''' Raised by Timer1_Tick once the pending edit is old enough, or straight away by the clear
    ''' button.
    ''' </summary>
    Public Event TextChangedByTimer(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "事件定义_包含系统控件"
    ''' <summary>
    ''' These re-raise the inner text box's events with txtSearch as sender, not this control.
    ''' </summary>
    Public Event TextChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
#End Region

#Region "控件初始化"
    ''' <summary>
    ''' The clear button sits 23 px from the right edge, and the text box fills the space between
    ''' the icon plus 5 px and that margin; e.g. width 200 with a 16 px icon at x 11 gives a text
    ''' box at x 32, 145 px wide.
    ''' </summary>
    Private Sub ndSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetSearchTipText(SearchTipText)
        IconButton.Location = New Point(11, 9)
        btn_clear.Location = New Point(Me.ClientRectangle.Width - 23, 8)
        btn_clear.Visible = False
        txtSearch.Location = New Point(IconButton.Left + IconButton.Width + 5, 9)
        txtSearch.Width = Me.ClientRectangle.Width - txtSearch.Left - 23
    End Sub
#End Region

#Region "绘图_背景和图标"

    Private m_imgBackImage As Image

    ''' <summary>
    ''' Stretches the background so its borders keep their pixel size. Width1/Width2 and
    ''' Height1/Height2 are the fixed left, right, top and bottom slice sizes, and the middle parts
    ''' stretch. For example, a 40x30 image with all splits 5 drawn into 200x30 maps the 30x20
    ''' source centre onto 190x20. Nothing is drawn until a focus handler has set m_imgBackImage.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        If Not m_imgBackImage Is Nothing Then
            ' With a zero width split, only horizontal bands are used: top Height1 and bottom
            ' Height2 keep their height, and all three bands stretch to the full width.
            If m_Split.Width1 = 0 OrElse m_Split.Width2 = 0 Then
                g.DrawImage(m_imgBackImage, New Rectangle(0, 0, Me.ClientRectangle.Width, m_Split.Height1), New Rectangle(0, 0, m_imgBackImage.Width, m_Split.Height1), GraphicsUnit.Pixel)
                g.DrawImage(m_imgBackImage, New Rectangle(0, m_Split.Height1, Me.ClientRectangle.Width, Me.ClientRectangle.Height - m_Split.Height1 - m_Split.Height2), New Rectangle(0, m_Split.Height1, m_imgBackImage.Width, m_imgBackImage.Height - m_Split.Height1 - m_Split.Height2), GraphicsUnit.Pixel)
                g.DrawImage(m_imgBackImage, New Rectangle(0, Me.ClientRectangle.Height - m_Split.Height2, Me.ClientRectangle.Width, m_Split.Height2), New Rectangle(0, m_imgBackImage.Height - m_Split.Height2, m_imgBackImage.Width, m_Split.Height2), GraphicsUnit.Pixel)
            ElseIf m_Split.Height1 = 0 OrElse m_Split.Height2 = 0 Then
                g.DrawImage(m_imgBackImage, New Rectangle(0, 0, m_Split.Width1, Me.ClientRectangle.Height), New Rectangle(0, 0, m_Split.Width1, m_imgBackImage.Height), GraphicsUnit.Pixel)
                g.DrawImage(m_imgBackImage, New Rectangle(m_Split.Width1, 0, Me.ClientRectangle.Width - m_Split.Width1 - m_Split.Width2, Me.ClientRectangle.Height), New Rectangle(m_Split.Width1, 0, m_imgBackImage.Width - m_Split.Width1 - m_Split.Width2, m_imgBackImage.Height), GraphicsUnit.Pixel)
                g.DrawImage(m_imgBackImage, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, Me.ClientRectangle.Height), New Rectangle(m_imgBackImage.Width - m_Split.Width2, 0, m_Split.Width2, m_imgBackImage.Height), GraphicsUnit.Pixel)


            Else
                ' Nine patches: the corners are copied at their own size, the edges stretch along
                ' one axis, and the centre stretches along both.
                g.DrawImage(m_imgBackImage, New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), GraphicsUnit.Pixel)
                g.DrawImage(m_imgBackImage, New Rectangle(m_Split.Width1, 0, Me.ClientRectangle.Width - m_Split.Width1 - m_Split.Width2, m_Split.Height1), New Rectangle(m_Split.Width1, 0, m_imgBackImage.Width - m_Split.Width1 - m_Split.Width2, m_Split.Height1), GraphicsUnit.Pixel)
                g.DrawImage(m_imgBackImage, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), New Rectangle(m_imgBackImage.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), GraphicsUnit.Pixel)

                g.DrawImage(m_imgBackImage, New Rectangle(0, m_Split.Height1, m_Split.Width1, Me.ClientRectangle.Height - m_Split.Height1 - m_Split.Height2), New Rectangle(0, m_Split.Height1, m_Split.Width1, m_imgBackImage.Height - m_Split.Height1 - m_Split.Height2), GraphicsUnit.Pixel)
                g.DrawImage(m_imgBackImage, New Rectangle(m_Split.Width1, m_Split.Height1, Me.ClientRectangle.Width - m_Split.Width1 - m_Split.Width2, Me.ClientRectangle.Height - m_Split.Height1 - m_Split.Height2), New Rectangle(m_Split.Width1, m_Split.Height1, m_imgBackImage.Width - m_Split.Width1 - m_Split.Width2, m_imgBackImage.Height - m_Split.Height1 - m_Split.Height2), GraphicsUnit.Pixel)
                g.DrawImage(m_imgBackImage, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, Me.ClientRectangle.Height - m_Split.Height1 - m_Split.Height2), New Rectangle(m_imgBackImage.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, m_imgBackImage.Height - m_Split.Height1 - m_Split.Height2), GraphicsUnit.Pixel)
                g.DrawImage(m_imgBackImage, New Rectangle(0, Me.ClientRectangle.Height - m_Split.Height2, m_Split.Width1, m_Split.Height2), New Rectangle(0, m_imgBackImage.Height - m_Split.Height2, m_Split.Width1, m_Split.Height2), GraphicsUnit.Pixel)
                g.DrawImage(m_imgBackImage, New Rectangle(m_Split.Width1, Me.ClientRectangle.Height - m_Split.Height2, Me.ClientRectangle.Width - m_Split.Width1 - m_Split.Width2, m_Split.Height2), New Rectangle(m_Split.Width1, m_imgBackImage.Height - m_Split.Height2, m_imgBackImage.Width - m_Split.Width1 - m_Split.Width2, m_Split.Height2), GraphicsUnit.Pixel)
                g.DrawImage(m_imgBackImage, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, Me.ClientRectangle.Height - m_Split.Height2, m_Split.Width2, m_Split.Height2), New Rectangle(m_imgBackImage.Width - m_Split.Width2, m_imgBackImage.Height - m_Split.Height2, m_Split.Width2, m_Split.Height2), GraphicsUnit.Pixel)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pins the height to 30. The nested Resize raised by that assignment then finds the height
    ''' already 30, so it does not recurse further.
    ''' </summary>
    Private Sub ndSearch_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        txtSearch.Width = Me.ClientRectangle.Width - txtSearch.Left - 23
        Me.Height = 30
        Me.Invalidate()
    End Sub
#End Region

#Region "属性"
    ''' <summary>
    ''' Maps to the inner box's ReadOnly rather than the base Enabled. The back colour is forced to
    ''' white so that a read-only box does not turn grey.
    ''' </summary>
    Public Overloads Property Enabled() As Boolean
        Get
            Return Not Me.txtSearch.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            Me.txtSearch.BackColor = Color.White
            Me.txtSearch.ReadOnly = Not value

        End Set
    End Property

    ''' <summary>
    ''' Delegates to SearchText, so callers never read the placeholder as text.
    ''' </summary>
    Public Overloads Property Text() As String
        Get
            Return Me.SearchText
        End Get
        Set(ByVal value As String)
            Me.SearchText = value
        End Set
    End Property

    Private m_SearchMore As Boolean

    Public Property SearchMore() As Boolean
        Get
            Return Me.m_SearchMore
        End Get
        Set(ByVal Value As Boolean)
            Me.m_SearchMore = Value
            ' IIf returns Object, and the implicit conversion to Image picks the icon that matches
            ' the flag.
            Me.IconButton.Image = IIf(Value, My.Resources.SearchIcon2, My.Resources.SearchIcon1)
        End Set
    End Property

    Public Property SearchText() As String
        Get
            ' Compares trimmed lower-case text with the tip, so text equal to the tip reads as
            ' empty; e.g. tip "Search" with " search " typed gives "".
            Return IIf(Me.txtSearch.Text.Trim.ToLower = Me.SearchTipText.Trim.ToLower, "", Me.txtSearch.Text)
        End Get
        Set(ByVal Value As String)
            Me.txtSearch.Text = Value
        End Set
    End Property

    Private m_SearchTipText As String = ""

    Public Property SearchTipText() As String
        Get
            Return m_SearchTipText
        End Get
        Set(ByVal Value As String)
            ' SetSearchTipText runs before the field is updated, so inside it SearchTipText still
            ' returns the old tip. That is how an old placeholder already in the box is recognised
            ' and replaced.
            Me.SetSearchTipText(Value)
            m_SearchTipText = Value
        End Set
    End Property

    Public Property TimerInterval() As Double
        Get
            Return m_TimerInterval
        End Get
        Set(ByVal Value As Double)
            m_TimerInterval = Value
        End Set
    End Property

    ''' <summary>
    ''' Switches Timer1 on or off, so typing only leads to TextChangedByTimer while this is True.
    ''' </summary>
    Public Property Timer() As Boolean
        Get
            Return Me.Timer1.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.Timer1.Enabled = Value
        End Set
    End Property

#End Region


#Region "方法"
    ''' <summary>
    ''' The flag is raised around the write so that putting the placeholder in does not record an
    ''' edit time or show the clear button.
    ''' </summary>
    Private Sub SetSearchTipText(ByVal value As String)
        Me.m_blnOnChangeTipText = True
        ' An empty box or one still holding the old tip takes the new tip in grey; real user text
        ' is left alone and set to the normal window text colour.
        If Me.txtSearch.Text.Length = 0 OrElse Me.txtSearch.Text.ToLower.Trim = Me.SearchTipText.ToLower.Trim Then
            Me.txtSearch.ForeColor = Color.Silver
            Me.txtSearch.Text = value
        Else
            Me.txtSearch.ForeColor = Color.FromKnownColor(System.Drawing.KnownColor.WindowText)
        End If
        Me.m_blnOnChangeTipText = False
    End Sub

    ''' <summary>
    ''' On focus, the placeholder is removed so the user starts typing in an empty box, and the
    ''' background switches to the highlighted image.
    ''' </summary>
    Private Sub txtSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.GotFocus
        If Me.txtSearch.Text.Length = 0 OrElse Me.txtSearch.Text.ToLower.Trim = Me.SearchTipText.ToLower.Trim Then
            Me.m_blnOnChangeTipText = True
            Me.txtSearch.ForeColor = Color.FromKnownColor(System.Drawing.KnownColor.WindowText)
            Me.txtSearch.Text = ""
            Me.m_blnOnChangeTipText = False
        End If
        Me.m_imgBackImage = My.Resources.Search_h
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' On losing focus, an empty box or one matching the tip gets the grey placeholder back, and
    ''' the normal background is restored.
    ''' </summary>
    Private Sub txtSearch_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.LostFocus
        If Me.txtSearch.Text.Length = 0 OrElse Me.txtSearch.Text.ToLower.Trim = Me.SearchTipText.ToLower.Trim Then
            Me.m_blnOnChangeTipText = True
            Me.txtSearch.ForeColor = Color.Silver
            Me.txtSearch.Text = Me.SearchTipText
            Me.m_blnOnChangeTipText = False
        End If
        Me.m_imgBackImage = My.Resources.Search
        Me.Invalidate()
    End Sub
#End Region

#Region "事件"
    Public Event SearchTypeClick(ByVal sender As Object, ByVal e As System.EventArgs)


    Private Sub IconButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IconButton.Click
        RaiseEvent SearchTypeClick(Me, e)
    End Sub

    ''' <summary>
    ''' Placeholder writes are skipped entirely. Real edits record the time, show the clear button
    ''' only for non-placeholder text, and are forwarded.
    ''' </summary>
    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        If Not Me.m_blnOnChangeTipText Then
            ' Only set when no edit is pending, so later keystrokes do not push the deadline back;
            ' the interval runs from the first edit.
            If Me.m_dblLastKeyTime = 0 Then Me.m_dblLastKeyTime = DateAndTime.Timer
            If Me.txtSearch.Text.Length > 0 AndAlso Me.txtSearch.Text.ToLower.Trim <> Me.SearchTipText.ToLower.Trim Then
                btn_clear.Visible = True
            Else
                btn_clear.Visible = False
            End If
            RaiseEvent TextChanged(Me.txtSearch, e)
        End If
    End Sub

    Private Sub txtSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyDown
        RaiseEvent KeyDown(Me.txtSearch, e)
    End Sub

    Private Sub txtSearch_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearch.KeyPress
        RaiseEvent KeyPress(Me.txtSearch, e)
    End Sub

    Private Sub txtSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearch.KeyUp
        RaiseEvent KeyUp(Me.txtSearch, e)
    End Sub
#End Region

#Region "时钟_处理持续点击"
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Adding 86400 before Mod keeps the elapsed time correct across midnight; e.g. a stamp of
        ' 86399.5 and a current value of 0.7 give (0.7 - 86399.5 + 86400) Mod 86400 = 1.2 seconds.
        ' The stamp is reset to 0 before raising, so each batch is reported once.
        If m_dblLastKeyTime > 0 AndAlso (DateAndTime.Timer - m_dblLastKeyTime + 86400) Mod 86400 > TimerInterval Then
            m_dblLastKeyTime = 0
            RaiseEvent TextChangedByTimer(Me.txtSearch, New System.EventArgs)
        End If
    End Sub
#End Region

#Region "清空文本框"
    ''' <summary>
    ''' Emptying the text fires txtSearch_TextChanged, which records a new pending time. That time
    ''' is cleared to 0 here so the timer does not raise the event a second time after the immediate
    ''' one.
    ''' </summary>
    Private Sub btn_clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_clear.Click
        Me.txtSearch.Text = ""
        m_dblLastKeyTime = 0
        RaiseEvent TextChangedByTimer(Me.txtSearch, New System.EventArgs)
    End Sub
#End Region

    ''' <summary>
    ''' Holds the fixed slice sizes that OnPaint uses to cut and stretch m_imgBackImage.
    ''' </summary>
    Private m_Split As SDK.Utility.ndGuiSplitStructure

End Class
