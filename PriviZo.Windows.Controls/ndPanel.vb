Imports PriviZo.SDK.Utility

''' <summary>
''' 带背景图片的面板：ndBackgroundImage 按 SizeMode 绘制，ndSplit 是切割位置（Width1,Height1,Width2,Height2）
''' </summary>
Public Class ndPanel
    Inherits Panel

    ''' <summary>
    ''' Stretch/StretchImage stretch the whole image; _3Split keeps Width1/Width2 at the sides,
    ''' Vertical keeps Height1/Height2 at top and bottom, Split keeps all four (nine slices);
    ''' the others draw the image at its own size, and ResetSize/AutoSize size the panel to it.
    ''' </summary>
    Enum ndSizeMode
        ''' <summary>
        ''' Stretch and StretchImage are painted the same way; ResetSize and AutoSize draw like
        ''' ndStatic and ndPic but also resize the panel.
        ''' </summary>
        Stretch
        ndStatic
        ndPic
        _3Split
        Vertical
        Split
        ResetSize
        AutoSize
        StretchImage
    End Enum

    ''' <summary>
    ''' While this is Nothing, OnPaint draws only the base panel.
    ''' </summary>
    Private m_Image As Image = Nothing
    ''' <summary>
    ''' Only the _3Split, Vertical and Split modes read these cut sizes; ndSplit returns its string
    ''' form.
    ''' </summary>
    Private m_Split As ndGuiSplitStructure
    Private m_SizeMode As ndSizeMode = ndSizeMode.Stretch

    Public Sub New()
        MyBase.New()
        ' ResizeRedraw is needed because every slice's destination depends on the client size, so
        ' the whole panel must repaint on each resize.
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
    End Sub

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        Me.New()
        ' Registers the panel with the given container, as designer-generated code expects.
        container.Add(Me)
    End Sub

    <System.ComponentModel.Category("PriviZo 属性"), System.ComponentModel.Description("背景图片")> _
    Public Property ndBackgroundImage() As Image
        Get
            Return m_Image
        End Get
        Set(ByVal value As Image)
            m_Image = value
            ' ResetSize runs before Invalidate so a ResetSize or AutoSize panel takes the new
            ' image's size before it repaints; setting Nothing leaves the size as it is.
            ResetSize()
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("PriviZo 属性"), System.ComponentModel.Description("背景图片的切割位置（Width1,Height1,Width2,Height2）")> _
    Public Property ndSplit() As String
        Get
            Return m_Split.GetString
        End Get
        Set(ByVal value As String)
            ' The string is parsed once here; OnPaint reads the parsed widths and heights on every
            ' paint.
            m_Split = New ndGuiSplitStructure(value)
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The cutting position under the name that the ndWin32 forms use; the same as ndSplit.
    ''' </summary>
    Public Property ndGuiPositionData() As String
        Get
            Return ndSplit
        End Get
        Set(ByVal value As String)
            ndSplit = value
        End Set
    End Property

    <System.ComponentModel.Category("PriviZo 属性"), System.ComponentModel.Description("背景图片的绘制方式")> _
    Public Property SizeMode() As ndSizeMode
        Get
            Return m_SizeMode
        End Get
        Set(ByVal value As ndSizeMode)
            m_SizeMode = value
            ' Switching into ResetSize or AutoSize resizes the panel at once; switching out keeps
            ' the current size.
            ResetSize()
            Invalidate()
        End Set
    End Property

    Private Sub ResetSize()
        If m_Image IsNot Nothing AndAlso (m_SizeMode = ndSizeMode.ResetSize OrElse m_SizeMode = ndSizeMode.AutoSize) Then
            Me.Size = m_Image.Size
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If m_Image Is Nothing Then Return
        ' Every cut starts at 0, so any side a mode does not set gets no fixed band.
        Dim w1 As Integer = 0, h1 As Integer = 0, w2 As Integer = 0, h2 As Integer = 0
        Select Case m_SizeMode
            ' With all cuts at 0 the grid below has a single nonempty cell, so the whole image
            ' stretches over the whole client area.
            Case ndSizeMode.Stretch, ndSizeMode.StretchImage
            Case ndSizeMode._3Split
                w1 = m_Split.Width1 : w2 = m_Split.Width2
            Case ndSizeMode.Vertical
                h1 = m_Split.Height1 : h2 = m_Split.Height2
            Case ndSizeMode.Split
                w1 = m_Split.Width1 : h1 = m_Split.Height1 : w2 = m_Split.Width2 : h2 = m_Split.Height2
            Case Else
                ' The image is drawn once at its pixel size from the top-left corner; a larger
                ' image is clipped, and a smaller one leaves the rest of the panel uncovered.
                e.Graphics.DrawImage(m_Image, 0, 0, m_Image.Width, m_Image.Height)
                Return
        End Select
        ' Corners keep their pixel size, edges stretch one way and the centre both ways.
        Dim xs() As Integer = {0, w1, ClientRectangle.Width - w2, ClientRectangle.Width}
        Dim ys() As Integer = {0, h1, ClientRectangle.Height - h2, ClientRectangle.Height}
        ' Source bands use the same cuts in image pixels. Example: image 100 wide, client 300
        ' wide, Width1 10, Width2 20 give destination columns 0, 10, 280, 300 and source columns
        ' 0, 10, 80, 100, so the middle 70 source pixels stretch to 270.
        Dim sx() As Integer = {0, w1, m_Image.Width - w2, m_Image.Width}
        Dim sy() As Integer = {0, h1, m_Image.Height - h2, m_Image.Height}
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                Dim dest As Rectangle = Rectangle.FromLTRB(xs(i), ys(j), xs(i + 1), ys(j + 1))
                Dim source As Rectangle = Rectangle.FromLTRB(sx(i), sy(j), sx(i + 1), sy(j + 1))
                ' A zero cut, or a client area smaller than the two cuts together, gives zero or
                ' negative sizes, and those slices are skipped.
                If dest.Width > 0 AndAlso dest.Height > 0 AndAlso source.Width > 0 AndAlso source.Height > 0 Then
                    ' GraphicsUnit.Pixel makes the source rectangle count image pixels.
                    e.Graphics.DrawImage(m_Image, dest, source, GraphicsUnit.Pixel)
                End If
            Next
        Next
    End Sub
End Class
