' Draws a radio button from images. In Button appearance, OnPaint picks one of six images from
' Checked and the mouse state, then stretches it over the client area using the split widths and
' heights. It then places an optional icon and the text. The mouse handlers only set the
' m_MouseDown and m_MouseHover flags and invalidate, and OnPaint reads those flags on every paint.
' The image setters resize the control to the current state's image, and OnAutoSizeChanged keeps
' the base AutoSize off outside Normal appearance so the base class does not override that sizing.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports PriviZo.SDK.Utility

''' <summary>
''' 显示“是/否”或“真/假”这类互斥选项的选择按钮。
''' </summary>
''' <remarks></remarks>
<DefaultEvent("Click")> Public Class ndRadioButton
    Inherits System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Free slot for caller data; nothing in this class reads it.
    ''' </summary>
    Public ndTag As Object

#Region "Member Variable Declarations"
    '//PriviZo 属性
    Private m_ImageChecked As Image
    Private m_ImageChecked_MouseHover As Image
    Private m_ImageChecked_MouseDown As Image
    Private m_ImageUnChecked As Image
    Private m_ImageUnChecked_MouseHover As Image
    Private m_ImageUnChecked_MouseDown As Image
    Private m_imgIcon As System.Drawing.Image
    Private m_IconImageAlign As System.Drawing.ContentAlignment
    ''' <summary>
    ''' Both flags are changed only by the mouse handlers below and read only by OnPaint. Pressed
    ''' takes priority over hover when both are set.
    ''' </summary>
    Private m_MouseDown As Boolean
    Private m_MouseHover As Boolean
    Private m_ToolTip As String
    Private m_ToolTipControl As New ToolTip
    Private m_ForeColorChecked As Drawing.Color
    Private m_PadLeft As Integer
#End Region

    ''' <summary>
    ''' Image chosen for the current state. OnPaint overwrites it on every paint, so values stored
    ''' by the setters only matter for sizing before the next paint.
    ''' </summary>
    Private m_imgBackImage As System.Drawing.Image
    Private m_AutoSize As Boolean
#Region "Private 控制成员"
    ''' <summary>
    ''' Border sizes used to slice the background image. Width1 and Width2 are the left and right
    ''' margins, Height1 and Height2 the top and bottom margins, all in source pixels.
    ''' </summary>
    Private m_Split As ndGuiSplitStructure
#End Region

#Region "和背景有关的属性"
    ''' <summary>
    ''' The string is parsed by ndGuiSplitStructure and read back through GetString. Assigning it
    ''' triggers a repaint with the new slicing.
    ''' </summary>
    <Category("PriviZo 属性"), Description("背景图片的切割位置（Width1,Height1,Width2,Height2）")> _
    Public Property ndSplit() As String
        Get
            Return m_Split.GetString
        End Get
        Set(ByVal value As String)
            m_Split = New ndGuiSplitStructure(value)
            Invalidate()
        End Set
    End Property


    <Category("PriviZo 属性"), Description("Checked 时的图片")> _
    Public Property ndImageChecked() As Image
        Get
            Return m_ImageChecked
        End Get
        Set(ByVal Value As Image)
            ' When the control is already checked, this image takes effect at once: it seeds
            ' m_imgBackImage if empty, the control takes its size, and a repaint follows. When
            ' unchecked, the value is only stored.
            m_ImageChecked = Value
            If Checked = True Then
                If m_imgBackImage Is Nothing Then
                    m_imgBackImage = Value
                End If
                If Value IsNot Nothing Then
                    Me.Size = Value.Size
                End If
                Me.Invalidate()
            End If

        End Set
    End Property

    <Category("PriviZo 属性"), Description("鼠标移到按钮上时显示的图片")> _
    Public Property ndImageCheckedMouseHover() As Image
        Get
            Return Me.m_ImageChecked_MouseHover

        End Get
        Set(ByVal Value As Image)
            m_ImageChecked_MouseHover = Value
            If Checked = True Then
                If m_imgBackImage Is Nothing Then
                    m_imgBackImage = Value
                End If
                ' The hover image drives the control size only when no normal checked image
                ' exists, so the normal image keeps priority for sizing.
                If Me.ndImageChecked Is Nothing Then
                    If Value IsNot Nothing Then
                        Me.Size = Value.Size
                    End If
                End If
                Invalidate()
            End If
        End Set
    End Property


    <Category("PriviZo 属性"), Description("鼠标按下时显示的图片")> _
    Public Property ndImageCheckedMouseDown() As Image
        Get
            Return Me.m_ImageChecked_MouseDown
        End Get
        Set(ByVal Value As Image)
            m_ImageChecked_MouseDown = Value
            If Checked = True Then
                If m_imgBackImage Is Nothing Then
                    m_imgBackImage = Value
                End If
                ' Same sizing rule as the hover image: the normal checked image, when present,
                ' decides the size.
                If Me.ndImageChecked Is Nothing Then
                    If Value IsNot Nothing Then
                        Me.Size = Value.Size
                    End If
                End If
                Invalidate()
            End If

        End Set
    End Property

    <Category("PriviZo 属性"), Description("UnChecked 时的图片")> _
    Public Property ndImageUnChecked() As Image
        Get
            Return m_ImageUnChecked
        End Get
        Set(ByVal Value As Image)
            m_ImageUnChecked = Value
            ' Mirror of ndImageChecked for the unchecked state. It only acts while Checked is
            ' False.
            If Checked = False Then
                If m_imgBackImage Is Nothing Then
                    m_imgBackImage = Value
                End If
                If Value IsNot Nothing Then
                    Me.Size = Value.Size
                End If
                Invalidate()
            End If
        End Set
    End Property

    <Category("PriviZo 属性"), Description("鼠标移到按钮上时显示的图片")> _
        Public Property ndImageUnCheckedMouseHover() As Image
        Get
            Return Me.m_ImageUnChecked_MouseHover
        End Get
        Set(ByVal Value As Image)
            m_ImageUnChecked_MouseHover = Value
            If Checked = False Then
                If m_imgBackImage Is Nothing Then
                    m_imgBackImage = Value
                End If
                ' A hover image sizes the control only if there is no normal unchecked image.
                If Me.ndImageUnChecked Is Nothing Then
                    If Value IsNot Nothing Then
                        Me.Size = Value.Size
                    End If
                End If
                Invalidate()
            End If

        End Set
    End Property

    <Category("PriviZo 属性"), Description("鼠标按下时显示的图片")> _
      Public Property ndImageUnCheckedMouseDown() As Image
        Get
            Return Me.m_ImageUnChecked_MouseDown
        End Get
        Set(ByVal Value As Image)
            m_ImageUnChecked_MouseDown = Value
            If Checked = False Then
                If m_imgBackImage Is Nothing Then
                    m_imgBackImage = Value
                End If
                ' A pressed image sizes the control only if there is no normal unchecked image.
                If Me.ndImageUnChecked Is Nothing Then
                    If Value IsNot Nothing Then
                        Me.Size = Value.Size
                    End If
                End If
                Invalidate()
            End If
        End Set
    End Property

#End Region

#Region "图标与提示"
    ''' <summary>
    ''' 鼠标 Hover 时的提示信息
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ndToolTip() As String
        Get
            Return m_ToolTip
        End Get
        Set(ByVal Value As String)
            m_ToolTip = Value
            ' The ToolTip component is per instance, so each button keeps its own text.
            Me.m_ToolTipControl.SetToolTip(Me, Value)
        End Set
    End Property

    <Category("PriviZo 属性"), Description("按钮上小图标的图片")> _
    Public Overloads Property ndIconImage() As System.Drawing.Image
        Get
            Return m_imgIcon
        End Get
        Set(ByVal Value As System.Drawing.Image)
            ' Icon drawn over the background. A repaint is enough because the control size does
            ' not depend on it.
            m_imgIcon = Value
            Me.Invalidate()
        End Set
    End Property

    <Category("PriviZo 属性"), Description("按钮上小图标的对齐方式")> _
    Public Overloads Property ndIconImageAlign() As System.Drawing.ContentAlignment
        Get
            Return m_IconImageAlign
        End Get
        Set(ByVal Value As System.Drawing.ContentAlignment)
            ' This alignment also decides where OnPaint reserves room for the text. Until set, the
            ' field holds 0, which matches none of the cases in OnPaint, so no text space is
            ' reserved.
            m_IconImageAlign = Value
            Me.Invalidate()
        End Set
    End Property
#End Region

    <Category("PriviZo 属性"), Description("是否根据图片大小自动调整按钮大小"), Browsable(True)> _
   Public Overloads Property ndAutoSize() As Boolean
        Get
            Return m_AutoSize
        End Get
        Set(ByVal Value As Boolean)
            ' The resize here depends only on whether an image has been recorded, not on the value
            ' just assigned.
            m_AutoSize = Value
            If Not Me.m_imgBackImage Is Nothing Then
                Me.Size = Me.m_imgBackImage.Size
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text colour used in place of ForeColor while the button is checked.
    ''' </summary>
    Public Property ForeColor_Checked() As Drawing.Color
        Get
            Return m_ForeColorChecked
        End Get
        Set(ByVal Value As Drawing.Color)
            m_ForeColorChecked = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Left offset in pixels for both the icon anchor point and the start of the text.
    ''' </summary>
    Public Property PadLeft() As Integer
        Get
            Return m_PadLeft
        End Get
        Set(ByVal Value As Integer)
            m_PadLeft = Value
        Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim gBuffer As Graphics
        gBuffer = e.Graphics
        ' Image selection order: pressed, then hover, then plain state. A missing pressed or hover
        ' image falls back to the normal image of the same Checked state, so only the two normal
        ' images are needed.
        If m_MouseDown = True Then
            If Checked Then
                m_imgBackImage = IIf(Not Me.ndImageCheckedMouseDown Is Nothing, Me.ndImageCheckedMouseDown, Me.ndImageChecked)
            Else
                m_imgBackImage = IIf(Not Me.ndImageUnCheckedMouseDown Is Nothing, Me.ndImageUnCheckedMouseDown, Me.ndImageUnChecked)
            End If
        ElseIf m_MouseHover = True Then
            If Checked = True Then
                m_imgBackImage = IIf(Not Me.ndImageCheckedMouseHover Is Nothing, Me.ndImageCheckedMouseHover, Me.ndImageChecked)
            Else
                m_imgBackImage = IIf(Not Me.ndImageUnCheckedMouseHover Is Nothing, Me.ndImageUnCheckedMouseHover, Me.ndImageUnChecked)
            End If
        Else
            m_imgBackImage = IIf(Checked, ndImageChecked, ndImageUnChecked)
        End If

        'Clear Control and redraw borders again
        Dim iPadLeft, hP, vP, iR As Integer
        ' Background images are drawn only in Button appearance. Otherwise, or with no image, the
        ' area is just cleared to BackColor and only the icon and text follow. The base class
        ' paint is never called, so no standard radio circle is drawn.
        If Me.Appearance = System.Windows.Forms.Appearance.Button AndAlso m_imgBackImage IsNot Nothing Then
            gBuffer.Clear(Me.BackColor)
            ' When disabled, a derived image from GraphicSupport is drawn instead. It is disposed
            ' after drawing unless it is the stored image itself.
            Dim curImg As Drawing.Image = If(Me.Enabled, Me.m_imgBackImage, GraphicSupport.GetDisabledImage(Me.m_imgBackImage))
            ' With zero side margins, the image is cut into three horizontal bands. The top and
            ' bottom bands keep their source heights and the middle stretches; all three stretch
            ' across the full width. When all four margins are zero, the outer bands are empty and
            ' the whole image stretches over the whole client area.
            If Me.m_Split.Width1 = 0 OrElse Me.m_Split.Width2 = 0 Then '纵向分割方式 (0,?) 或 (?,0)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(0, 0, Me.ClientRectangle.Width, Me.m_Split.Height1), New Drawing.Rectangle(0, 0, curImg.Width, Me.m_Split.Height1), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(0, Me.m_Split.Height1, Me.ClientRectangle.Width, Me.ClientRectangle.Height - (Me.m_Split.Height1 + Me.m_Split.Height2)), New Drawing.Rectangle(0, Me.m_Split.Height1, curImg.Width, curImg.Height - (Me.m_Split.Height1 + Me.m_Split.Height2)), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(0, Me.ClientRectangle.Height - Me.m_Split.Height2, Me.ClientRectangle.Width, Me.m_Split.Height2), New Drawing.Rectangle(0, curImg.Height - Me.m_Split.Height2, curImg.Width, Me.m_Split.Height2), GraphicsUnit.Pixel)
            ElseIf Me.m_Split.Height1 = 0 OrElse Me.m_Split.Height2 = 0 Then '横向分割方式 (0,?) 或 (?,0)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(0, 0, Me.m_Split.Width1, Me.ClientRectangle.Height), New Drawing.Rectangle(0, 0, Me.m_Split.Width1, curImg.Height), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(Me.m_Split.Width1, 0, Me.ClientRectangle.Width - (Me.m_Split.Width1 + Me.m_Split.Width2), Me.ClientRectangle.Height), New Drawing.Rectangle(Me.m_Split.Width1, 0, curImg.Width - (Me.m_Split.Width1 + Me.m_Split.Width2), curImg.Height), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(Me.ClientRectangle.Width - Me.m_Split.Width2, 0, Me.m_Split.Width2, Me.ClientRectangle.Height), New Drawing.Rectangle(curImg.Width - Me.m_Split.Width2, 0, Me.m_Split.Width2, curImg.Height), GraphicsUnit.Pixel)
            Else '四个部分的分割方式
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(0, 0, Me.m_Split.Width1, Me.m_Split.Height1), New Drawing.Rectangle(0, 0, Me.m_Split.Width1, Me.m_Split.Height1), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(Me.m_Split.Width1, 0, Me.ClientRectangle.Width - (Me.m_Split.Width1 + Me.m_Split.Width2), Me.m_Split.Height1), New Drawing.Rectangle(Me.m_Split.Width1, 0, curImg.Width - (Me.m_Split.Width1 + Me.m_Split.Width2), Me.m_Split.Height1), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(Me.ClientRectangle.Width - Me.m_Split.Width2, 0, Me.m_Split.Width2, Me.m_Split.Height1), New Drawing.Rectangle(curImg.Width - Me.m_Split.Width2, 0, Me.m_Split.Width2, Me.m_Split.Height1), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(0, Me.m_Split.Height1, Me.m_Split.Width1, Me.ClientRectangle.Height - (Me.m_Split.Height1 + Me.m_Split.Height2)), New Drawing.Rectangle(0, Me.m_Split.Height1, Me.m_Split.Width1, curImg.Height - (Me.m_Split.Height1 + Me.m_Split.Height2)), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(Me.m_Split.Width1, Me.m_Split.Height1, Me.ClientRectangle.Width - (Me.m_Split.Width1 + Me.m_Split.Width2), Me.ClientRectangle.Height - (Me.m_Split.Height1 + Me.m_Split.Height2)), New Drawing.Rectangle(Me.m_Split.Width1, Me.m_Split.Height1, curImg.Width - (Me.m_Split.Width1 + Me.m_Split.Width2), curImg.Height - (Me.m_Split.Height1 + Me.m_Split.Height2)), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(Me.ClientRectangle.Width - Me.m_Split.Width2, Me.m_Split.Height1, Me.m_Split.Width2, Me.ClientRectangle.Height - (Me.m_Split.Height1 + Me.m_Split.Height2)), New Drawing.Rectangle(curImg.Width - Me.m_Split.Width2, Me.m_Split.Height1, Me.m_Split.Width2, curImg.Height - (Me.m_Split.Height1 + Me.m_Split.Height2)), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(0, Me.ClientRectangle.Height - Me.m_Split.Height2, Me.m_Split.Width1, Me.m_Split.Height2), New Drawing.Rectangle(0, curImg.Height - Me.m_Split.Height2, Me.m_Split.Width1, Me.m_Split.Height2), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(Me.m_Split.Width1, Me.ClientRectangle.Height - Me.m_Split.Height2, Me.ClientRectangle.Width - (Me.m_Split.Width1 + Me.m_Split.Width2), Me.m_Split.Height2), New Drawing.Rectangle(Me.m_Split.Width1, curImg.Height - Me.m_Split.Height2, curImg.Width - (Me.m_Split.Width1 + Me.m_Split.Width2), Me.m_Split.Height2), GraphicsUnit.Pixel)
                gBuffer.DrawImage(curImg, New Drawing.Rectangle(Me.ClientRectangle.Width - Me.m_Split.Width2, Me.ClientRectangle.Height - Me.m_Split.Height2, m_Split.Width2, m_Split.Height2), New Drawing.Rectangle(curImg.Width - m_Split.Width2, curImg.Height - Me.m_Split.Height2, Me.m_Split.Width2, Me.m_Split.Height2), GraphicsUnit.Pixel)
            End If
            ' Reference comparison: only the disabled copy made above is disposed, never the
            ' caller's image.
            If curImg IsNot Me.m_imgBackImage Then curImg.Dispose()

        Else
            gBuffer.Clear(Me.BackColor)
        End If

        'Paint Icon and Text
        '  1)Assigning horizontal and vertical padding
        '  2)Checking for the existance of icon
        iPadLeft = Me.PadLeft
        ' hP is the space reserved at the right of the text, vP the offset from the top, and iR
        ' the space reserved at the bottom. vP starts at 1 so text sits one pixel down.
        hP = 0
        vP = 1
        iR = 0
        If ndIconImage IsNot Nothing Then
            Dim iconSize As Size = ndIconImage.Size
            Dim iconPoint As New Point(PadLeft, 0)
            ' GraphicSupport places the icon inside the client area according to ndIconImageAlign,
            ' with 4-pixel margins and PadLeft as the horizontal anchor.
            Dim imgPoint As Point = GraphicSupport.GetPointAligned(iconSize, iconPoint, New Size(Me.ClientRectangle.Width, Me.ClientRectangle.Height), 4, 4, 4, 4, ndIconImageAlign)
            Dim curImage As Drawing.Image = If(Me.Enabled, ndIconImage, GraphicSupport.GetDisabledImage(ndIconImage))
            gBuffer.DrawImage(curImage, imgPoint.X, imgPoint.Y, curImage.Width, curImage.Height)
            ' The text rectangle is shrunk on the side where the icon sits. Left and right
            ' alignments add the icon width plus 6 pixels of gap, TopCenter and BottomCenter add
            ' the icon height, and MiddleCenter reserves nothing, so text draws over the icon.
            ' Example: a 16-pixel icon at MiddleLeft with PadLeft 5 starts the text at x=27.
            Select Case ndIconImageAlign
                Case ContentAlignment.BottomCenter
                    iR = iR + curImage.Height
                Case ContentAlignment.MiddleLeft, ContentAlignment.TopLeft, ContentAlignment.BottomLeft
                    iPadLeft = iPadLeft + curImage.Width + 6
                Case ContentAlignment.MiddleRight, ContentAlignment.TopRight, ContentAlignment.BottomRight
                    hP = hP + curImage.Width + 6
                Case ContentAlignment.TopCenter
                    vP = vP + curImage.Height
            End Select
            ' Disposes only the disabled copy, as with the background.
            If curImage IsNot ndIconImage Then curImage.Dispose()
        End If

        'Draw Controls Text
        GraphicSupport.WriteText(gBuffer, Me.Text, Me.Font, Me.Enabled, Me.TextAlign, IIf(Checked, Me.ForeColor_Checked, Me.ForeColor), iPadLeft, vP, Me.ClientRectangle.Width - (iPadLeft + hP), Me.ClientRectangle.Height - (vP + iR) + 3)
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached elsewhere. With ndAutoSize on, it snaps
    ''' the size back to the current image. Setting Size to the same value again does not raise
    ''' another resize.
    ''' </summary>
    Private Sub ndRadioButton_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Invalidate()
        If Me.ndAutoSize AndAlso Me.m_imgBackImage IsNot Nothing Then
            Size = Me.m_imgBackImage.Size
        End If
    End Sub

    Private Sub ndRadioButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' The guard repaints only on a real state change. Any mouse button sets the pressed flag.
        If Not m_MouseDown Then
            m_MouseDown = True
            Me.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Entering sets the hover flag so OnPaint picks the hover image if one exists.
    ''' </summary>
    Private Sub ndRadioButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        If Not m_MouseHover Then
            m_MouseHover = True
            Me.Invalidate()
        End If
    End Sub

    Private Sub ndRadioButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        ' Leaving clears only the hover flag. A pressed flag stays until MouseUp.
        If m_MouseHover Then
            m_MouseHover = False
            Me.Invalidate()
        End If
    End Sub

    Private Sub ndRadioButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' Clearing the pressed flag lets OnPaint go back to the hover or plain image.
        If m_MouseDown = True Then
            m_MouseDown = False
            Me.Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnAutoSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnAutoSizeChanged(e)
        ' In Button appearance the size comes from the images, so the base AutoSize is forced off.
        ' Assigning False again does not recurse, because the property raises AutoSizeChanged only
        ' when its value changes.
        If Me.Appearance <> System.Windows.Forms.Appearance.Normal Then
            Me.AutoSize = False
        End If

    End Sub

End Class
