' Shows one picture in a picture box with a check box, and turns mouse and focus activity into
' background colours, check toggles and the control's own events. The background colour is shared
' state: hover sets mouserEnterColor, while focus and mouse-leave pick selectColor or White from
' m_isOnFocus, and OnPaint draws the optional border only on White. Images given through
' PictureImage or LoadImage pass through GetMinPic, which scales them and centre-crops them onto a
' new bitmap of the picture box's client size. The previous picture is disposed before the new one
' is assigned.
Option Explicit
Public Class ndPictureItem
    ''' <summary>
    ''' Read by the MouseLeave handler to decide which colour to restore.
    ''' </summary>
    Private m_isOnFocus As Boolean = False
    Private mouserEnterColor As Color = Color.Orange
    Private selectColor As Color = Color.FromArgb(71, 86, 122) '深蓝色
    Private m_showBorderLine As Boolean = False
    ''' <summary>
    ''' When True, a single click on the picture or on the control toggles the check box.
    ''' </summary>
    Private m_Click2Check As Boolean = True '单击选中
#Region "自定义事件"
    Public Event CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event PictureClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
#End Region
#Region "属性"
    Public Property PicBorderStyle() As BorderStyle
        Get
            Return Me.picImage.BorderStyle '边框
        End Get
        Set(ByVal value As BorderStyle)
            Me.picImage.BorderStyle = value
        End Set
    End Property

    Public Property BorderLine() As Boolean
        Get
            Return Me.m_showBorderLine
        End Get
        Set(ByVal value As Boolean)
            Me.m_showBorderLine = value
            ' Repaints because OnPaint reads BorderLine to decide whether to draw the grey frame.
            Me.Invalidate()
        End Set

    End Property
    ''' <summary>
    ''' 图片伸缩模式
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>图片伸缩模式</remarks>
    Public Property SizeMode() As PictureBoxSizeMode
        Get
            Return Me.picImage.SizeMode
        End Get
        Set(ByVal value As PictureBoxSizeMode)
            Me.picImage.SizeMode = value
        End Set
    End Property
    ''' <summary>
    ''' 鼠标在无焦点控件进入的颜色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MouseEnterColor() As Color
        Get
            Return Me.mouserEnterColor
        End Get
        Set(ByVal value As Color)
            Me.mouserEnterColor = value
        End Set
    End Property
    ''' <summary>
    ''' 选中的有焦点的控件的颜色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectedColor() As Color
        Get
            Return Me.selectColor
        End Get
        Set(ByVal value As Color)
            Me.selectColor = value
        End Set
    End Property
    ''' <summary>
    ''' 是否有焦点
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsOnFocus() As Boolean
        Get
            Return m_isOnFocus
        End Get
        Set(ByVal value As Boolean)
            ' The colour changes at once, and a focused item loses its border because OnPaint
            ' draws it only on a White background.
            m_isOnFocus = value
            If value Then
                Me.BackColor = Me.selectColor
            Else
                Me.BackColor = Color.White
            End If
        End Set
    End Property
    ''' <summary>
    ''' 图标是否被选中
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property [Checked]() As Boolean
        Get
            Return Me.chkImage.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.chkImage.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' 图片  自动缩略图
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PictureImage() As Image
        Get
            Return Me.picImage.Image
        End Get
        Set(ByVal value As Image)
            ' The old picture is disposed before it is replaced. The caller's value is not
            ' disposed and stays owned by the caller. A Nothing value clears the picture, because
            ' GetMinPic returns Nothing.
            If Me.picImage.Image IsNot Nothing Then
                Me.picImage.Image.Dispose()
            End If
            Me.picImage.Image = GetMinPic(value, Me.picImage.ClientSize)
        End Set
    End Property

    Public Overloads Property Image() As System.Drawing.Image
        Get
            Return Me.picImage.Image
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' Unlike PictureImage, this assigns the image as is, with no resizing and no disposal
            ' of the previous image.
            Me.picImage.Image = value
        End Set
    End Property
    ''' <summary>
    ''' 单击选中
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ClickToCheck() As Boolean
        Get
            Return Me.m_Click2Check
        End Get
        Set(ByVal value As Boolean)
            Me.m_Click2Check = value
        End Set
    End Property

#End Region
#Region "方法"
    ''' <summary>
    ''' 自动生成缩略图
    ''' </summary>
    ''' <param name="filepath"></param>
    ''' <remarks></remarks>
    Public Sub LoadImage(ByVal filepath As String)
        Dim thumb As Image = Nothing
        Try
            ' Any load failure is swallowed, so a bad path leaves the current picture untouched.
            thumb = Image.FromFile(filepath)
        Catch : End Try
        If Not thumb Is Nothing Then
            If Me.picImage.Image IsNot Nothing Then
                Me.picImage.Image.Dispose()
            End If
            Me.picImage.Image = GetMinPic(thumb, Me.picImage.ClientSize)
            ' The loaded image is disposed once GetMinPic has copied it. This also releases the
            ' file that Image.FromFile keeps open.
            thumb.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' 函数返回缩略图，宽和高不超过MaxWidth,MaxHeight，并且保证原始图片的大小比例
    ''' </summary>
    ''' <param name="objImage">原始图片，是Image类型</param>
    ''' <param name="MaxSize">缩略图的大小，用Size表示</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMinPic(ByVal objImage As Image, ByVal MaxSize As Size) As Image

        If objImage Is Nothing Then
            Return Nothing
        End If

        Dim intToHeight As Integer, intToWidth As Integer

        Dim intToHeight_b As Integer, intToWidth_b As Integer
        Dim objThumb As Image = Nothing
        intToWidth_b = MaxSize.Width
        intToHeight_b = MaxSize.Height
        intToHeight = intToHeight_b
        intToWidth = intToWidth_b
        ' Only images larger than the box in either direction are scaled. Smaller ones keep their
        ' own size.
        If objImage.Height > MaxSize.Height Or objImage.Width > MaxSize.Width Then

            If objImage.Height < objImage.Width Then

                ' The image is scaled to the box height, so the width may overflow and is cropped
                ' later. For example, 400x200 into 100x100 gives a ratio of 2 and a size of
                ' 200x100. The Double quotient is rounded when stored in the Integer.
                intToWidth = objImage.Width / (CSng(objImage.Height) / MaxSize.Height)
                intToHeight = MaxSize.Height

            Else

                ' A portrait or square image is scaled to the box width. For example, 200x400 into
                ' 100x100 becomes 100x200.
                intToWidth = MaxSize.Width
                intToHeight = objImage.Height / (CSng(objImage.Width) / MaxSize.Width)


            End If
            ' From here objImage refers to the resized thumbnail. objThumb keeps a reference to it
            ' so it can be disposed at the end.
            objThumb = objImage.GetThumbnailImage(intToWidth, intToHeight, Nothing, Nothing)
            objImage = objThumb
        End If

        Dim intXpos As Integer, intYpos As Integer

        ' The canvas always matches MaxSize, and any area left undrawn keeps the new bitmap's
        ' initial pixels.
        Dim objBitmap As Image = New Bitmap(MaxSize.Width, MaxSize.Height)
        Dim objGraphics As Graphics = Graphics.FromImage(objBitmap)

        ' These are centring offsets. They are negative when the image is larger than the box in
        ' that direction and are then clamped to 0.
        intXpos = (MaxSize.Width - objImage.Width) / 2

        intYpos = (MaxSize.Height - objImage.Height) / 2




        If intXpos < 0 Then intXpos = 0
        If intYpos < 0 Then intYpos = 0


        ' Both offsets being positive means the image is smaller than the box in both
        ' directions, and it is then drawn centred at its own size.
        If intXpos > 0 And intYpos > 0 Then

            objGraphics.DrawImage(objImage, New Rectangle(intXpos, intYpos, objImage.Width, objImage.Height), New Rectangle(0, 0, objImage.Width, objImage.Height), GraphicsUnit.Pixel)

        Else
            ' The source window is MaxSize, shifted by half of the scaled overflow. For the
            ' 200x100 example this gives a source rectangle of (50,0,100,100) drawn at (0,0),
            ' which is the central square.
            objGraphics.DrawImage(objImage, New Rectangle(intXpos, intYpos, MaxSize.Width, MaxSize.Height), New Rectangle((intToWidth - MaxSize.Width) / 2, (intToHeight - MaxSize.Height) / 2, MaxSize.Width, MaxSize.Height), GraphicsUnit.Pixel)

        End If
        ' The thumbnail's pixels are now in objBitmap, so it can be disposed. The caller's
        ' original image is not disposed here.
        objGraphics.Dispose()
        If objThumb IsNot Nothing Then
            objThumb.Dispose()
        End If

        ' The caller owns the new bitmap. PictureImage and LoadImage hand it to picImage.
        Return objBitmap
    End Function

#End Region
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim g As Graphics = e.Graphics
        ' Neither hover nor focus may be active, or the border would clash with those colours.
        If Not Me.BackColor = Color.White Then
            Return
        End If
        If (Me.BorderLine) Then
            ' The frame is inset by 1 pixel inside the client area.
            g.DrawRectangle(Pens.LightGray, 1, 1, Me.ClientRectangle.Width - 2, Me.ClientRectangle.Height - 2)
        End If
    End Sub
    Private Sub ndPictureItem_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Invalidate()
    End Sub

#Region "picImage 事件"
    Private Sub chkImage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImage.CheckedChanged
        ' Re-raised with this control as sender. It fires for user clicks and for programmatic
        ' changes to Checked.
        RaiseEvent CheckedChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Clicks on both the picture and the control itself land here. Any toggle raises
    ''' CheckedChanged before PictureClick.
    ''' </summary>
    Private Sub picImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picImage.Click, Me.Click

        If Me.ClickToCheck Then
            Me.chkImage.Checked = Not Me.chkImage.Checked
        End If
        RaiseEvent PictureClick(Me, e)
    End Sub

    Private Sub picImage_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picImage.MouseEnter
        ' Only entering the picture box changes the colour, not entering the surrounding control.
        Me.BackColor = Me.mouserEnterColor
    End Sub

    Private Sub picImage_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picImage.MouseLeave
        ' Restores the same colour the IsOnFocus setter would choose.
        If Me.m_isOnFocus Then
            Me.BackColor = Me.selectColor
        Else
            Me.BackColor = Color.White
        End If
    End Sub

    Private Sub picImage_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picImage.DoubleClick
        ' This toggle happens whatever ClickToCheck is set to.
        Me.chkImage.Checked = Not Me.chkImage.Checked
    End Sub

    ''' <summary>
    ''' The DoubleClick event is raised only for double-clicks on the picture box.
    ''' </summary>
    Private Sub ndPictureItem_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picImage.DoubleClick
        RaiseEvent DoubleClick(Me, e)
    End Sub

#End Region

End Class
