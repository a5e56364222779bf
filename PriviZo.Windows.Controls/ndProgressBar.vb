' Draws a custom progress bar that paints itself instead of using the system one. The Value,
' Minimum and Maximum setters keep the current value in range, raise the change events and call
' Invalidate. ProgressBar_Paint stacks the layers in a fixed order: background and its edge
' shadows, the filled bar and its edge shadows, the highlight bands, the inner and outer strokes,
' and the text last so it stays on top. Both the bar width and the percentage text come from
' (Value - Minimum) / (Maximum - Minimum). RoundRect builds the rounded outlines that several
' layers share.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' ProgressBar控件
''' </summary>
''' <remarks></remarks>
<System.ComponentModel.DefaultEvent("ValueChanged")> Partial Public Class ndProgressBar
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' The Value setter keeps this within Minimum..Maximum, and the Maximum setter lowers it to a
    ''' new Maximum. Raising Minimum above it leaves it unchanged.
    ''' </summary>
    Private mValue As Long = 0  '// 当前进度值
    Private mMaxValue As Long = 100 '// 最大值，默认为100，不可小于0，不可小于最小值
    Private mMinValue As Long = 0   '// 最小值，默认为0，不可小于0，不可大于最大值

    Private mStateText As String = String.Empty '// 状态信息
    Private mStateTextTextAlign As ContentAlignment = ContentAlignment.MiddleCenter     '// 状态信息文本对齐方式

    Private mAutoProgressText As Boolean = True '// 是否自动显示当前进度百分比
    Private mAutoProgressCenter As Boolean = True           '//是否设置显示控件中间，而不是进度条是中间

    ''' <summary>
    ''' Fills the bar from the left edge up to the fraction of the width that the current value has
    ''' reached.
    ''' </summary>
    Private mProgressColor As Color = Color.FromArgb(0, 211, 40)    '//默认为绿色
    ''' <summary>
    ''' Only the bottom highlight band uses this colour. The top band is always drawn in white.
    ''' </summary>
    Private mHighlightColor As Color = Color.White      '//默认白色
    Private mBackgroundColor As Color = Color.FromArgb(201, 201, 201)   'Default Grey

#Region "System Default Functions"

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()

        '// 初始化控件
        Me.InitializeComponent()

        '// 设置控件样式
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' Together with AllPaintingInWmPaint and UserPaint, each frame is composed off-screen
        ' before it is shown, so the stacked layers do not flicker.
        SetStyle(ControlStyles.DoubleBuffer, True)
        ' Resizing repaints the whole control, because every layer's geometry depends on Width and
        ' Height.
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.Selectable, True)
        ' This style has to be set before BackColor becomes Transparent. WinForms rejects a
        ' transparent BackColor on a control without it.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        SetStyle(ControlStyles.UserPaint, True)
        MyBase.BackColor = Color.Transparent

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' 当前的进度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("ProgressBar")> _
    <DefaultValue(0)> _
    <Description("当前进度值.")> _
    Public Property Value() As Long
        Get
            Return mValue
        End Get
        Set(ByVal Value As Long)
            '// 设置的值小于最大值
            If Value <= Maximum Then
                '// 设置的值大于最小值
                If Value >= Minimum Then
                    mValue = Value
                    RaiseEvent ValueChanged(Me, New EventArgs)  '// 触发ValueChanged事件
                    Invalidate()    '// 刷新界面
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' 最大值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("ProgressBar")> _
    <DefaultValue(100)> _
    <Description("最大值.")> _
    Public Property Maximum() As Long
        Get
            Return mMaxValue
        End Get
        Set(ByVal Value As Long)
            ' Stored as given, with no check against Minimum; a current Value above it is lowered
            ' to match.
            mMaxValue = Value
            ' For example, if Value is 80 and Maximum becomes 50, Value drops to 50. ValueChanged
            ' fires before MaxChanged, so handlers of either event see the clamped value.
            If mValue > mMaxValue Then
                mValue = mMaxValue
                RaiseEvent ValueChanged(Me, New EventArgs)
            End If
            RaiseEvent MaxChanged(Me, New EventArgs)    '// 触发 MaxChanged 事件

            Invalidate()    '// 刷新界面

        End Set
    End Property

    ''' <summary>
    ''' 最小值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("ProgressBar")> _
    <DefaultValue(0)> _
    <Description("最小值.")> _
    Public Property Minimum() As Long
        Get
            Return mMinValue
        End Get
        Set(ByVal Value As Long)
            ' Value is not checked against the new minimum. If Minimum ends up at or above
            ' Maximum, the bar draws empty and the automatic text reads "0 %".
            mMinValue = Value
            RaiseEvent MinChanged(Me, New EventArgs)
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 进度条状态信息
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("ProgressBar")> _
    <DefaultValue(0)> _
    <Description("状态信息.")> _
    Public Property StateText() As String
        Get
            Return mStateText
        End Get
        Set(ByVal Value As String)
            '// 值为null，若设置为String.Empty，清空后无法再设置
            If String.IsNullOrEmpty(Value) Then Value = String.Empty
            ' Shown only when AutoProgressText is False. Otherwise DrawStateText replaces it with
            ' the computed percentage.
            mStateText = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 状态信息文本对齐方式
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("ProgressBar")> _
    <DefaultValue(GetType(ContentAlignment), "ContentAlignment.MiddleCenter")> _
    <Description("状态信息文本对齐方式")> _
    Public Property StateTextTextAlign() As ContentAlignment
        Get
            Return mStateTextTextAlign
        End Get
        Set(ByVal Value As ContentAlignment)
            mStateTextTextAlign = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 是否自动显示当前进度百分比
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("ProgressBar")> _
    <Browsable(True)> _
    <Description("是否自动显示当前进度百分比")> _
    <DefaultValue(True)> _
    Public Property AutoProgressText() As Boolean
        Get
            Return mAutoProgressText
        End Get
        Set(ByVal Value As Boolean)
            ' True makes DrawStateText ignore StateText and show the percentage instead.
            mAutoProgressText = Value
            Invalidate()
        End Set

    End Property

    ''' <summary>
    ''' 是否在控件中间显示文本
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("ProgressBar")> _
    <Browsable(True)> _
    <DefaultValue(True)> _
    <Description("显示的文字是否显示在进度中间，而不是整个进度条中间")> _
    Public Property AutoProgressCenter() As Boolean
        Get
            Return mAutoProgressCenter
        End Get
        Set(ByVal value As Boolean)
            ' True sizes the text box to the filled part of the bar instead of the paint
            ' rectangle, so an alignment such as MiddleCenter follows the bar's end.
            mAutoProgressCenter = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 进度条的颜色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("ProgressBar")> _
    <DefaultValue(GetType(Color), "0, 211, 40")> _
    <Description("The color for the progress bar." & _
    "210, 000, 000 = Red" & vbLf & _
    "210, 202, 000 = Yellow" & vbLf & _
    "000, 163, 211 = Blue" & vbLf & _
    "000, 211, 040 = Green" & vbLf)> _
    Public Property ProgressColor() As Color
        Get
            Return mProgressColor
        End Get
        Set(ByVal Value As Color)
            mProgressColor = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 高亮颜色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("ProgressBar")> _
    <DefaultValue(GetType(Color), "White")> _
    <Description("The color of the highlights.")> _
    Public Property HighlightColor() As Color
        Get
            Return mHighlightColor
        End Get
        Set(ByVal Value As Color)
            mHighlightColor = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 背景色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("ProgressBar")> _
    <DefaultValue(GetType(Color), "201,201,201")> _
    <Description("The color of the background.")> _
    Public Property BackgroundColor() As Color
        Get
            Return mBackgroundColor
        End Get
        Set(ByVal Value As Color)
            mBackgroundColor = Value
            Invalidate()
        End Set
    End Property

#End Region '// Properties

#Region "Draw the Control"

    ''' <summary>
    ''' 背景颜色
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawBackground(ByVal g As Graphics)

        '// Default Grey
        Dim mRec As Rectangle = ClientRectangle
        ' Shrinking by one pixel keeps the right and bottom edges of the path on the last visible
        ' pixel row and column, since pixel coordinates run from 0 to Width - 1.
        mRec.Width -= 1
        mRec.Height -= 1
        Using mPath As GraphicsPath = RoundRect(mRec, 2, 2, 2, 2), mBrush As New SolidBrush(BackgroundColor)
            g.FillPath(mBrush, mPath)
        End Using
    End Sub

    ''' <summary>
    ''' 背景阴影
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawBackgroundShadows(ByVal g As Graphics)

        '// 左侧
        Dim mRec As New Rectangle(2, 2, 10, Height - 5)
        ' The brush is built on the rectangle at X = 2 and the rectangle is shifted left
        ' afterwards, so the gradient stays anchored at its original position.
        Dim mBrush As New LinearGradientBrush(mRec, Color.FromArgb(30, 0, 0, 0), Color.Transparent, LinearGradientMode.Horizontal)
        mRec.X -= 1

        g.FillRectangle(mBrush, mRec)
        mBrush.Dispose()

        '// 右侧
        Dim mRec2 As New Rectangle(Width - 12, 2, 10, Height - 5)
        ' The right edge fades from transparent to alpha 20, a little lighter than the left edge's
        ' alpha 30.
        Dim mBrush2 As New LinearGradientBrush(mRec2, Color.Transparent, Color.FromArgb(20, 0, 0, 0), LinearGradientMode.Horizontal)

        g.FillRectangle(mBrush2, mRec2)
        mBrush2.Dispose()
    End Sub

    ''' <summary>
    ''' 进度条
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawBar(ByVal g As Graphics)

        ' The height here is the height of the fill. The width is replaced below with the width
        ' for the current progress.
        Dim mRec As New Rectangle(1, 2, Width - 3, Height - 3)

        '// 值为当前实际值与最大值的最小值之差
        Dim mRange As Long = Maximum - Minimum

        '//最大值与最小值有效
        If mRange > 0 Then
            '// 当前进度
            mRec.Width = CInt(CSng((Value - Minimum) * CSng(1) / mRange * Width))
        Else
            ' An empty or inverted range (Maximum <= Minimum) draws no fill.
            mRec.Width = 0
        End If

        Using mBrush As New SolidBrush(ProgressColor)
            g.FillRectangle(mBrush, mRec)
        End Using

    End Sub

    ''' <summary>
    ''' 进度条阴影
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawBarShadows(ByVal g As Graphics)

        '// 左侧
        Dim mRec As New Rectangle(1, 2, 15, Height - 3)
        Dim mBrush As New LinearGradientBrush(mRec, Color.White, Color.White, LinearGradientMode.Horizontal)
        ' The three stops put the darkest point (alpha 40) 20% into the 15-pixel strip, fading to
        ' transparent on both sides. This gives a soft shadow just inside the bar's left edge.
        Dim mBlend As New ColorBlend(3)
        mBlend.Colors = New Color() {Color.Transparent, Color.FromArgb(40, 0, 0, 0), Color.Transparent}
        mBlend.Positions = New Single() {0.0F, 0.2F, 1.0F}
        mBrush.InterpolationColors = mBlend
        mRec.X -= 1

        g.FillRectangle(mBrush, mRec)
        mBrush.Dispose()

        '// 右侧
        '// 值为当前实际值与最大值的最小值之差
        Dim mRange As Long = Maximum - Minimum

        Dim mRec2 As New Rectangle(Width - 3, 2, 15, Height - 3)

        If mRange > 0 Then
            ' The strip starts 14 pixels before the end of the fill, which uses the same formula
            ' as DrawBar. For example, a fill ending at 100 gives X = 86, so the 15-pixel strip
            ' covers 86..100. With the peak at 0.8, the darkest column sits about 12 pixels in,
            ' close to the bar's end.
            mRec2.X = CInt(CSng((Value - Minimum) * CSng(1) / mRange * Width)) - 14
        Else
            mRec2.X = 0
        End If

        Dim mBrush2 As New LinearGradientBrush(mRec2, Color.Black, Color.Black, LinearGradientMode.Horizontal)
        Dim mBlend2 As New ColorBlend(3)
        mBlend2.Colors = New Color() {Color.Transparent, Color.FromArgb(40, 0, 0, 0), Color.Transparent}
        mBlend2.Positions = New Single() {0.0F, 0.8F, 1.0F}
        mBrush2.InterpolationColors = mBlend2

        g.FillRectangle(mBrush2, mRec2)
        mBrush2.Dispose()
    End Sub

    ''' <summary>
    ''' 高亮
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawHighlight(ByVal g As Graphics)

        Dim mRec As New Rectangle(1, 1, Width - 1, 6)

        ' Only the top corners are rounded (radius 2), because this 6-pixel band sits along the
        ' top edge.
        Dim mPath As GraphicsPath = RoundRect(mRec, 2, 2, 0, 0)

        ' The clip is reset right after the fill. Without the reset, the later strokes and text
        ' would be clipped to this thin band.
        g.SetClip(mPath)
        ' Fades from opaque white to half-transparent white downward, giving a gloss along the
        ' top.
        Dim mBrush As New LinearGradientBrush(mRec, Color.White, Color.FromArgb(128, Color.White), LinearGradientMode.Vertical)
        g.FillPath(mBrush, mPath)
        g.ResetClip()
        mBrush.Dispose()
        mPath.Dispose()

        ' The second band is 6 pixels tall and its top starts 8 pixels above the bottom edge, so
        ' it ends 2 pixels short of the bottom. Only its bottom corners are rounded.
        mRec = New Rectangle(1, Height - 8, Width - 1, 6)

        mPath = RoundRect(mRec, 0, 0, 2, 2)

        g.SetClip(mPath)
        ' Fades downward from transparent to HighlightColor at alpha 100.
        Dim mBrush2 As New LinearGradientBrush(mRec, Color.Transparent, Color.FromArgb(100, HighlightColor), LinearGradientMode.Vertical)
        g.FillPath(mBrush2, mPath)

        g.ResetClip()
        mBrush2.Dispose()
        mPath.Dispose()
    End Sub

    ''' <summary>
    ''' 内部描边
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawInnerStroke(ByVal g As Graphics)

        Dim mRec As Rectangle = ClientRectangle

        '// x,y增加1，宽，高减小3
        mRec.X += 1
        mRec.Y += 1
        ' Trimming 3 puts this outline one pixel inside the outer stroke. For a 200x20 client area
        ' it spans (1,1) to (198,18), while the outer stroke ends at (199,19).
        mRec.Width -= 3
        mRec.Height -= 3

        ' The caller owns the returned path and disposes it below.
        Dim mPath As GraphicsPath = RoundRect(mRec, 2, 2, 2, 2)

        '// (100, 255, 255, 255)
        Using mPen As New Pen(Color.FromArgb(100, Color.White))
            g.DrawPath(mPen, mPath)
        End Using
        mPath.Dispose()

    End Sub

    ''' <summary>
    ''' 外描边
    ''' </summary>
    ''' <param name="g"></param>
    ''' <remarks></remarks>
    Private Sub DrawOuterStroke(ByVal g As Graphics)

        ' Same rectangle as DrawBackground, so the grey border traces the filled background
        ' exactly.
        Dim mRec As Rectangle = ClientRectangle
        mRec.Width -= 1
        mRec.Height -= 1

        Dim mPath As GraphicsPath = RoundRect(mRec, 2, 2, 2, 2)
        '// (178, 178, 178)
        Using mPen As New Pen(Color.FromArgb(178, 178, 178))
            g.DrawPath(mPen, mPath)
        End Using
        mPath.Dispose()
    End Sub

    ''' <summary>
    ''' 状态信息
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="rec"></param>
    ''' <remarks></remarks>
    Private Sub DrawStateText(ByVal g As Graphics, ByVal rec As RectangleF)

        '// 值为当前实际值与最大值的最小值之差
        Dim Value As Long = Maximum - Minimum
        Dim Text As String = StateText

        '// 是否自己显示状态信息 or 采用外部设定的信息
        If AutoProgressText Then

            '// 最大值与最小值有效
            If Value > 0 Then
                ' The percentage is rounded with CInt, which uses banker's rounding. For example,
                ' Value 1 of range 0..3 gives 33.33, which becomes "33 %". A 2.5% value becomes "2
                ' %".
                Text = CInt(CDbl((Me.Value - Minimum) / CDbl(Maximum - Minimum)) * 100) & " %"
            Else
                Text = "0 %"
            End If


        End If


        ' The text box starts as the rectangle passed in by ProgressBar_Paint, which is the paint
        ' event's clip rectangle.
        Dim xa, ya, wh, he As Single
        '//X,Y 坐标
        xa = rec.X
        ya = rec.Y

        '//宽度，高度
        wh = rec.Width
        he = rec.Height
        '//判断是否设置文本显示为中间
        If AutoProgressCenter Then

            '//如果是文本显示控件中间，则需要计算出中间位置x,y坐标值
            xa = 0
            ya = 0

            '//如果计算显示宽度 + 5 小于计算出的显示宽度，需要设置为自己一样

            If Value > 0 Then
                ' The box width equals the filled part of the bar. For example, Width 200 at 25%
                ' gives 50.
                wh = CSng(ClientRectangle.Width * ((Me.Value - Minimum) / CDbl(Maximum - Minimum)))
            Else
                wh = 0
            End If
            he = ClientRectangle.Height

            ' The box is never narrower than the measured text plus 5 pixels. For example, a
            ' 30-pixel text keeps the 50-pixel box, but at 0% the box widens to 35 so the text
            ' still fits.
            Dim myWidth As Single = g.MeasureString(Text, Font).Width + 5
            If wh < myWidth Then
                wh = myWidth

            End If

        End If

        '// 写文本
        SDK.Utility.GraphicSupport.WriteText(g, Text, Font, Enabled, StateTextTextAlign, ForeColor, CInt(xa), CInt(ya), CInt(wh), CInt(he))


    End Sub

#End Region '// Draw the Control

#Region "Generate Rounded Rectangle"

    ''' <summary>
    ''' 矩形
    ''' </summary>
    ''' <param name="r"></param>
    ''' <param name="r1"></param>
    ''' <param name="r2"></param>
    ''' <param name="r3"></param>
    ''' <param name="r4"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function RoundRect(ByVal r As RectangleF, ByVal r1 As Single, ByVal r2 As Single, ByVal r3 As Single, ByVal _
            r4 As Single) As GraphicsPath

        ' The four radii are used clockwise from the top-left: r1 top-left, r2 top-right, r3
        ' bottom-right, r4 bottom-left. A radius of 0 gives a square corner.
        Dim x As Single = r.X
        Dim y As Single = r.Y
        Dim w As Single = r.Width
        Dim h As Single = r.Height

        Dim path As New GraphicsPath()

        ' Each corner is a Bezier curve whose two inner control points sit on the actual corner,
        ' giving a rounded bend. Straight edges join the corners.
        path.AddBezier(x, y + r1, x, y, x + r1, y, x + r1, y)
        path.AddLine(x + r1, y, x + w - r2, y)

        path.AddBezier(x + w - r2, y, x + w, y, x + w, y + r2, x + w, _
            y + r2)
        path.AddLine(x + w, y + r2, x + w, y + h - r3)

        path.AddBezier(x + w, y + h - r3, x + w, y + h, x + w - r3, y + h, _
            x + w - r3, y + h)
        path.AddLine(x + w - r3, y + h, x + r4, y + h)

        path.AddBezier(x + r4, y + h, x, y + h, x, y + h - r4, x, y + h - r4)
        ' The last edge returns to the first curve's start point, so the outline is continuous for
        ' both FillPath and DrawPath.
        path.AddLine(x, y + h - r4, x, y + r1)

        ' The caller owns the returned path and must dispose it. Integer Rectangle arguments widen
        ' implicitly to RectangleF.
        Return path
    End Function

    ''' <summary>
    ''' 是否设计模式 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InDesignMode() As Boolean
        ' LicenseManager reports Designtime while the control is being created by a designer.
        Return (LicenseManager.UsageMode = LicenseUsageMode.Designtime)
    End Function

#End Region '// Generate Rounded Rectangle

#Region "Events"

    ''' <summary>
    ''' Handles the Paint event of the ProgressBar control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.Windows.Forms.PaintEventArgs" /> instance containing the event data.</param>
    ''' <remarks></remarks>
    Private Sub ProgressBar_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        '// 绘制图形及文本
        With e.Graphics

            '// 平滑处理
            .SmoothingMode = SmoothingMode.AntiAlias
            '// 插值模式
            .InterpolationMode = InterpolationMode.HighQualityBicubic

        End With

        '// 设置背景颜色
        DrawBackground(e.Graphics)
        '// 设置背景阴影
        DrawBackgroundShadows(e.Graphics)
        '// 设置资源条
        DrawBar(e.Graphics)
        '// 设置资源阴影
        DrawBarShadows(e.Graphics)
        '// 设置高亮
        DrawHighlight(e.Graphics)
        '// 设置描边
        DrawInnerStroke(e.Graphics)
        ' The strokes come after the fills so the border lines are not painted over.
        DrawOuterStroke(e.Graphics)
        '// 设置文本显示状态
        DrawStateText(e.Graphics, e.ClipRectangle)

    End Sub

    '// 定义事件
    Public Delegate Sub MaxChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub MinChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub ValueChangedHandler(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' All three events pass the control as sender and an empty EventArgs. Handlers must read the
    ''' new state from the properties.
    ''' </summary>
    Public Event ValueChanged As ValueChangedHandler
    Public Event MinChanged As MinChangedHandler
    Public Event MaxChanged As MaxChangedHandler

#End Region '// Events

End Class
