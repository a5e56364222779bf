' Draws a check box as a stretched background image rather than the standard glyph, picking one of
' two images by the Checked state. The ndSplit string is parsed into a ndGuiSplitStructure of four
' cut sizes, and OnPaint uses them to split the image into three bands or nine tiles: the edges
' keep their pixel size and the middle stretches to the client area. Setting either image or
' ndSplit invalidates the control, so the next paint uses the new value. Any appearance change is
' forced back to Button, because only Button mode takes the custom paint path.
Imports PriviZo.SDK
Imports PriviZo.SDK.Utility

Public Class ndCheckBox
    Inherits System.Windows.Forms.CheckBox

#Region "Overloads"

    Protected imgCheckedImage As Image   '选中时的图片
    Protected imgUnCheckImage As Image   '没有选中时的图片
    ''' <summary>
    ''' Replaced as a whole by the ndSplit setter and read four times per tile in OnPaint; the cut
    ''' sizes are in image pixels and also serve as the fixed edge sizes on the control.
    ''' </summary>
    Private m_Split As New ndGuiSplitStructure '背景图片的切割位置

    <System.ComponentModel.Description("背景图片的切割位置（Width1,Height1,Width2,Height2）"), System.ComponentModel.Category("PriviZo 属性")> _
    Public Property ndSplit() As String
        Get
            ' The getter returns the structure converted back to a string, so the designer shows
            ' and saves the parsed form rather than the raw text that was typed.
            Return m_Split.GetString
        End Get
        Set(ByVal value As String)
            ' A new structure is built from the text on every set, and the repaint makes the new
            ' cuts take effect at once.
            m_Split = New ndGuiSplitStructure(value)
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Unlike ndSplit, these image setters only store and repaint; they never change the control's
    ''' size.
    ''' </summary>
    Public Property ndCheckedImage() As Image
        Get
            Return Me.imgCheckedImage
        End Get

        Set(ByVal value As Image)
            Me.imgCheckedImage = value
            Me.Invalidate() '重新绘制控件
        End Set
    End Property


    Public Property ndUnCheckImage() As Image
        Get
            Return Me.imgUnCheckImage
        End Get

        Set(ByVal value As Image)
            Me.imgUnCheckImage = value
            Me.Invalidate() '重新绘制控件
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Any appearance the caller sets is overwritten with Button before the base event runs, so
    ''' handlers always see Button mode and OnPaint's custom branch stays reachable.
    ''' </summary>
    Protected Overrides Sub OnAppearanceChanged(ByVal e As System.EventArgs)
        '更改显示外观
        Me.Appearance = System.Windows.Forms.Appearance.Button
        MyBase.OnAppearanceChanged(e)
    End Sub
    ''' <summary>
    ''' IIf evaluates both property getters and returns Object, and the result is then narrowed to
    ''' Image; Checked selects which of the two images is used.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        '重载绘图事件

        Dim img As Image = IIf(Me.Checked, Me.ndCheckedImage, Me.ndUnCheckImage) '设置选中或是没有设中前的图片
        Dim g As Graphics = e.Graphics

        ' In Normal mode, or with no image for the current state, nothing custom is drawn.
        ' Otherwise a zero width cut selects horizontal bands, a zero height cut selects vertical
        ' columns, and four non-zero cuts give nine tiles. For example, a 30x30 image with cuts
        ' 10,10,10,10 on a 100x50 control keeps the four 10x10 corners and stretches the 10x10
        ' centre to 80x30.
        If Me.Appearance = System.Windows.Forms.Appearance.Button AndAlso img IsNot Nothing Then
            ' Only Height1 and Height2 are used here. Example: a 20x30 image with Height1=5 and
            ' Height2=5 on a 100x60 control draws the top band to (0,0,100,5), the middle from
            ' source (0,5,20,20) to (0,5,100,50), and the bottom from source (0,25,20,5) to
            ' (0,55,100,5). When both heights are 0, the middle band alone stretches the whole
            ' image.
            If (m_Split.Width1 = 0 OrElse m_Split.Width2 = 0) Then   '三段式
                '1
                g.DrawImage(img, New Rectangle(0, 0, ClientRectangle.Width, m_Split.Height1), New Rectangle(0, 0, img.Width, m_Split.Height1), GraphicsUnit.Pixel)
                '2
                g.DrawImage(img, New Rectangle(0, m_Split.Height1, ClientRectangle.Width, ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(0, m_Split.Height1, img.Width, img.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                '3
                g.DrawImage(img, New Rectangle(0, ClientRectangle.Height - m_Split.Height2, ClientRectangle.Width, m_Split.Height2), New Rectangle(0, img.Height - m_Split.Height2, img.Width, m_Split.Height2), GraphicsUnit.Pixel)
            ElseIf (m_Split.Height1 = 0 OrElse m_Split.Height2 = 0) Then   '三段式
                '1
                g.DrawImage(img, New Rectangle(0, 0, m_Split.Width1, ClientRectangle.Height), New Rectangle(0, 0, m_Split.Width1, img.Height), GraphicsUnit.Pixel)
                '2
                g.DrawImage(img, New Rectangle(m_Split.Width1, 0, ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), ClientRectangle.Height), New Rectangle(m_Split.Width1, 0, img.Width - (m_Split.Width1 + m_Split.Width2), img.Height), GraphicsUnit.Pixel)
                '3
                g.DrawImage(img, New Rectangle(ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, ClientRectangle.Height), New Rectangle(img.Width - m_Split.Width2, 0, m_Split.Width2, img.Height), GraphicsUnit.Pixel)
            Else '九段式
                '1
                g.DrawImage(img, New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), New Rectangle(0, 0, m_Split.Width1, m_Split.Height1), GraphicsUnit.Pixel)
                '2
                g.DrawImage(img, New Rectangle(m_Split.Width1, 0, ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height1), New Rectangle(m_Split.Width1, 0, img.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height1), GraphicsUnit.Pixel)
                '3
                g.DrawImage(img, New Rectangle(ClientRectangle.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), New Rectangle(img.Width - m_Split.Width2, 0, m_Split.Width2, m_Split.Height1), GraphicsUnit.Pixel)
                '4
                g.DrawImage(img, New Rectangle(0, m_Split.Height1, m_Split.Width1, ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(0, m_Split.Height1, m_Split.Width1, img.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                '5
                g.DrawImage(img, New Rectangle(m_Split.Width1, m_Split.Height1, ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(m_Split.Width1, m_Split.Height1, img.Width - (m_Split.Width1 + m_Split.Width2), img.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                '6
                g.DrawImage(img, New Rectangle(ClientRectangle.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, ClientRectangle.Height - (m_Split.Height1 + m_Split.Height2)), New Rectangle(img.Width - m_Split.Width2, m_Split.Height1, m_Split.Width2, img.Height - (m_Split.Height1 + m_Split.Height2)), GraphicsUnit.Pixel)
                '7
                g.DrawImage(img, New Rectangle(0, ClientRectangle.Height - m_Split.Height2, m_Split.Width1, m_Split.Height2), New Rectangle(0, img.Height - m_Split.Height2, m_Split.Width1, m_Split.Height2), GraphicsUnit.Pixel)
                '8
                g.DrawImage(img, New Rectangle(m_Split.Width1, ClientRectangle.Height - m_Split.Height2, ClientRectangle.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height2), New Rectangle(m_Split.Width1, img.Height - m_Split.Height2, img.Width - (m_Split.Width1 + m_Split.Width2), m_Split.Height2), GraphicsUnit.Pixel)
                '9
                g.DrawImage(img, New Rectangle(ClientRectangle.Width - m_Split.Width2, ClientRectangle.Height - m_Split.Height2, m_Split.Width2, m_Split.Height2), New Rectangle(img.Width - m_Split.Width2, img.Height - m_Split.Height2, m_Split.Width2, m_Split.Height2), GraphicsUnit.Pixel)
            End If
        Else
            ' The standard check box rendering is used when either condition above fails.
            MyBase.OnPaint(e)
        End If


    End Sub

    ''' <summary>
    ''' With AutoSize on, the control takes the checked image's size when one exists, even while
    ''' unchecked, and falls back to the unchecked image otherwise.
    ''' </summary>
    Private Sub ndCheckBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Invalidate()
        If Me.AutoSize Then
            If ndCheckedImage IsNot Nothing Then
                Me.Size = ndCheckedImage.Size
            ElseIf ndUnCheckImage IsNot Nothing Then
                Me.Size = ndUnCheckImage.Size
            End If
        End If
    End Sub

End Class
