' An image-skinned button built on PictureBox, with separate images for the normal, hover and
' pressed states. The property setters store those images, text, icon and tooltip settings, then
' either resize the control through ReSetSize or request a repaint through InvalidateEx. The mouse
' handlers swap the shared field m_imgBackImage between the state images and invalidate. OnPaint
' then draws, in order, that background (stretched according to the ndSplit cut positions), the
' small icon, the optional "more" marker, the optional on-button tooltip line, and the button
' text.
Imports PriviZo.SDK.Utility
Imports System.Drawing
''' <summary>
''' 按钮控件，可直接使用
''' </summary>
<System.ComponentModel.DefaultEvent("Click")> _
Public Class ndButton
    Inherits PictureBox

#Region "私有字段"


    ''' <summary>
    ''' 鼠标离开之后时的图片
    ''' </summary>
    Private m_imgMouseLeave As Drawing.Image

    ''' <summary>
    ''' 鼠标移入到按钮上面时 的显示图片
    ''' </summary>
    Private m_imgMouseHover As Drawing.Image
    ''' <summary>
    ''' 按钮按下时 的显示图片
    ''' </summary>
    Private m_imgMouseDown As Drawing.Image

    ''' <summary>
    ''' 按钮上显示的文字
    ''' </summary>
    Private m_Text As String

    ''' <summary>
    ''' 按钮上文字的颜色
    ''' </summary>
    Private m_TextColor As Color

    ''' <summary>
    ''' 按钮文字对齐方式
    ''' </summary>
    Private m_TextAlign As Drawing.ContentAlignment

    ''' <summary>
    ''' 按钮上小图标显示的图片
    ''' </summary>
    Private m_imgIcon As Drawing.Image

    ''' <summary>
    ''' 按钮上小图标的对齐方式
    ''' </summary>
    Private m_IconImageAlign As Drawing.ContentAlignment

    ''' <summary>
    ''' 是否留下小图标所占用的空间
    ''' </summary>
    Private m_IconHoldPlace As Boolean

    ''' <summary>
    ''' 是否显示“更多”图标
    ''' </summary>
    Private m_ShowMoreIcon As Boolean
    ''' <summary>
    ''' When left as Nothing, OnPaint draws the icon_more resource instead, disposing that resource
    ''' copy after each paint; a caller-supplied image is never disposed here.
    ''' </summary>
    Private m_imgMore As Image = Nothing

    ''' <summary>
    ''' 文本信息
    ''' </summary>
    Private m_ToolTip As String
    ''' <summary>
    ''' 文本信息颜色
    ''' </summary>
    Private m_ToolTipColor As Color

    ''' <summary>
    ''' 文本信息字体
    ''' </summary>
    Private m_ToolTipFont As Font

    ''' <summary>
    ''' 是否要将文本信息显示在按钮上
    ''' </summary>
    Private m_ToolTipShowOnButton As Boolean

    ''' <summary>
    ''' 背景图片
    ''' </summary>
    Private m_imgBackImage As Drawing.Image

    ''' <summary>
    ''' 是否自动根据图片大小调整控件大小
    ''' </summary>
    Private m_AutoSize As Boolean

    ''' <summary>
    ''' 按钮图标的分隔数据信息
    ''' </summary>
    Private m_Split As ndGuiSplitStructure

    ''' <summary>
    ''' 悬浮提示控件
    ''' </summary>
    Private m_ToolTipControl As New ToolTip
#End Region



#Region "公共属性"

    ''' <summary>
    ''' 按钮上显示的文字
    ''' </summary>
    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            ' Text and ndText share m_Text, so setting either one changes what both return and
            ' what OnPaint draws.
            m_Text = Value
            InvalidateEx()
        End Set
    End Property

    <System.ComponentModel.Description("背景图片的切割位置（Width1,Height1,Width2,Height2）"), System.ComponentModel.Category("PriviZo 属性")> _
Public Property ndSplit() As String
        Get
            Return m_Split.GetString
        End Get
        Set(ByVal value As String)
            ' The string is parsed by ndGuiSplitStructure. OnPaint reads Width1, Height1, Width2
            ' and Height2 from it on every paint to decide which parts of the background stay at
            ' native size and which stretch. Only this control's area is invalidated here, not the
            ' parent region that InvalidateEx also covers.
            m_Split = New ndGuiSplitStructure(value)
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 鼠标离开后显示的图片
    ''' </summary>
    <System.ComponentModel.Category("PriviZo 属性"), _
System.ComponentModel.Description("鼠标离开后显示的图片")> Property ndImageMouseLeave() As Image
        Get
            Return m_imgMouseLeave
        End Get
        Set(ByVal Value As Image)
            m_imgMouseLeave = Value
            ' The background field is overwritten unconditionally, so assigning this image also
            ' makes it the one shown right away, whatever state the mouse was in.
            m_imgBackImage = Value

            ReSetSize()

        End Set
    End Property

    ''' <summary>
    ''' 鼠标移到按钮上时显示的图片
    ''' </summary>
    <System.ComponentModel.Description("鼠标移到按钮上时显示的图片"), System.ComponentModel.Category("PriviZo 属性")> _
Property ndImageMouseHover() As Image
        Get
            Return m_imgMouseHover
        End Get
        Set(ByVal Value As Image)
            m_imgMouseHover = Value

            ' The hover image only becomes the current background when nothing is shown yet;
            ' otherwise the current state image is kept until a mouse event switches it.
            If m_imgBackImage Is Nothing Then
                m_imgBackImage = Value
            End If

            ReSetSize()
        End Set
    End Property

    ''' <summary>
    ''' 鼠标按下时显示的图片
    ''' </summary>
    <System.ComponentModel.Category("PriviZo 属性"), _
System.ComponentModel.Description("鼠标按下时显示的图片")> Public Property ndImageMouseDown() As Image
        Get
            Return m_imgMouseDown
        End Get
        Set(ByVal Value As Image)
            m_imgMouseDown = Value
            ' Same rule as for the hover image: it fills the background only if none is set, so it
            ' can be the first visible image when no leave image has been given.
            If m_imgBackImage Is Nothing Then
                m_imgBackImage = Value
            End If
            ReSetSize()
        End Set
    End Property

    ''' <summary>
    ''' 是否根据图片大小自动调整按钮大小
    ''' </summary>
    <System.ComponentModel.Category("PriviZo 属性"), System.ComponentModel.Browsable(True), System.ComponentModel.Description("是否根据图片大小自动调整按钮大小")> _
Public Property ndAutoSize() As Boolean
        Get
            Return m_AutoSize
        End Get
        Set(ByVal Value As Boolean)
            ' ndAutoSize and the shadowed AutoSize below share m_AutoSize; the base PictureBox
            ' AutoSize is never set by either.
            m_AutoSize = Value
            ReSetSize()
        End Set
    End Property

    ''' <summary>
    ''' 是否根据图片大小自动调整按钮大小
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("PriviZo 属性"), _
System.ComponentModel.Description("是否根据图片大小自动调整按钮大小")> Public Shadows Property AutoSize() As Boolean
        Get
            Return m_AutoSize
        End Get
        Set(ByVal Value As Boolean)
            ' Shadows hides PictureBox.AutoSize, so code that accesses the control through a
            ' base-class reference reaches the base property, not m_AutoSize.
            m_AutoSize = Value
            ReSetSize()
        End Set
    End Property

    ''' <summary>
    ''' 按钮文字
    ''' </summary>
    <System.ComponentModel.Category("PriviZo 属性"), _
System.ComponentModel.Description("按钮文字")> Property ndText() As String
        Get
            Return m_Text
        End Get
        Set(ByVal Value As String)
            m_Text = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' 按钮文字字体
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Category("PriviZo 属性"), _
System.ComponentModel.Description("按钮文字字体")> Property ndTextFont() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal Value As Font)
            ' The text font is stored in the control's own Font property, not in a separate field.
            MyBase.Font = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' 按钮文字颜色
    ''' </summary>
    <System.ComponentModel.Category("PriviZo 属性"), _
System.ComponentModel.Description("按钮文字颜色")> Property ndTextColor() As Color
        Get
            Return m_TextColor
        End Get
        Set(ByVal Value As Color)
            m_TextColor = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' 按钮文字对齐方式
    ''' </summary>
    <System.ComponentModel.Description("按钮文字对齐方式"), System.ComponentModel.Category("PriviZo 属性")> _
Property ndTextAlign() As ContentAlignment
        Get
            Return m_TextAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            m_TextAlign = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' 按钮上小图标的图片
    ''' </summary>
    <System.ComponentModel.Description("按钮上小图标的图片"), System.ComponentModel.Category("PriviZo 属性")> _
Property ndIconImage() As Image
        Get
            Return m_imgIcon
        End Get
        Set(ByVal Value As Image)
            m_imgIcon = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' 按钮上小图标的对齐方式
    ''' </summary>
    <System.ComponentModel.Description("按钮上小图标的对齐方式"), System.ComponentModel.Category("PriviZo 属性")> _
Property ndIconImageAlign() As ContentAlignment
        Get
            Return m_IconImageAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            m_IconImageAlign = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' 是否留下小图标所占用的空间
    ''' </summary>
    Public Property ndIconHoldPlace() As Boolean
        Get
            Return m_IconHoldPlace
        End Get
        Set(ByVal Value As Boolean)
            m_IconHoldPlace = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' 是否显示“更多”图标
    ''' </summary>
    Public Property ndIconMore() As Boolean
        Get
            Return m_ShowMoreIcon
        End Get
        Set(ByVal Value As Boolean)
            m_ShowMoreIcon = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' “更多”图标的图片，Nothing 时用默认图标
    ''' </summary>
    Public Property ndImageMore() As Image
        Get
            Return m_imgMore
        End Get
        Set(ByVal Value As Image)
            m_imgMore = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' 鼠标移到控件上时的悬浮信息
    ''' </summary>
    Public Property ndToolTip() As String
        Get
            Return m_ToolTip
        End Get
        Set(ByVal Value As String)
            m_ToolTip = Value
            ' The same ToolTip instance is reused on every set, so a new value replaces the
            ' previous hover text for this control.
            m_ToolTipControl.SetToolTip(Me, Value)
        End Set
    End Property

    ''' <summary>
    ''' 显示在按钮上的提示文字颜色，仅在允许在按钮上显示提示文本的时候有效
    ''' </summary>
    <System.ComponentModel.Description("显示在按钮上的提示文字颜色，仅在允许在按钮上显示提示文本的时候有效"), System.ComponentModel.Category("PriviZo 属性")> _
Public Property ndToolTipColor() As Color
        Get
            Return m_ToolTipColor
        End Get
        Set(ByVal Value As Color)
            m_ToolTipColor = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' 显示在按钮上的提示文字字体，仅在允许在按钮上显示提示文本的时候有效
    ''' </summary>
    <System.ComponentModel.Description("显示在按钮上的提示文字字体，仅在允许在按钮上显示提示文本的时候有效"), System.ComponentModel.Category("PriviZo 属性"), System.ComponentModel.Browsable(True)> _
Public Property ndToolTipFont() As Font
        Get
            Return m_ToolTipFont
        End Get
        Set(ByVal Value As Font)
            m_ToolTipFont = Value
            InvalidateEx()
        End Set
    End Property

    ''' <summary>
    ''' 是否要将文本信息显示在按钮上
    ''' </summary>
    Public Property ndShowToolTipOnButton() As Boolean
        Get
            Return m_ToolTipShowOnButton
        End Get
        Set(ByVal Value As Boolean)
            m_ToolTipShowOnButton = Value
            InvalidateEx()
        End Set
    End Property

#End Region



#Region "公共方法"

    ''' <summary>
    ''' 绘制控件
    ''' </summary>
    Protected Overloads Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The base paint runs first, so anything PictureBox draws ends up under the background,
        ' icon and text drawn below.
        MyBase.OnPaint(e)

        Dim g As Graphics = e.Graphics

        If Not m_imgBackImage Is Nothing Then
            ' A disabled control paints a derived image from GraphicSupport.GetDisabledImage; the
            ' identity test after drawing disposes only that derived copy, never the caller's
            ' state image.
            Dim img As Image = If(Me.Enabled, m_imgBackImage, GraphicSupport.GetDisabledImage(m_imgBackImage))
            ' When Width1 or Width2 is 0, the image is cut into three horizontal bands. The top
            ' Height1 rows and bottom Height2 rows keep their height, and the middle band
            ' stretches vertically; all three stretch to the full client width. If all four values
            ' are 0, the top and bottom bands are empty and the whole image is stretched over the
            ' client area.
            If m_Split.Width1 = 0 OrElse m_Split.Width2 = 0 Then
                g.DrawImage(img, New Rectangle(0, 0, Me.ClientRectangle.Width, m_Split.Height1), New Rectangle(0, 0, img.Width, m_Split.Height1), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(0, m_Split.Height1, Me.ClientRectangle.Width, Me.ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(0, m_Split.Height1, img.Width, img.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(0, Me.ClientRectangle.Height - m_Split.Height2, Me.ClientRectangle.Width, m_Split.Height2), New Rectangle(0, img.Height - m_Split.Height2, img.Width, m_Split.Height2), GraphicsUnit.Pixel)
            ElseIf m_Split.Height1 = 0 OrElse m_Split.Height2 = 0 Then
                g.DrawImage(img, New Rectangle(0, 0, m_Split.Width1, Me.ClientRectangle.Height), New Rectangle(0, 0, m_Split.Width1, img.Height), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(m_Split.Width1, 0, Me.ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), Me.ClientRectangle.Height), New Rectangle(m_Split.Width1, 0, img.Width - (m_Split.Width1 + m_Split.Width2), img.Height), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, Me.ClientRectangle.Height), New Rectangle(img.Width - m_Split.Width2, 0, m_Split.Width2, img.Height), GraphicsUnit.Pixel)
            Else
                ' Nine-slice case: corners are copied at native size, edges stretch along one
                ' axis, and the centre stretches along both. Example: a 20x30 image, split 5,6,5,6
                ' and a 100x40 control. The top edge goes from a 10-pixel-wide source strip to a
                ' 90-pixel-wide destination, and the centre goes from 10x18 source pixels to
                ' 90x28.
                g.DrawImage(img, New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(m_Split.Width1, 0, Me.ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height1), New Rectangle(m_Split.Width1, 0, img.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height1), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), New Rectangle(img.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(0, m_Split.Height1, m_Split.Width1, Me.ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(0, m_Split.Height1, m_Split.Width1, img.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(m_Split.Width1, m_Split.Height1, Me.ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), Me.ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(m_Split.Width1, m_Split.Height1, img.Width - (m_Split.Width1 + m_Split.Width2), img.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, Me.ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(img.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, img.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(0, Me.ClientRectangle.Height - m_Split.Height2, m_Split.Width1, m_Split.Height2), New Rectangle(0, img.Height - m_Split.Height2, m_Split.Width1, m_Split.Height2), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(m_Split.Width1, Me.ClientRectangle.Height - m_Split.Height2, Me.ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height2), New Rectangle(m_Split.Width1, img.Height - m_Split.Height2, img.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height2), GraphicsUnit.Pixel)
                g.DrawImage(img, New Rectangle(Me.ClientRectangle.Width - m_Split.Width2, Me.ClientRectangle.Height - m_Split.Height2, m_Split.Width2, m_Split.Height2), New Rectangle(img.Width - m_Split.Width2, img.Height - m_Split.Height2, m_Split.Width2, m_Split.Height2), GraphicsUnit.Pixel)
            End If
            If img IsNot m_imgBackImage Then img.Dispose()
        End If

        ' These four values reserve room around the text for the icon. Top starts at 1, so text is
        ' drawn one pixel below the top edge even without an icon.
        Dim leftIconSpacce As Integer = 0
        Dim rightIconSpace As Integer = 0
        Dim topIconSpacce As Integer = 1
        Dim bottomIconSpacce As Integer = 0

        If Not ndIconImage Is Nothing Then

            Dim p As New Point(0, 0)

            ' The icon position comes from GraphicSupport.GetPointAligned, given the icon size,
            ' the client size and ndIconImageAlign.
            p = GraphicSupport.GetPointAligned(ndIconImage.Size, p, New Size(Me.ClientRectangle.Width, Me.ClientRectangle.Height), 4, 4, 4, 4, Me.ndIconImageAlign)

            Dim iconimg As Image = If(Me.Enabled, Me.ndIconImage, GraphicSupport.GetDisabledImage(Me.ndIconImage))

            g.DrawImage(iconimg, p.X, p.Y, iconimg.Width, iconimg.Height)

            If Me.ndIconHoldPlace Then

                ' Left- and right-aligned icons reserve their width plus 5 pixels, for example 21
                ' for a 16-pixel icon at MiddleLeft. BottomCenter and TopCenter reserve the icon
                ' height. MiddleCenter matches no case and reserves nothing, so the text may
                ' overlap the icon.
                Select Case Me.ndIconImageAlign
                    Case Drawing.ContentAlignment.BottomCenter
                        bottomIconSpacce += iconimg.Height
                    Case Drawing.ContentAlignment.BottomLeft, Drawing.ContentAlignment.MiddleLeft, Drawing.ContentAlignment.TopLeft
                        leftIconSpacce += iconimg.Width + 5
                    Case Drawing.ContentAlignment.TopCenter
                        topIconSpacce += iconimg.Height
                    Case Drawing.ContentAlignment.BottomRight, Drawing.ContentAlignment.MiddleRight, Drawing.ContentAlignment.TopRight
                        rightIconSpace += iconimg.Width + 5
                End Select
            End If
            ' Only the disabled copy made above is disposed; the ndIconImage object itself stays
            ' owned by the caller.
            If iconimg IsNot Me.ndIconImage Then iconimg.Dispose()
        End If

        If Me.ndIconMore Then

            Dim iconimg As Image = IIf(m_imgMore Is Nothing, My.Resources.icon_more, m_imgMore)
            ' The marker sits 7 pixels from the right edge and is centred vertically;
            ' rightIconSpace is not changed for it.
            g.DrawImage(iconimg, Me.ClientRectangle.Width - iconimg.Width - 7, (Me.ClientRectangle.Height - iconimg.Height) \ 2)
            If m_imgMore Is Nothing Then iconimg.Dispose()

        End If
        ' The measured height is converted to Integer. It is used only to enlarge the tooltip
        ' line's drawing box when both lines are shown.
        Dim textheight1 As Integer = g.MeasureString(ndText, ndTextFont).Height

        Dim textheight2 As Integer = 0
        ' AndAlso keeps ndToolTip from being read when on-button display is off; when it is
        ' on, an unset ndToolTip is skipped before Trim is called on it.
        If ndShowToolTipOnButton AndAlso Not String.IsNullOrEmpty(ndToolTip) AndAlso ndToolTip.Trim.Length > 0 Then
            textheight2 = g.MeasureString(ndToolTip, ndToolTipFont).Height
            ' Both lines start at the same top-left point and use ndTextAlign, but the tooltip box
            ' is taller by the main text's height. Example: a 40-pixel client with no icon space
            ' gives an area of 39; with a text height of 14, the tooltip box height is 39 + 1 + 14
            ' = 54.
            GraphicSupport.WriteText(g, ndToolTip, ndToolTipFont, Me.Enabled, Me.ndTextAlign, ndToolTipColor, leftIconSpacce, topIconSpacce, Me.ClientRectangle.Width - (leftIconSpacce + rightIconSpace), Me.ClientRectangle.Height - (topIconSpacce + bottomIconSpacce) + 1 + textheight1)

        End If

        ' The main text box height is the area plus 3, minus the tooltip line's height when that
        ' line was drawn. Continuing the example with a tooltip height of 12, it is 39 + 3 - 12 =
        ' 30; with no tooltip line it is 42.
        GraphicSupport.WriteText(g, Me.ndText, ndTextFont, Me.Enabled, Me.ndTextAlign, Me.ndTextColor, leftIconSpacce, topIconSpacce, Me.ClientRectangle.Width - (leftIconSpacce + rightIconSpace), Me.ClientRectangle.Height - (topIconSpacce + bottomIconSpacce) + 3 - textheight2)


    End Sub

#End Region


#Region "私有方法"

    Private Sub ndButton_Resize(ByVal sender As Object, ByVal e As EventArgs)
        Me.Invalidate()
        If Me.ndAutoSize AndAlso Not m_imgBackImage Is Nothing Then
            Me.Size = m_imgBackImage.Size
        End If
    End Sub

    Private Sub ndButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' If no pressed image is set, the leave image is shown while pressed; if neither is set,
        ' the background becomes Nothing and OnPaint skips it.
        m_imgBackImage = IIf(Not ndImageMouseDown Is Nothing, ndImageMouseDown, ndImageMouseLeave)
        Me.Invalidate()
    End Sub


    Private Sub ndButton_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave
        ' Leaving always restores the leave image, even if the button is still held down.
        m_imgBackImage = Me.ndImageMouseLeave
        Me.Invalidate()
    End Sub

    Private Sub ndButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Moves made while the left button is held do not replace the pressed image, so dragging
        ' over the button keeps the pressed look. After release, the next move without a button
        ' switches back to the hover image. The identity check avoids an invalidate on every move
        ' once hover is already shown.
        If e.Button <> MouseButtons.Left AndAlso m_imgBackImage IsNot ndImageMouseHover Then
            ' Without a hover image the leave image is used, so the button then shows no visual
            ' change on hover.
            m_imgBackImage = IIf(Not Me.ndImageMouseHover Is Nothing, Me.ndImageMouseHover, Me.ndImageMouseLeave)
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' 根据设置自动调整控件大小
    ''' </summary>
    Private Sub ReSetSize()
        ' The size follows the first image that is set, checking the leave image, then hover, then
        ' pressed. With ndAutoSize off the size is left alone, and a repaint is still requested.
        If Me.ndAutoSize Then
            If Not Me.ndImageMouseLeave Is Nothing Then
                Me.Size = Me.ndImageMouseLeave.Size
            ElseIf Not ndImageMouseHover Is Nothing Then
                Me.Size = Me.ndImageMouseHover.Size
            ElseIf Not ndImageMouseDown Is Nothing Then
                Me.Size = Me.ndImageMouseDown.Size
            End If
        End If
        Me.Invalidate()
    End Sub

    Private Const WS_EX_TRANSPARENT As Integer = &H20
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' WS_EX_TRANSPARENT asks Windows to paint the siblings beneath this window first, so
            ' areas the images leave uncovered show what lies behind the button.
            cp.ExStyle = cp.ExStyle Or WS_EX_TRANSPARENT
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Because the window is transparent, repainting only the button would keep stale parent pixels
    ''' under changed text or icons. The parent is therefore also invalidated over the button's
    ''' bounds, with children included, so the backdrop and the button are redrawn together.
    ''' </summary>
    Public Sub InvalidateEx()
        Me.Invalidate()
        ' Before the control has a parent, only its own area can be invalidated, so the parent
        ' step is skipped.
        If Not Me.Parent Is Nothing Then
            Dim rc As New Rectangle(Me.Location, Me.Size)
            Me.Parent.Invalidate(rc, True)
        End If
    End Sub
#End Region

    Public Sub ndReflash()
        ' Unlike InvalidateEx, this repaints only the control's own area and leaves the parent's
        ' pixels behind it as they were.
        Me.Invalidate()
    End Sub


End Class
