' Draws a label entirely by hand: the background, an optional icon placed by its own alignment,
' then the text inside margins that the icon widens, with an optional white shadow and optional
' resizing to fit the text. Each property setter stores its value and invalidates, so every change
' reaches OnPaint, which redoes all layout on each paint. A resize also invalidates, and the
' built-in AutoSize is kept off so only ndAutoSize decides the size.
Option Strict Off

Imports PriviZo.SDK.Utility

Public Class ndLabel
    Inherits System.Windows.Forms.Label

    Public ndTag As Object = Nothing
    Private m_imgIcon As Drawing.Image = Nothing
    Private m_IconImageAlign As System.Drawing.ContentAlignment = ContentAlignment.MiddleLeft
    Private m_AutoSize As Boolean = True
    Private m_HideImage As Boolean = False
    Private m_Shadow As Boolean = False

    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
        ' With Opaque, UserPaint and AllPaintingInWmPaint set, the control's background is not
        ' erased separately, which is why OnPaint calls OnPaintBackground itself before drawing.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.Opaque Or ControlStyles.UserPaint, True)
    End Sub

    <System.ComponentModel.Description("是否根据图片大小自动调整按钮大小"), _
        System.ComponentModel.Category("PriviZo 属性"), _
        System.ComponentModel.Browsable(True)> _
    Public Property ndAutoSize() As Boolean
        Get
            Return m_AutoSize
        End Get
        Set(ByVal value As Boolean)
            m_AutoSize = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("PriviZo 属性"), _
        System.ComponentModel.Description("按钮上小图标的图片")> _
    Public Property ndIconImage() As Drawing.Image
        Get
            Return m_imgIcon
        End Get
        Set(ByVal value As Drawing.Image)
            m_imgIcon = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("PriviZo 属性"), _
        System.ComponentModel.Description("按钮上小图标的对齐方式")> _
    Public Property ndIconImageAlign() As System.Drawing.ContentAlignment
        Get
            Return m_IconImageAlign
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            m_IconImageAlign = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("PriviZo 属性"), _
        System.ComponentModel.Description("是否隐藏小图标")> _
    Public Property ndHideImage() As Boolean
        Get
            Return m_HideImage
        End Get
        Set(ByVal value As Boolean)
            m_HideImage = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("PriviZo 属性"), _
        System.ComponentModel.Description("是否显示文字阴影"), _
        System.ComponentModel.Browsable(True)> _
    Public Property ndShadow() As Boolean
        Get
            Return m_Shadow
        End Get
        Set(ByVal value As Boolean)
            m_Shadow = value
            Invalidate()
        End Set
    End Property
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As System.Drawing.Graphics = e.Graphics
        OnPaintBackground(e)

        '辅助空白 - 左上右下
        Dim bw As Integer = 1
        Dim bh As Integer = 1
        Dim tw As Integer = 1
        Dim th As Integer = 1

        ' The margins bw, bh, tw and th are left, top, right and bottom. Each starts at one pixel
        ' and grows only when a visible icon claims space on its side.
        If ndHideImage = False Then
            If (ndIconImage IsNot Nothing) Then
                Dim imgIconSize As System.Drawing.Size = ndIconImage.Size
                Dim sourcePoint As System.Drawing.Point = New System.Drawing.Point(0, 0)
                Dim targetSize As System.Drawing.Size = New System.Drawing.Size(Me.ClientRectangle.Width, Me.ClientRectangle.Height)
                Dim destPoint As System.Drawing.Point = GraphicSupport.GetPointAligned(imgIconSize, sourcePoint, targetSize, bw, tw, bh, th, ndIconImageAlign)
                ' When the control is disabled, a grayed copy is drawn instead. That copy is
                ' disposed after drawing, while the caller's own image is left alone.
                Dim iconImage As System.Drawing.Image = If(Enabled = True, ndIconImage, GraphicSupport.GetDisabledImage(ndIconImage))
                ' The icon's alignment decides which margin grows. A left or right icon adds its
                ' width plus 3 to that side, and a top-centre or bottom-centre icon adds its
                ' height. A middle-centre icon reserves nothing and overlaps the text.
                Select Case ndIconImageAlign
                    Case ContentAlignment.BottomCenter
                        th += iconImage.Height
                    Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                        bw += iconImage.Width + 3
                        If TextAlign = ContentAlignment.BottomRight Or TextAlign = ContentAlignment.MiddleRight Or TextAlign = ContentAlignment.TopRight Then
                            ' With a left icon and right-aligned text, the icon is moved to sit
                            ' just before the text. For example, with width 200, text 50 wide and
                            ' a 16-pixel icon, X = 200 - (50 + 1 + 16 + 1) = 132.
                            destPoint.X = CInt(Me.ClientRectangle.Width - (g.MeasureString(Text, Me.Font).Width + tw + iconImage.Width + 1))
                        End If
                    Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
                        tw += iconImage.Width + 3
                        If TextAlign = ContentAlignment.BottomLeft Or TextAlign = ContentAlignment.MiddleLeft Or TextAlign = ContentAlignment.TopLeft Then
                            ' With a right icon and left-aligned text, the icon is placed just
                            ' after the text, at text width plus the left margin plus 1.
                            destPoint.X = CInt(g.MeasureString(Text, Me.Font).Width + bw + 1)
                        End If
                    Case ContentAlignment.TopCenter
                        bh += iconImage.Height
                End Select
                g.DrawImage(iconImage, destPoint.X, destPoint.Y, iconImage.Width, iconImage.Height)
                If iconImage IsNot ndIconImage Then iconImage.Dispose()
            End If
        End If

        ' Sizing includes the margins set above, so the icon's space is counted. Changing Width or
        ' Height raises Resize, which invalidates and paints again with the same measurement.
        If ndAutoSize = True Then
            Width = CInt(g.MeasureString(Text, Font).Width + (bw + tw))
            Height = CInt(g.MeasureString(Text, Font).Height + (bh + th))
        End If

        If ndShadow = True Then
            ' The shadow is the same text in white, drawn first so the foreground covers it, one
            ' pixel lower and in a box one pixel taller.
            GraphicSupport.WriteText(g, Text, Font, Enabled, True, TextAlign, Color.White, bw, bh + 1, ClientRectangle.Width - (bw + tw) + 2, ClientRectangle.Height - (bh + th) + 5)
        End If
        GraphicSupport.WriteText(g, Text, Font, Enabled, True, TextAlign, ForeColor, bw, bh, ClientRectangle.Width - (bw + tw) + 2, ClientRectangle.Height - (bh + th) + 4)
    End Sub
    Private Sub ndLabel_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Invalidate()
    End Sub

    Protected Overrides Sub OnAutoSizeChanged(ByVal e As System.EventArgs)
        ' Any change to the built-in AutoSize is undone, and the base handler is not called.
        ' Setting it to false when it is already false raises no further change.
        AutoSize = False
    End Sub
End Class
