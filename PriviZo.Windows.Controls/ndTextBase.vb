' Wraps an inner TextBox in a bordered user control, with up to three optional side buttons and a
' "more" button. Most text properties, methods and events are passed straight through to that
' TextBox, and most events are raised again with the control as sender. Each change that can
' affect size or button visibility calls ndTextBase_Resize, which places the TextBox and buttons
' left to right. OnPaint draws the border for the chosen style, and adds a focus ring or underline
' while Focused is true. Clicks on the side buttons, and the F10/F6 keys, record the button name
' in m_ndClickButton, raise ndButtonClick and then clear that name again.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.ComponentModel

Partial Public Class ndTextBase
    Inherits System.Windows.Forms.UserControl

    '-----文字匡-------
    Private m_Graphics As System.Drawing.Graphics
    ''' <summary>
    ''' Padding in pixels around the TextBox and between the side controls; for example, a control
    ''' 200 wide with no buttons gives a TextBox 200 - 4*2 = 192 wide.
    ''' </summary>
    Private m_SideWidth As Integer = 4
#Region "属性设定…"
#Region "PriviZo 属性…"
#Region "BR"
    Private m_ndBRColor1 As System.Drawing.Color = System.Drawing.Color.RoyalBlue
    Private m_ndBRColor2 As System.Drawing.Color = System.Drawing.Color.Orange
#End Region

#Region "自订按钮…"
    Private m_ndButtonImg1 As Image
    Private m_ndButtonImg2 As Image
    Private m_ndButtonImg3 As Image

    ''' <summary>
    ''' Requested visibility of each side button. The buttons' actual Visible can differ while
    ''' ReadOnly or Enabled hides them, but layout uses these flags, so a hidden button still keeps
    ''' its space.
    ''' </summary>
    Private m_ndButton1, m_ndButton2, m_ndButton3 As Boolean
    ''' <summary>
    ''' Holds "button1", "button2" or "button3" only while ndButtonClick is being raised; it is
    ''' reset to "" straight afterwards.
    ''' </summary>
    Private m_ndClickButton As String
    ''' <summary>
    ''' Read only when F10 is pressed and the control's runtime type name is "ndTextd".
    ''' </summary>
    Private m_ndButtonDateFun As ndButtonDateFunEnum

    ''' <summary>
    ''' When True, TextChanged shows or hides the more button based on the measured text width.
    ''' </summary>
    Private m_ndButtonMore As Boolean = False
#End Region

#Region "唯读"
    Private m_ndReadOnlyHideButton As Boolean = True
#End Region

    Private m_ndBorderStyle As ndBorderStyle = ndBorderStyle.FixedSingle

    Enum ndButtonDateFunEnum
        None = 0
        Button1 = 1
        Button2 = 2
        Button3 = 3
    End Enum

    Public Enum ndBorderStyle
        None = 0
        FixedSingle = 1
        Fixed3D = 2
        FixedLine = 3
    End Enum

#End Region

#Region "PriviZo 事件…"
    Event ndButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Event ndButtonMoreClick(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

    ''' <summary>
    ''' Loads a bitmap from an embedded manifest resource; the name must match the resource name
    ''' exactly, or no stream is found and building the Bitmap fails.
    ''' </summary>
    Private Function GetResource(ByVal strTemp As String) As Image
        GetResource = New System.Drawing.Bitmap(Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(strTemp))
    End Function
#End Region

#Region "事件..."


    ''' <summary>
    ''' Draws a rectangle with a pen of width bWidth, inset by zSize, sized so the stroke stays
    ''' inside the control. For bWidth 1 and zSize 0: BP=0.5, BW=1.5, then BW drops to 1 and BP to
    ''' 0, giving (0,0,W-1,H-1). For bWidth 2 and zSize 1: BP=2, BW=4.5, and neither changes.
    ''' </summary>
    Private Sub DrawBorder(ByVal gTemp As Graphics, ByVal objCtl As System.Windows.Forms.Control, _
                ByVal bWidth As Single, ByVal bColor As Color, Optional ByVal zSize As Single = 0)

        Dim BW, BP As Single

        BP = bWidth / 2 + zSize
        BW = (bWidth + zSize) * 3 / 2
        BW = BW - IIf(Int(BP) < BP, 0.5, 0)
        BP = Int(BP)
        '若边框长度是 1.5 1.75 2.25 2.75..时，TextBox会有一部份被遮蔽，所以要加亮处理
        Using p As New Pen(bColor, bWidth)
            gTemp.DrawRectangle(p, BP, BP, objCtl.Width - BW, objCtl.Height - BW)
        End Using

    End Sub

    ''' <summary>
    ''' Raises ndButtonClick with the control as sender, but only if the button named in
    ''' m_ndClickButton is visible. The key shortcuts therefore do nothing while ReadOnly or Enabled
    ''' has hidden that button. An empty or unknown name raises nothing.
    ''' </summary>
    Private Sub KeyDownToLyButtonClick()
        Dim bExecute As Boolean = False
        Select Case m_ndClickButton
            Case "button1"
                If m_Button1.Visible Then bExecute = True
            Case "button2"
                If m_Button2.Visible Then bExecute = True
            Case "button3"
                If m_Button3.Visible Then bExecute = True

        End Select
        If bExecute Then
            RaiseEvent ndButtonClick(Me, New System.EventArgs)
        End If
    End Sub


#Region "调色…"

    <Category("PriviZo 属性"), Description("边框(外)颜色。"), DefaultValue(GetType(Color), "RoyalBlue")> _
    Public Property ndBRColor1() As Color
        Get
            Return m_ndBRColor1
        End Get
        Set(ByVal value As Color)
            ' The setter does not invalidate, so the new colour appears at the next repaint.
            m_ndBRColor1 = value
        End Set
    End Property

    <Category("PriviZo 属性"), Description("边框(内)颜色。"), DefaultValue(GetType(Color), "Orange")> _
    Public Property ndBRColor2() As Color
        Get
            Return m_ndBRColor2
        End Get
        Set(ByVal value As Color)
            m_ndBRColor2 = value
        End Set
    End Property

#End Region
#End Region

#Region "自订按钮"

    <Category("PriviZo 属性"), DefaultValue(False), Description("是否使用自订按钮一，预设为日期按钮。")> _
    Public Property ndButton1() As Boolean
        Get
            Return m_ndButton1
        End Get
        Set(ByVal value As Boolean)
            ' The button's Visible is set directly from the flag, and the layout is run again so
            ' the TextBox gives up or gets back the button width plus 4.
            m_ndButton1 = value
            m_Button1.Visible = m_ndButton1
            ndTextBase_Resize(Me, New System.EventArgs)
        End Set
    End Property

    <Category("PriviZo 属性"), Description("是否使用自订按钮二，预设为F10单选按钮。"), DefaultValue(False)> _
    Public Property ndButton2() As Boolean
        Get
            Return m_ndButton2
        End Get
        Set(ByVal value As Boolean)
            m_ndButton2 = value
            m_Button2.Visible = m_ndButton2
            ndTextBase_Resize(Me, New System.EventArgs)
        End Set
    End Property

    <Category("PriviZo 属性"), Description("是否使用自订按钮三，预设为F10多选按钮。"), DefaultValue(False)> _
    Public Property ndButton3() As Boolean
        Get
            Return m_ndButton3
        End Get
        Set(ByVal value As Boolean)
            m_ndButton3 = value
            m_Button3.Visible = m_ndButton3
            ndTextBase_Resize(Me, New System.EventArgs)
        End Set
    End Property

    ''' <summary>
    ''' Non-empty only inside an ndButtonClick handler; outside one it always reads "".
    ''' </summary>
    <Description("传回是哪一个Button触发Click事件(button1,button2,button3)。"), Category("PriviZo 属性"), DefaultValue("")> _
    Public ReadOnly Property ndClickButton() As String
        Get
            Return m_ndClickButton
        End Get
    End Property

    <DefaultValue(False), Description("当内容大於可显示范围时，是否显示<更多内容>按钮，预设为不显示。"), Category("PriviZo 属性")> _
    Public Property ndButtonMore() As Boolean
        Get
            Return m_ndButtonMore
        End Get
        Set(ByVal value As Boolean)
            ' Turning the option on does not show the button; TextChanged decides that. Turning it
            ' off hides the button at once and runs the layout again.
            m_ndButtonMore = value
            If Not value Then
                m_ButtonMore.Visible = False
                ndTextBase_Resize(Me, New System.EventArgs)
            End If
        End Set
    End Property

#Region "图片"

    <Category("PriviZo 属性"), Description("自订按钮一的图片。")> _
    Public Property ndButtonImg1() As Image
        Get
            Return m_ndButtonImg1
        End Get
        Set(ByVal value As Image)
            ' The image is passed to the matching button straight away; a Nothing value removes
            ' the button's image.
            m_ndButtonImg1 = value
            m_Button1.Image = m_ndButtonImg1
        End Set
    End Property

    <Category("PriviZo 属性"), Description("自订按钮二的图片。")> _
    Public Property ndButtonImg2() As Image
        Get
            Return m_ndButtonImg2
        End Get
        Set(ByVal value As Image)
            m_ndButtonImg2 = value
            m_Button2.Image = m_ndButtonImg2
        End Set
    End Property

    <Description("自订按钮三的图片。"), Category("PriviZo 属性")> _
    Public Property ndButtonImg3() As Image
        Get
            Return m_ndButtonImg3
        End Get
        Set(ByVal value As Image)
            m_ndButtonImg3 = value
            m_Button3.Image = m_ndButtonImg3
        End Set
    End Property

#End Region

    <DefaultValue(GetType(ndButtonDateFunEnum), "None"), Category("PriviZo 属性"), Description("设定哪一个Button要处理呼叫日期视窗。")> _
    Public Property ndButtonDateFun() As ndButtonDateFunEnum
        Get
            Return m_ndButtonDateFun
        End Get
        Set(ByVal value As ndButtonDateFunEnum)
            m_ndButtonDateFun = value
        End Set
    End Property

    ''' <summary>
    ''' Changing this does not update the buttons by itself; it takes effect the next time ReadOnly
    ''' or Enabled is set.
    ''' </summary>
    <Category("PriviZo 属性"), Description("当唯读状态时，是否自动隐藏Button。"), Browsable(True)> _
    Public Property ndReadOnlyHideButton() As Boolean
        Get
            Return m_ndReadOnlyHideButton
        End Get
        Set(ByVal value As Boolean)
            m_ndReadOnlyHideButton = value
        End Set
    End Property

#End Region

#Region "文字匡属性"

    <Category("Behavior"), DefaultValue(True)> _
    Public Shadows Property AutoSize() As Boolean
        Get
            Return m_TextBox.AutoSize
        End Get
        Set(ByVal value As Boolean)
            ' With AutoSize on and Multiline off, ndTextBase_Resize makes the control's height
            ' follow the TextBox instead of the other way round.
            m_TextBox.AutoSize = value
            ndTextBase_Resize(Me, New System.EventArgs)
        End Set
    End Property

    ''' <summary>
    ''' Default 1 is FixedSingle. Invalidate makes OnPaint redraw the border in the new style.
    ''' </summary>
    <DefaultValue(1), Category("Appearance")> _
    Public Shadows Property BorderStyle() As ndBorderStyle
        Get
            Return m_ndBorderStyle
        End Get
        Set(ByVal value As ndBorderStyle)
            m_ndBorderStyle = value
            Me.Invalidate()
        End Set
    End Property

    Public Overrides ReadOnly Property Focused() As Boolean
        Get
            ' True only when the control is not ReadOnly and one of its child controls has focus,
            ' so a read-only control never draws a focus border. Reading the property also moves
            ' focus to the TextBox. Because OnPaint and the focus handlers read it, a focused
            ' button hands focus back to the TextBox.
            If Not [ReadOnly] AndAlso (m_TextBox.Focused OrElse m_ButtonMore.Focused OrElse m_Button1.Focused OrElse m_Button2.Focused OrElse m_Button3.Focused) Then
                m_TextBox.Focus()
                Return True
            End If
            Return False
        End Get
    End Property

    Public ReadOnly Property TextBoxHandle() As IntPtr
        Get
            ' Reading Handle creates the TextBox's window if it does not exist yet.
            Return m_TextBox.Handle
        End Get
    End Property

    Public ReadOnly Property Lines() As String()
        Get
            Return m_TextBox.Lines
        End Get
    End Property

    <Category("Behavior"), DefaultValue(False), Description("控制编辑控制项的文字是否可以扩展成ㄧ行以上。")> _
    Public Property Multiline() As Boolean
        Get
            Return m_TextBox.Multiline
        End Get
        Set(ByVal value As Boolean)
            m_TextBox.Multiline = value
            ndTextBase_Resize(Me, New System.EventArgs)
        End Set
    End Property

    <Category("Behavior"), DefaultValue(ChrW(0))> _
    Public Property PasswordChar() As Char
        Get
            Return m_TextBox.PasswordChar
        End Get
        Set(ByVal value As Char)
            m_TextBox.PasswordChar = value
        End Set
    End Property

    <DefaultValue(False), Category("Behavior")> _
    Public Property [ReadOnly]() As Boolean
        Get
            Return m_TextBox.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            m_TextBox.ReadOnly = value
            ' A read-only control is left out of tab order. Buttons are hidden only when
            ' ndReadOnlyHideButton is also True; otherwise they go back to their requested flags.
            Me.TabStop = Not value
            If value AndAlso m_ndReadOnlyHideButton Then
                m_Button1.Visible = False
                m_Button2.Visible = False
                m_Button3.Visible = False
            Else
                m_Button1.Visible = m_ndButton1
                m_Button2.Visible = m_ndButton2
                m_Button3.Visible = m_ndButton3
            End If
        End Set
    End Property

    <DefaultValue(0), Category("Appearance")> _
    Public Property ScrollBars() As System.Windows.Forms.ScrollBars
        Get
            Return m_TextBox.ScrollBars
        End Get
        Set(ByVal value As System.Windows.Forms.ScrollBars)
            m_TextBox.ScrollBars = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> _
    Public Property SelectedText() As String
        Get
            Return m_TextBox.SelectedText
        End Get
        Set(ByVal value As String)
            m_TextBox.SelectedText = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectionLength() As Integer
        Get
            Return m_TextBox.SelectionLength
        End Get
        Set(ByVal value As Integer)
            m_TextBox.SelectionLength = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property SelectionStart() As Integer
        Get
            Return m_TextBox.SelectionStart
        End Get
        Set(ByVal value As Integer)
            m_TextBox.SelectionStart = value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored on the inner TextBox, not on the user control's own Tag.
    ''' </summary>
    <Description("和控制项关联的使用者定义资料。"), Category("Data"), DefaultValue("")> _
    Public Shadows Property Tag() As Object
        Get
            Return m_TextBox.Tag
        End Get
        Set(ByVal value As Object)
            m_TextBox.Tag = value
        End Set
    End Property

    <Browsable(True), Category("Appearance"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Description("控制项中包含的文字。")> _
    Public Overrides Property Text() As String
        Get
            Return m_TextBox.Text
        End Get
        Set(ByVal value As String)
            m_TextBox.Text = value
        End Set
    End Property

    <Category("Appearance"), Description("表示如何对齐编辑控制项的文字。"), DefaultValue(0)> _
    Public Property TextAlign() As HorizontalAlignment
        Get
            Return m_TextBox.TextAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            m_TextBox.TextAlign = value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property TextLength() As Integer
        Get
            Return m_TextBox.TextLength
        End Get
    End Property

    <DefaultValue(True), Description("表示多行编辑控制项是否自动换行。"), Category("Behavior")> _
    Public Property WordWrap() As Boolean
        Get
            Return m_TextBox.WordWrap
        End Get
        Set(ByVal value As Boolean)
            m_TextBox.WordWrap = value
        End Set
    End Property

    Public Overrides Property ContextMenu() As ContextMenu
        Get
            Return m_TextBox.ContextMenu
        End Get
        Set(ByVal value As ContextMenu)
            ' Set on both the control and the TextBox so a right-click on the border or on the
            ' text shows the same menu; the getter reads the TextBox's menu.
            MyBase.ContextMenu = value
            m_TextBox.ContextMenu = value
        End Set
    End Property

#End Region

#Region "文字匡方法"

    Public Sub Clear()
        m_TextBox.Clear()
    End Sub

    Public Sub ClearUndo()
        m_TextBox.ClearUndo()
    End Sub

    Public Sub ScrollToCaret()
        m_TextBox.ScrollToCaret()
    End Sub

    Public Sub SelectAll()
        m_TextBox.SelectAll()
    End Sub

    Public Sub Undo()
        m_TextBox.Undo()
    End Sub

    Public Function GetLineFromCharIndex(ByVal index As Integer) As Integer
        GetLineFromCharIndex = m_TextBox.GetLineFromCharIndex(index)
    End Function

#End Region

#Region "文字匡Event"
#Region "Proc"

    ''' <summary>
    ''' These events hide the base ones. Handlers below raise them again, mostly with the control as
    ''' sender.
    ''' </summary>
    Public Shadows Event GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    Public Event KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

    Public Event KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    Public Shadows Event LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    Public Shadows Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Shadows Event Validated(ByVal sender As Object, ByVal e As System.EventArgs)

    Public Shadows Event Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

    Public Shadows Event VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Runs for focus changes on the control, the TextBox and the three side buttons. Focused both
    ''' checks for focus and moves it to the TextBox. Invalidate redraws the focus border, and
    ''' GotFocus is not raised in design mode.
    ''' </summary>
    Private Sub ndTextBase_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus, m_Button3.GotFocus, m_Button2.GotFocus, m_Button1.GotFocus, m_TextBox.GotFocus
        If Focused AndAlso Not Me.DesignMode Then
            Me.Invalidate()
            RaiseEvent GotFocus(Me, e)
        End If
    End Sub

    Private Sub ndTextBase_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ButtonMore.LostFocus, m_Button3.LostFocus, m_Button2.LostFocus, m_Button1.LostFocus, m_TextBox.LostFocus
        ' When focus only moves between child controls, Focused is still True, so no LostFocus is
        ' raised; it fires only when focus leaves the control entirely or it becomes read-only.
        If Not Focused AndAlso Not Me.DesignMode Then
            Me.Invalidate()
            RaiseEvent LostFocus(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Handles both the control's and the TextBox's Resize. Example: Width 200, Button1 and Button2
    ''' on and 20 wide, more hidden: TextBox width = 200-8-24-24 = 144, Button1.Left = 152,
    ''' Button2.Left = 176. The width uses a literal 4 per button while positions use m_SideWidth,
    ''' so they agree only while m_SideWidth is 4.
    ''' </summary>
    Private Sub ndTextBase_Resize(ByVal sender As Object, ByVal e1 As System.EventArgs) Handles Me.Resize, m_TextBox.Resize
        m_TextBox.Width = Me.Width - m_SideWidth * 2 - IIf(m_ButtonMore.Visible, m_ButtonMore.Width + 4, 0) - IIf(m_ndButton1, m_Button1.Width + 4, 0) - IIf(m_ndButton2, m_Button2.Width + 4, 0) - IIf(m_ndButton3, m_Button3.Width + 4, 0)
        m_ButtonMore.Left = m_SideWidth + m_TextBox.Width + m_SideWidth
        m_Button1.Left = m_SideWidth + m_TextBox.Width + m_SideWidth + IIf(m_ButtonMore.Visible, m_ButtonMore.Width + m_SideWidth, 0)
        m_Button2.Left = m_SideWidth + m_TextBox.Width + m_SideWidth + IIf(m_ButtonMore.Visible, m_ButtonMore.Width + m_SideWidth, 0) + IIf(m_ndButton1, m_Button1.Width + m_SideWidth, 0)
        m_Button3.Left = m_SideWidth + m_TextBox.Width + m_SideWidth + IIf(m_ButtonMore.Visible, m_ButtonMore.Width + m_SideWidth, 0) + IIf(m_ndButton1, m_Button1.Width + m_SideWidth, 0) + IIf(m_ndButton2, m_Button2.Width + m_SideWidth, 0)
        ' Fixed-height single-line mode: a TextBox 21 high gives a control 29 high. Otherwise the
        ' TextBox fills the control height minus 8. Setting Me.Height raises Resize again, which
        ' runs this method once more.
        If Not m_TextBox.AutoSize Or m_TextBox.Multiline Then
            m_TextBox.Height = Me.Height - m_SideWidth * 2
        Else
            Me.Height = m_TextBox.Height + m_SideWidth * 2
        End If
        If m_TextBox.Multiline Then
            m_ButtonMore.Top = m_SideWidth
            m_Button1.Top = m_SideWidth
            m_Button2.Top = m_SideWidth
            m_Button3.Top = m_SideWidth
        Else
            ' Single-line buttons are centred vertically; with Height 29 and a button 21 high, Top
            ' = CInt(14.5 - 10.5) = 4.
            m_ButtonMore.Top = CInt(Me.Height / 2 - m_ButtonMore.Height / 2)
            m_Button1.Top = CInt(Me.Height / 2 - m_Button1.Height / 2)
            m_Button2.Top = CInt(Me.Height / 2 - m_Button2.Height / 2)
            m_Button3.Top = CInt(Me.Height / 2 - m_Button3.Height / 2)
        End If
    End Sub

    Private Sub m_TextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_TextBox.KeyDown
        ' F10 and F6 are used as button shortcuts and are not passed on through KeyDown; every
        ' other key is.
        If e.KeyCode = Keys.F10 OrElse e.KeyCode = Keys.F6 Then
            If e.KeyCode = Keys.F10 Then
                ' Only a control whose runtime type is named "ndTextd" maps F10 through
                ' ndButtonDateFun; all others map F10 to button2.
                If Me.GetType.Name.TrimEnd() = "ndTextd" Then
                    Select Case m_ndButtonDateFun
                        Case ndButtonDateFunEnum.None
                            m_ndClickButton = ""
                        Case ndButtonDateFunEnum.Button1
                            m_ndClickButton = "button1"
                        Case ndButtonDateFunEnum.Button2
                            m_ndClickButton = "button2"
                        Case ndButtonDateFunEnum.Button3
                            m_ndClickButton = "button3"
                    End Select
                Else
                    m_ndClickButton = "button2"
                End If
                KeyDownToLyButtonClick()
                m_ndClickButton = ""
            Else
                ' F6 always targets button3.
                m_ndClickButton = "button3"
                KeyDownToLyButtonClick()
                m_ndClickButton = ""
            End If
        Else
            RaiseEvent KeyDown(Me, e)
        End If
    End Sub

    Private Sub m_TextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles m_TextBox.KeyUp
        ' The sender passed on here is the inner TextBox, unlike KeyDown and KeyPress, which pass
        ' the control.
        RaiseEvent KeyUp(sender, e)
    End Sub

    Private Sub m_TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles m_TextBox.KeyPress
        RaiseEvent KeyPress(Me, e)
    End Sub

    Private Sub m_TextBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_TextBox.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    Private Sub m_TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TextBox.TextChanged
        Dim szText As SizeF
        ' Measures the text in the TextBox font. The show threshold is the TextBox width minus the
        ' more button width and 4; the hide threshold is the full TextBox width. Example: TextBox
        ' 150, more button 20: the button appears once the text exceeds 126. Layout then narrows
        ' the TextBox to 126, and the button hides when the text falls below 126.
        If m_ndButtonMore Then
            If Not m_ButtonMore.Visible Then
                Using g As Graphics = m_TextBox.CreateGraphics
                    szText = g.MeasureString(CStr(sender.Text), CType(sender.Font, Font))
                End Using
                If szText.Width > sender.Width - m_ButtonMore.Width - m_SideWidth Then
                    m_ButtonMore.Visible = True
                End If
            Else
                Using g As Graphics = m_TextBox.CreateGraphics
                    szText = g.MeasureString(CStr(sender.Text), CType(sender.Font, Font))
                End Using
                If szText.Width < sender.Width Then
                    m_ButtonMore.Visible = False
                End If
            End If
            ' The caret is kept in view, and the layout is run again because the more button's
            ' visibility may have changed.
            m_TextBox.ScrollToCaret()
            ndTextBase_Resize(Me, New System.EventArgs)
        End If
        RaiseEvent TextChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Bound to the control's own Validated and Validating events, not the TextBox's, and raised
    ''' again through the shadowing events.
    ''' </summary>
    Private Sub m_TextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Validated
        RaiseEvent Validated(Me, e)
    End Sub

    Private Sub m_TextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
        RaiseEvent Validating(Me, e)
    End Sub

    Private Sub ndTextBase_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        RaiseEvent VisibleChanged(Me, e)
    End Sub

#End Region

#Region "Event"

    Public Event DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub m_TextBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_TextBox.DoubleClick
        ' Passes the TextBox as sender, not the control.
        RaiseEvent DoubleClick(sender, e)
    End Sub

    Public Sub ndTextBase_ndButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Button3.Click, m_Button2.Click, m_Button1.Click
        ' Each button's Tag must hold its name; "Button1" becomes "button1". A button with no Tag
        ' throws here. The button itself, not the control, is passed as sender.
        m_ndClickButton = CType(sender, Button).Tag.ToString.ToLower
        RaiseEvent ndButtonClick(sender, e)
        m_ndClickButton = ""
    End Sub

    Private Sub m_ButtonMore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_ButtonMore.Click
        ' Raised with the control as sender; the more button has no name recorded in
        ' ndClickButton.
        RaiseEvent ndButtonMoreClick(Me, e)
    End Sub

#End Region
#End Region

#Region "绘制"

    Protected Overrides Sub OnBackColorChanged(ByVal e As System.EventArgs)
        MyBase.OnBackColorChanged(e)
        ' The TextBox takes the same background, and OnPaint clears with the TextBox colour, so
        ' the border area matches.
        m_TextBox.BackColor = Me.BackColor
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        MyBase.OnEnabledChanged(e)
        ' TabStop follows Enabled here, replacing any value the ReadOnly setter set earlier.
        Me.TabStop = Me.Enabled
        ' Buttons are hidden when the control is disabled or read-only, but only if
        ' ndReadOnlyHideButton is True.
        If (Not Me.Enabled OrElse [ReadOnly]) AndAlso m_ndReadOnlyHideButton Then
            m_Button1.Visible = False
            m_Button2.Visible = False
            m_Button3.Visible = False
        Else
            m_Button1.Visible = m_ndButton1
            m_Button2.Visible = m_ndButton2
            m_Button3.Visible = m_ndButton3
        End If
    End Sub

    Protected Overrides Sub OnForeColorChanged(ByVal e As System.EventArgs)
        MyBase.OnForeColorChanged(e)
        ' Keeps the text colour in step with the control.
        m_TextBox.ForeColor = Me.ForeColor
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The cached Graphics comes from this paint call and is valid only until it returns.
        m_Graphics = e.Graphics
        m_Graphics.Clear(m_TextBox.BackColor)
        Select Case BorderStyle
            Case ndBorderStyle.None
            Case ndBorderStyle.FixedSingle
                ' FixedSingle draws a 1-pixel outer line in ndBRColor1 and, while focused outside
                ' design mode, a 2-pixel ring in ndBRColor2 inset by 1.
                DrawBorder(m_Graphics, Me, 1, ndBRColor1, 0)
                If Focused AndAlso Not Me.DesignMode Then
                    DrawBorder(m_Graphics, Me, 2, ndBRColor2, 1)
                End If
            Case ndBorderStyle.Fixed3D
                ' Fixed3D uses fixed grey shades instead of ndBRColor1/2: two dark lines along the
                ' top and left and a light line along the bottom and right give a sunken edge.
                Using p As New Pen(Color.FromArgb(128, 128, 128))
                    m_Graphics.DrawLines(p, New Point() {New Point(0, Me.ClientRectangle.Height - 1), New Point(0, 0), New Point(Me.ClientRectangle.Width - 1, 0)})
                End Using
                Using p As New Pen(Color.FromArgb(64, 64, 64))
                    m_Graphics.DrawLines(p, New Point() {New Point(1, Me.ClientRectangle.Height - 2), New Point(1, 1), New Point(Me.ClientRectangle.Width - 2, 1)})
                End Using
                Using p As New Pen(Color.FromArgb(212, 208, 200))
                    m_Graphics.DrawLines(p, New Point() {New Point(1, Me.ClientRectangle.Height - 1), New Point(Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height - 1), New Point(Me.ClientRectangle.Width - 1, 1)})
                End Using
            Case ndBorderStyle.FixedLine
                ' FixedLine draws only a bottom underline; focus adds a 2-pixel line in ndBRColor2
                ' one row above the bottom edge.
                Using p As New Pen(ndBRColor1)
                    m_Graphics.DrawLine(p, 0, Me.ClientRectangle.Height - 1, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height - 1)
                End Using
                If Focused AndAlso Not Me.DesignMode Then
                    Using p As New Pen(ndBRColor2, 2)
                        m_Graphics.DrawLine(p, 0, Me.ClientRectangle.Height - 2, Me.ClientRectangle.Width, Me.ClientRectangle.Height - 2)
                    End Using
                End If
        End Select
    End Sub

#End Region
End Class
