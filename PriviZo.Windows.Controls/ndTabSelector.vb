''' <summary>
''' A tab-style toggle control that works like a radio button: a click sets Checked, and a checked
''' control clears every sibling of exactly the same type in its parent. The control has no opaque
''' background of its own. It asks the parent to repaint the area under it, then draws a skin image
''' and a title on top. The skin image is picked by state in this order: pressed, then checked, then
''' hovered, then normal. Mouse handlers and the Checked setter only record state and request a
''' repaint; all drawing decisions are made in OnPaint.
''' </summary>
Public Class ndTabSelector
    Inherits UserControl

#Region " Public Property "

    ''' <summary>
    ''' Raised only when Checked actually changes value, after sibling controls have been cleared
    ''' and before the repaint is requested.
    ''' </summary>
    Public Event CheckedChanged As EventHandler

    Private m_skinNormalImage As Image ' 正常皮肤图片

    Private isMouseInControl As Boolean ' 鼠标是否在控件上
    Private isMouseDown As Boolean ' 鼠标按下

    Private m_titleText As String
    ''' <summary>
    ''' Like the colour and image properties below, setting this does not repaint; the new value
    ''' appears on the next paint.
    ''' </summary>
    Public Property TitleText() As String
        Get
            Return m_titleText
        End Get
        Set(ByVal Value As String)
            m_titleText = Value
        End Set
    End Property
    Private m_titleTextAlign As ContentAlignment
    ''' <summary>
    ''' 标题对齐方式
    ''' </summary>
    ''' <value>标题对齐方式</value>
    ''' <returns>标题对齐方式</returns>
    Public Property TitleTextAlign() As ContentAlignment
        Get
            Return m_titleTextAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            m_titleTextAlign = Value
        End Set
    End Property

    Private m_onCheckTitleColor As Color
    Public Property OnCheckTitleColor() As Color
        Get
            Return m_onCheckTitleColor
        End Get
        Set(ByVal Value As Color)
            m_onCheckTitleColor = Value
        End Set
    End Property
    Private m_onUnCheckTitleColor As Color
    Public Property OnUnCheckTitleColor() As Color
        Get
            Return m_onUnCheckTitleColor
        End Get
        Set(ByVal Value As Color)
            m_onUnCheckTitleColor = Value
        End Set
    End Property

    ' 皮肤 MouseHover 时的图片
    Private m_skinMouseHoverImage As Image
    Public Property SkinNormalImage() As Image
        Get
            Return m_skinNormalImage
        End Get
        Set(ByVal Value As Image)
            m_skinNormalImage = Value
        End Set
    End Property
    Public Property SkinMouseHoverImage() As Image
        Get
            Return m_skinMouseHoverImage
        End Get
        Set(ByVal Value As Image)
            m_skinMouseHoverImage = Value
        End Set
    End Property
    Private m_skinMouseDownImage As Image
    Public Property SkinMouseDownImage() As Image
        Get
            Return m_skinMouseDownImage
        End Get
        Set(ByVal Value As Image)
            m_skinMouseDownImage = Value
        End Set
    End Property
    Private m_skinCheckedImage As Image
    Public Property SkinCheckedImage() As Image
        Get
            Return m_skinCheckedImage
        End Get
        Set(ByVal Value As Image)
            m_skinCheckedImage = Value
        End Set
    End Property
    ''' <summary>
    ''' Pixel margins of the skin image that keep their native size while the rest is stretched. The
    ''' same values are applied to the source image and to the control, so they must fit inside
    ''' both.
    ''' </summary>
    Private skinImageReserveRect As Padding


    Private isChecked As Boolean
    Public Property Checked() As Boolean
        Get
            Return isChecked
        End Get
        Set(ByVal Value As Boolean)
            ' The old value is kept so that assigning the current value again does nothing: no
            ' sibling clearing, no event and no repaint.
            Dim oldValue As Boolean = isChecked
            isChecked = Value
            If oldValue <> isChecked Then
                ' Siblings are cleared before this control's event is raised. Each cleared sibling
                ' raises its own CheckedChanged first.
                Call RefreshCheckedState()
                RaiseEvent CheckedChanged(Me, New EventArgs)
                InvalidateEx()
            End If
        End Set
    End Property

    Private Sub RefreshCheckedState()
        ' Runs only when becoming checked. With one child the parent holds only this control, so
        ' there is nothing to clear.
        If isChecked AndAlso Me.Parent IsNot Nothing AndAlso Me.Parent.Controls.Count > 1 Then
            For Each ctrl As Control In Me.Parent.Controls
                ' Siblings must be of exactly this type, so subclasses are not cleared. A sibling
                ' This control itself is also left as it is.
                If (ctrl.GetType() Is Me.GetType()) AndAlso ctrl IsNot Me Then
                    ' The type check above guarantees this cast succeeds. Setting False on a
                    ' sibling re-enters its setter, but its RefreshCheckedState stops at the
                    ' isChecked test, so there is no recursion loop.
                    TryCast(ctrl, ndTabSelector).Checked = False
                End If
            Next
        End If
    End Sub


#End Region

#Region " Mouse Event "

    ''' <summary>
    ''' The repaint is skipped when there is no hover image, because OnPaint would then draw the
    ''' same image as before.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        isMouseInControl = True
        If SkinMouseHoverImage IsNot Nothing Then
            InvalidateEx()
        End If
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        isMouseInControl = False
        If SkinMouseHoverImage IsNot Nothing Then
            InvalidateEx()
        End If
    End Sub
    ''' <summary>
    ''' The pressed flag is set even without a pressed image. While it is set, OnPaint stays on the
    ''' normal image and skips the checked and hover images.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        isMouseDown = True
        If SkinMouseDownImage IsNot Nothing Then
            InvalidateEx()
        End If
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        isMouseDown = False
        If SkinMouseDownImage IsNot Nothing Then
            InvalidateEx()
        End If
    End Sub

#End Region

#Region " 外观 "

    Private Const WS_EX_TRANSPARENT As Integer = &H20
    ''' <summary>
    ''' Adds the Win32 extended style WS_EX_TRANSPARENT so that what lies beneath the control shows
    ''' through. It works together with the empty OnPaintBackground and with the parent invalidation
    ''' in InvalidateEx.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim pa As CreateParams = MyBase.CreateParams
            pa.ExStyle = pa.ExStyle Or WS_EX_TRANSPARENT
            Return pa
        End Get
    End Property

    ''' <summary>
    ''' 刷新
    ''' </summary>
    Protected Sub InvalidateEx()
        ' A control with no parent requests no repaint at all, so state changes on an unparented
        ' control are not drawn until something else repaints it.
        If (Me.Parent Is Nothing) Then Return

        Dim rc As New Rectangle(Me.Location, Me.Size)

        ' Location is in the parent's client coordinates, so this marks exactly the parent area
        ' under the control. Passing True also repaints the children there, so the parent
        ' background is drawn first and this control paints over it.
        Me.Parent.Invalidate(rc, True)
    End Sub

    ''' <summary>
    ''' Left empty on purpose so the background is not erased. Without this, the see-through effect
    ''' would be covered by a solid fill.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        ' Pressed wins over checked, and checked wins over hover. If the checked image is missing,
        ' a checked control under the mouse shows the hover image. Any state whose image is
        ' missing falls back to the normal image.
        Dim skinImage As Image = m_skinNormalImage
        If isMouseDown Then
            If m_skinMouseDownImage IsNot Nothing Then
                skinImage = m_skinMouseDownImage
            End If
        ElseIf isChecked AndAlso m_skinCheckedImage IsNot Nothing Then
            skinImage = m_skinCheckedImage
        ElseIf isMouseInControl Then
            If m_skinMouseHoverImage IsNot Nothing Then
                skinImage = m_skinMouseHoverImage
            End If
        End If

        Dim g As Graphics = pevent.Graphics

        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        g.CompositingQuality = System.Drawing.Drawing2D.CompositingQuality.HighSpeed
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.High

        If (skinImage IsNot Nothing) Then

            ' With Left or Right at zero, the image is cut into three horizontal bands stretched
            ' to the full width. Example: image 100x30, Top=5, Bottom=5, control 200x40 gives
            ' destinations (0,0,200,5), (0,5,200,30) and (0,35,200,5), taken from sources
            ' (0,0,100,5), (0,5,100,20) and (0,25,100,5). With all margins zero, the outer bands
            ' have zero height and the middle band stretches the whole image over the control.
            If (skinImageReserveRect.Left = 0) OrElse (skinImageReserveRect.Right = 0) Then
                g.DrawImage(skinImage, New Rectangle(0, 0, Me.ClientRectangle.Width, skinImageReserveRect.Top), New Rectangle(0, 0, skinImage.Width, skinImageReserveRect.Top), GraphicsUnit.Pixel)
                g.DrawImage(skinImage, New Rectangle(0, skinImageReserveRect.Top, Me.ClientRectangle.Width, Me.ClientRectangle.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), New Rectangle(0, skinImageReserveRect.Top, skinImage.Width, skinImage.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), GraphicsUnit.Pixel)
                g.DrawImage(skinImage, New Rectangle(0, Me.ClientRectangle.Height - skinImageReserveRect.Bottom, Me.ClientRectangle.Width, skinImageReserveRect.Bottom), New Rectangle(0, skinImage.Height - skinImageReserveRect.Bottom, skinImage.Width, skinImageReserveRect.Bottom), GraphicsUnit.Pixel)
            ElseIf ((skinImageReserveRect.Top <> 0) OrElse (skinImageReserveRect.Bottom <> 0)) Then
                g.DrawImage(skinImage, New Rectangle(0, 0, skinImageReserveRect.Left, skinImageReserveRect.Top), New Rectangle(0, 0, skinImageReserveRect.Left, skinImageReserveRect.Top), GraphicsUnit.Pixel)
                g.DrawImage(skinImage, New Rectangle(skinImageReserveRect.Left, 0, Me.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), skinImageReserveRect.Top), New Rectangle(skinImageReserveRect.Left, 0, skinImage.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), skinImageReserveRect.Top), GraphicsUnit.Pixel)
                g.DrawImage(skinImage, New Rectangle(Me.Width - skinImageReserveRect.Right, 0, skinImageReserveRect.Right, skinImageReserveRect.Top), New Rectangle(skinImage.Width - skinImageReserveRect.Right, 0, skinImageReserveRect.Right, skinImageReserveRect.Top), GraphicsUnit.Pixel)

                g.DrawImage(skinImage, New Rectangle(0, skinImageReserveRect.Top, skinImageReserveRect.Left, Me.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), New Rectangle(0, skinImageReserveRect.Top, skinImageReserveRect.Left, skinImage.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), GraphicsUnit.Pixel)
                g.DrawImage(skinImage, New Rectangle(skinImageReserveRect.Left, skinImageReserveRect.Top, Me.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), Me.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), New Rectangle(skinImageReserveRect.Left, skinImageReserveRect.Top, skinImage.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), skinImage.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), GraphicsUnit.Pixel)
                g.DrawImage(skinImage, New Rectangle(Me.Width - skinImageReserveRect.Right, skinImageReserveRect.Top, skinImageReserveRect.Right, Me.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), New Rectangle(skinImage.Width - skinImageReserveRect.Right, skinImageReserveRect.Top, skinImageReserveRect.Right, skinImage.Height - (skinImageReserveRect.Top + skinImageReserveRect.Bottom)), GraphicsUnit.Pixel)

                g.DrawImage(skinImage, New Rectangle(0, Me.Height - skinImageReserveRect.Bottom, skinImageReserveRect.Left, skinImageReserveRect.Bottom), New Rectangle(0, skinImage.Height - skinImageReserveRect.Bottom, skinImageReserveRect.Left, skinImageReserveRect.Bottom), GraphicsUnit.Pixel)
                g.DrawImage(skinImage, New Rectangle(skinImageReserveRect.Left, Me.Height - skinImageReserveRect.Bottom, Me.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), skinImageReserveRect.Bottom), New Rectangle(skinImageReserveRect.Left, skinImage.Height - skinImageReserveRect.Bottom, skinImage.Width - (skinImageReserveRect.Left + skinImageReserveRect.Right), skinImageReserveRect.Bottom), GraphicsUnit.Pixel)
                g.DrawImage(skinImage, New Rectangle(Me.Width - skinImageReserveRect.Right, Me.Height - skinImageReserveRect.Bottom, skinImageReserveRect.Right, skinImageReserveRect.Bottom), New Rectangle(skinImage.Width - skinImageReserveRect.Right, skinImage.Height - skinImageReserveRect.Bottom, skinImageReserveRect.Right, skinImageReserveRect.Bottom), GraphicsUnit.Pixel)
            End If
        End If

        ' In Visual Basic a Nothing string compares equal to String.Empty, so a title that was
        ' never set draws no text either.
        If m_titleText <> String.Empty Then
            Dim titleColor As Color
            ' Only the checked state picks the colour; hover and pressed states use the unchecked
            ' colour.
            If (isChecked) Then
                titleColor = m_onCheckTitleColor
            Else
                titleColor = m_onUnCheckTitleColor
            End If
            Dim bs As SolidBrush = New SolidBrush(titleColor)
            Dim sfzf As New RectangleF(0, 0, 0, 0)
            Dim sizeF As New SizeF
            sizeF = g.MeasureString(Me.Text, Me.Font)
            Dim sf As StringFormat = New StringFormat()

            ' Splits the ContentAlignment value into a horizontal Alignment and a vertical
            ' LineAlignment. A value matching no case leaves the StringFormat defaults, Near and
            ' Near, which place the text at the top left.
            Select Case (m_titleTextAlign)
                Case ContentAlignment.TopLeft
                    sf.Alignment = StringAlignment.Near
                    sf.LineAlignment = StringAlignment.Near
                Case ContentAlignment.TopCenter
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Near
                Case ContentAlignment.TopRight
                    sf.Alignment = StringAlignment.Far
                    sf.LineAlignment = StringAlignment.Near
                Case ContentAlignment.MiddleLeft
                    sf.Alignment = StringAlignment.Near
                    sf.LineAlignment = StringAlignment.Center
                Case ContentAlignment.MiddleCenter
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center
                Case ContentAlignment.MiddleRight
                    sf.Alignment = StringAlignment.Far
                    sf.LineAlignment = StringAlignment.Center
                Case ContentAlignment.BottomLeft
                    sf.Alignment = StringAlignment.Near
                    sf.LineAlignment = StringAlignment.Far
                Case ContentAlignment.BottomCenter
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Far
                Case ContentAlignment.BottomRight
                    sf.Alignment = StringAlignment.Far
                    sf.LineAlignment = StringAlignment.Far
            End Select

            ' The layout rectangle is the whole control, so alignment is relative to the full
            ' bounds and ignores the image margins.
            g.DrawString(m_titleText, Me.Font, bs, New RectangleF(0, 0, Me.Width, Me.Height), sf)
            ' The brush and format are created on every paint, so they are disposed here to avoid
            ' leaking GDI+ objects.
            bs.Dispose()
            bs = Nothing
            sf.Dispose()
        End If

    End Sub


#End Region

    ''' <summary>
    ''' This only ever sets True. Clicking a tab that is already checked changes nothing, so a tab
    ''' cannot be unchecked by clicking it.
    ''' </summary>
    Private Sub ndTabSelector_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        Checked = True
    End Sub
End Class
