' Draws a check box in Button appearance as a skinned button, with six background images for
' checked and unchecked states in normal, hover and pressed conditions. It adds an optional
' aligned icon and the control's text on top. The mouse handlers set two flags and invalidate;
' OnPaint reads those flags and Checked to choose m_imgBackImage, falling back to the plain
' checked or unchecked image when a hover or pressed variant is missing. It then draws that image
' as three bands or nine tiles, following the cuts parsed from ndSplit. The image setters,
' ndAutoSize and AutoSize all go through ReSetSize, which sizes the control to the first available
' image when auto sizing is on and then repaints. When disabled, both the background and the icon
' are drawn from a disabled copy that is disposed after use.
Imports PriviZo.SDK
Imports PriviZo.SDK.Utility

<System.ComponentModel.DefaultEvent("Click")> _
Public Class ndCheckButton
    Inherits CheckBox

#Region "Overloads"

    Private m_ImageChecked As Image = Nothing  'Checked 时的图片
    Private m_ImageUnChecked As Image = Nothing      'UnChecked 时的图片

    Private m_ImageChecked_MouseHover As Image = Nothing    '鼠标放上前的图片
    Private m_ImageChecked_MouseDown As Image = Nothing  '鼠标按下时的图片
    Private m_ImageUnChecked_MouseHover As Image = Nothing    '鼠标放上前的图片
    Private m_ImageUnChecked_MouseDown As Image = Nothing  '鼠标按下时的图片
    Private m_imgIcon As Image '图标图片
    Private m_IconImageAlign As ContentAlignment
    ''' <summary>
    ''' Set only by the mouse handlers and read by OnPaint. The pressed flag outranks the hover flag
    ''' when both are true.
    ''' </summary>
    Private m_MouseDown As Boolean
    Private m_MouseHover As Boolean
    ''' <summary>
    ''' Holds the background chosen by the most recent paint, or a seed from the unchecked pressed
    ''' setter. The Resize handler sizes the control from it.
    ''' </summary>
    Private m_imgBackImage As Image
    ''' <summary>
    ''' Backs both ndAutoSize and the shadowing AutoSize, so the two properties can never disagree.
    ''' </summary>
    Private m_AutoSize As Boolean
    Private m_Split As New ndGuiSplitStructure '背景图片的切割位置

    <System.ComponentModel.Description("背景图片的切割位置（Width1,Height1,Width2,Height2）"), System.ComponentModel.Category("PriviZo 属性")> _
    Public Property ndSplit() As String
        Get
            Return m_Split.GetString
        End Get
        Set(ByVal value As String)
            ' The string is parsed into a fresh structure. Only a repaint follows, because the
            ' cuts affect drawing and not size.
            m_Split = New ndGuiSplitStructure(value)
            Invalidate()
        End Set
    End Property
    <System.ComponentModel.Description("Checked 时的图片"), System.ComponentModel.Category("PriviZo 属性")> _
    Public Property ndImageChecked() As Image
        Get
            Return m_ImageChecked
        End Get
        Set(ByVal Value As Image)
            m_ImageChecked = Value
            ' Every image setter routes through ReSetSize, so with auto sizing on, adding any
            ' image can change the control's size immediately, not only the image for the current
            ' state.
            ReSetSize()
        End Set
    End Property
    <System.ComponentModel.Description("鼠标移到按钮上时显示的图片"), System.ComponentModel.Category("PriviZo 属性")> _
    Public Property ndImageCheckedMouseHover() As Image
        Get
            Return m_ImageChecked_MouseHover
        End Get
        Set(ByVal Value As Image)
            m_ImageChecked_MouseHover = Value
            ReSetSize()
        End Set
    End Property
    <System.ComponentModel.Description("鼠标按下时显示的图片"), System.ComponentModel.Category("PriviZo 属性")> _
    Public Property ndImageCheckedMouseDown() As Image
        Get
            Return m_ImageChecked_MouseDown
        End Get
        Set(ByVal Value As Image)
            m_ImageChecked_MouseDown = Value
            ReSetSize()
        End Set
    End Property
    <System.ComponentModel.Description("UnChecked 时的图片"), System.ComponentModel.Category("PriviZo 属性")> _
    Public Property ndImageUnChecked() As Image
        Get
            Return m_ImageUnChecked
        End Get
        Set(ByVal Value As Image)
            m_ImageUnChecked = Value
            ReSetSize()
        End Set
    End Property
    <System.ComponentModel.Description("鼠标移到按钮上时显示的图片"), System.ComponentModel.Category("PriviZo 属性")> _
    Public Property ndImageUnCheckedMouseHover() As Image
        Get
            Return m_ImageUnChecked_MouseHover
        End Get
        Set(ByVal Value As Image)
            m_ImageUnChecked_MouseHover = Value
            ReSetSize()
        End Set
    End Property
    <System.ComponentModel.Description("鼠标按下时显示的图片"), System.ComponentModel.Category("PriviZo 属性")> _
    Public Property ndImageUnCheckedMouseDown() As Image
        Get
            Return m_ImageUnChecked_MouseDown
        End Get
        Set(ByVal Value As Image)
            m_ImageUnChecked_MouseDown = Value
            ' This setter does not go through ReSetSize. It resizes only while unchecked, only
            ' when no plain unchecked image exists, and only when ndAutoSize is on.
            If Not Checked Then
                ' The background is seeded only while it is still empty. The Resize handler can
                ' then size from it before OnPaint chooses a background.
                If m_imgBackImage Is Nothing Then m_imgBackImage = Value
                If ndAutoSize AndAlso ndImageUnChecked Is Nothing AndAlso Value IsNot Nothing Then Size = Value.Size
            End If

        End Set
    End Property
    <System.ComponentModel.Description("按钮上小图标的图片"), System.ComponentModel.Category("PriviZo 属性")> _
    Public Property ndIconImage() As Image
        Get
            Return m_imgIcon
        End Get
        Set(ByVal Value As Image)
            ' Icon changes only repaint; the icon never influences the control's size.
            m_imgIcon = Value
            Invalidate()
        End Set
    End Property
    <System.ComponentModel.Description("按钮上小图标的对齐方式"), System.ComponentModel.Category("PriviZo 属性")> _
    Public Property ndIconImageAlign() As ContentAlignment
        Get
            Return m_IconImageAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            m_IconImageAlign = Value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Turning this on applies ReSetSize immediately, so the control snaps to an image size at once
    ''' when a matching image exists.
    ''' </summary>
    <System.ComponentModel.Description("是否根据图片大小自动调整按钮大小"), System.ComponentModel.Category("PriviZo 属性"), System.ComponentModel.Browsable(True)> _
        Public Property ndAutoSize() As Boolean
        Get
            Return m_AutoSize
        End Get
        Set(ByVal Value As Boolean)
            m_AutoSize = Value
            ReSetSize()
        End Set
    End Property
    ''' <summary>
    ''' Inside this class, an unqualified AutoSize resolves to this property, not the base one, so
    ''' code here that sets AutoSize updates m_AutoSize and calls ReSetSize.
    ''' </summary>
    <System.ComponentModel.Description("是否根据图片大小自动调整按钮大小"), System.ComponentModel.Category("PriviZo 属性"), System.ComponentModel.Browsable(True)> _
    Public Overloads Property AutoSize() As Boolean
        Get
            Return m_AutoSize
        End Get
        Set(ByVal Value As Boolean)
            m_AutoSize = Value
            ReSetSize()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The background is chosen on every paint, even in Normal appearance, so m_imgBackImage always
    ''' reflects the current mouse and check state.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        '当按钮位置或长宽发生改变时触发那此用自定义的背景画法
        Dim g As Graphics = e.Graphics

        ' Example: when the control is checked and hovered but ndImageCheckedMouseHover is
        ' Nothing, the plain ndImageChecked is used. If that is also Nothing, the background is
        ' Nothing and the area is cleared to BackColor.
        If m_MouseDown Then
            If Checked Then
                m_imgBackImage = IIf(ndImageCheckedMouseDown IsNot Nothing, ndImageCheckedMouseDown, ndImageChecked)
            Else
                m_imgBackImage = IIf(ndImageUnCheckedMouseDown IsNot Nothing, ndImageUnCheckedMouseDown, ndImageUnChecked)
            End If
        ElseIf m_MouseHover Then
            If Checked Then
                m_imgBackImage = IIf(ndImageCheckedMouseHover IsNot Nothing, ndImageCheckedMouseHover, ndImageChecked)
            Else
                m_imgBackImage = IIf(ndImageUnCheckedMouseHover IsNot Nothing, ndImageUnCheckedMouseHover, ndImageUnChecked)
            End If
        Else
            ' With no mouse interaction, only Checked chooses between the two plain images.
            m_imgBackImage = IIf(Checked, ndImageChecked, ndImageUnChecked)
        End If


        ' The icon and the text are drawn here only in Button mode. Other appearances use the base
        ' rendering entirely.
        If Appearance = System.Windows.Forms.Appearance.Button Then '是按钮模式才使用自定义背景

            If (m_imgBackImage IsNot Nothing) Then
                ' When disabled, drawing uses the image returned by
                ' GraphicSupport.GetDisabledImage; the stored image stays unchanged.
                Dim bkImg As Image = If(Enabled, m_imgBackImage, GraphicSupport.GetDisabledImage(m_imgBackImage))
                ' The same branch rules apply as for tiled backgrounds: a zero width cut gives
                ' horizontal bands, a zero height cut gives vertical columns, and otherwise nine
                ' tiles keep the corner sizes and stretch the edges and centre. Example:
                ' 10,10,10,10 cuts on a 60x40 image in a 120x40 control keep 10x10 corners and
                ' stretch the 40x20 centre to 100x20.
                If (m_Split.Width1 = 0 OrElse m_Split.Width2 = 0) Then   '三段式
                    '1
                    g.DrawImage(bkImg, New Rectangle(0, 0, ClientRectangle.Width, m_Split.Height1), New Rectangle(0, 0, bkImg.Width, m_Split.Height1), GraphicsUnit.Pixel)
                    '2
                    g.DrawImage(bkImg, New Rectangle(0, m_Split.Height1, ClientRectangle.Width, ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(0, m_Split.Height1, bkImg.Width, bkImg.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                    '3
                    g.DrawImage(bkImg, New Rectangle(0, ClientRectangle.Height - m_Split.Height2, ClientRectangle.Width, m_Split.Height2), New Rectangle(0, bkImg.Height - m_Split.Height2, bkImg.Width, m_Split.Height2), GraphicsUnit.Pixel)
                ElseIf (m_Split.Height1 = 0 OrElse m_Split.Height2 = 0) Then   '三段式
                    '1
                    g.DrawImage(bkImg, New Rectangle(0, 0, m_Split.Width1, ClientRectangle.Height), New Rectangle(0, 0, m_Split.Width1, bkImg.Height), GraphicsUnit.Pixel)
                    '2
                    g.DrawImage(bkImg, New Rectangle(m_Split.Width1, 0, ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), ClientRectangle.Height), New Rectangle(m_Split.Width1, 0, bkImg.Width - (m_Split.Width1 + m_Split.Width2), bkImg.Height), GraphicsUnit.Pixel)
                    '3
                    g.DrawImage(bkImg, New Rectangle(ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, ClientRectangle.Height), New Rectangle(bkImg.Width - m_Split.Width2, 0, m_Split.Width2, bkImg.Height), GraphicsUnit.Pixel)
                Else '九段式
                    '1
                    g.DrawImage(bkImg, New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), GraphicsUnit.Pixel)
                    '2
                    g.DrawImage(bkImg, New Rectangle(m_Split.Width1, 0, ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height1), New Rectangle(m_Split.Width1, 0, bkImg.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height1), GraphicsUnit.Pixel)
                    '3
                    g.DrawImage(bkImg, New Rectangle(ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), New Rectangle(bkImg.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), GraphicsUnit.Pixel)
                    '4
                    g.DrawImage(bkImg, New Rectangle(0, m_Split.Height1, m_Split.Width1, ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(0, m_Split.Height1, m_Split.Width1, bkImg.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                    '5
                    g.DrawImage(bkImg, New Rectangle(m_Split.Width1, m_Split.Height1, ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(m_Split.Width1, m_Split.Height1, bkImg.Width - (m_Split.Width1 + m_Split.Width2), bkImg.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                    '6
                    g.DrawImage(bkImg, New Rectangle(ClientRectangle.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(bkImg.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, bkImg.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                    '7
                    g.DrawImage(bkImg, New Rectangle(0, (ClientRectangle.Height - m_Split.Height2), m_Split.Width1, m_Split.Height2), New Rectangle(0, bkImg.Height - m_Split.Height2, m_Split.Width1, m_Split.Height2), GraphicsUnit.Pixel)
                    '8
                    g.DrawImage(bkImg, New Rectangle(m_Split.Width1, (ClientRectangle.Height - m_Split.Height2), ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height2), New Rectangle(m_Split.Width1, bkImg.Height - m_Split.Height2, bkImg.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height2), GraphicsUnit.Pixel)
                    '9
                    g.DrawImage(bkImg, New Rectangle((ClientRectangle.Width - m_Split.Width2), (ClientRectangle.Height - m_Split.Height2), m_Split.Width2, m_Split.Height2), New Rectangle(bkImg.Width - m_Split.Width2, bkImg.Height - m_Split.Height2, m_Split.Width2, m_Split.Height2), GraphicsUnit.Pixel)
                End If
                ' Only the temporary disabled copy is disposed; a caller-supplied image is never
                ' disposed here.
                If bkImg IsNot m_imgBackImage Then bkImg.Dispose()
            Else '没有设置背景图片才使用透明背景
                ' With no background for the current state, the whole surface is filled with
                ' BackColor before the icon and text are drawn.
                g.Clear(BackColor)
            End If


            '画图标
            If (ndIconImage IsNot Nothing) Then
                Dim iconImageSize As Size = ndIconImage.Size
                ' The icon position comes from GraphicSupport.GetPointAligned, measured against
                ' the full control Size rather than ClientRectangle, with the fixed margins given
                ' here and the chosen ContentAlignment.
                Dim p As Point = GraphicSupport.GetPointAligned(iconImageSize, New Point(0, 0), New Size(Size.Width, Size.Height), 5, 5, 5, 3, ndIconImageAlign)
                Dim iconImage As Image = If(Enabled, ndIconImage, GraphicSupport.GetDisabledImage(ndIconImage))
                g.DrawImage(iconImage, p.X, p.Y, iconImage.Width, iconImage.Height)
                ' As with the background, only a generated disabled icon is disposed after
                ' drawing.
                If iconImage IsNot ndIconImage Then iconImage.Dispose()
            End If

            'MyBase.OnPaint(e)画文字，建一个方法来画文字，参数e，画在某个位置，补充DrawImage方法参数如下图片img,左上角位置（点）,图片的长宽
            '才能用Me.ClientRectangle传e中的Graphics
            GraphicSupport.WriteText(g, Text, Font, Enabled, TextAlign, ForeColor, 0, 0, ClientRectangle.Width, ClientRectangle.Height)
        Else
            ' In Normal appearance the base check box paints, and the custom images and icon are
            ' ignored.
            MyBase.OnPaint(e)
        End If

    End Sub

    Private Sub ndCheckButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Invalidate()
        ' The size follows whichever background the last paint chose, so a hover or pressed image
        ' with different dimensions can change the size on the next resize.
        If ndAutoSize AndAlso m_imgBackImage IsNot Nothing Then Size = m_imgBackImage.Size
    End Sub
    ''' <summary>
    ''' The guard makes repeated events while the flag is already set cause no extra repaint. The
    ''' flag stays set until MouseUp, even if the pointer leaves first.
    ''' </summary>
    Private Sub ndCheckButton_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        '鼠标第一按下的时候触发
        If Not m_MouseDown Then
            m_MouseDown = True
            Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Hover is drawn only while m_MouseDown is false, because the pressed image takes priority in
    ''' OnPaint.
    ''' </summary>
    Private Sub ndCheckButton_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter
        '鼠标第一次进入的时候触发
        If Not m_MouseHover Then
            m_MouseHover = True
            Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Leaving clears only hover. A press that is still held keeps the pressed image until MouseUp.
    ''' </summary>
    Private Sub ndCheckButton_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave
        '鼠标第一次离开的时候触发
        If m_MouseHover Then
            m_MouseHover = False
            Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Clearing the pressed flag lets the next paint fall back to the hover or plain image.
    ''' </summary>
    Private Sub ndCheckButton_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        '鼠标第一移开的时候触发
        If m_MouseDown Then
            m_MouseDown = False
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Once the base AutoSize has changed, any appearance other than Normal turns this class's own
    ''' AutoSize off, which also runs ReSetSize.
    ''' </summary>
    Protected Overrides Sub OnAutoSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnAutoSizeChanged(e)

        If Appearance <> System.Windows.Forms.Appearance.Normal Then
            AutoSize = False
        End If
    End Sub

    ''' <summary>
    ''' The first non-null image wins, trying the current state's images before the other state's.
    ''' Example: when unchecked with only ndImageChecked set to 40x20, the size becomes 40x20. When
    ''' no image is set at all, the size is left unchanged.
    ''' </summary>
    Private Sub ReSetSize()
        If ndAutoSize Then
            If Checked Then
                If m_ImageChecked IsNot Nothing Then
                    Size = m_ImageChecked.Size
                ElseIf m_ImageChecked_MouseHover IsNot Nothing Then
                    Size = m_ImageChecked_MouseHover.Size
                ElseIf m_ImageChecked_MouseDown IsNot Nothing Then
                    Size = m_ImageChecked_MouseDown.Size
                ElseIf m_ImageUnChecked IsNot Nothing Then
                    Size = m_ImageUnChecked.Size
                ElseIf m_ImageUnChecked_MouseHover IsNot Nothing Then
                    Size = m_ImageUnChecked_MouseHover.Size
                ElseIf m_ImageUnChecked_MouseDown IsNot Nothing Then
                    Size = m_ImageUnChecked_MouseDown.Size
                End If
            Else
                If m_ImageUnChecked IsNot Nothing Then
                    Size = m_ImageUnChecked.Size
                ElseIf m_ImageUnChecked_MouseHover IsNot Nothing Then
                    Size = m_ImageUnChecked_MouseHover.Size
                ElseIf m_ImageUnChecked_MouseDown IsNot Nothing Then
                    Size = m_ImageUnChecked_MouseDown.Size
                ElseIf m_ImageChecked IsNot Nothing Then
                    Size = m_ImageChecked.Size
                ElseIf m_ImageChecked_MouseHover IsNot Nothing Then
                    Size = m_ImageChecked_MouseHover.Size
                ElseIf m_ImageChecked_MouseDown IsNot Nothing Then
                    Size = m_ImageChecked_MouseDown.Size
                End If
            End If
        End If
        ' The repaint happens even when auto sizing is off, so every image setter that calls this
        ' method still refreshes the display.
        Invalidate()
    End Sub

End Class
