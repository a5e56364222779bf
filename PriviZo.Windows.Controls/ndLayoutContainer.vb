' A user control built from two table layouts: a tool strip with four buttons and a left status
' label, a left column whose width is dragged with a splitter, an info row that slides open to 135
' pixels or closed to 0, and a status bar whose right part is shown by a row height of 23 or 0.
' Every button visibility setter calls LayoutButtons, which packs the visible buttons from the
' left and sets m_MinWidth, the floor the splitter drag clamps to. m_InfoPanelVisible is the
' shared record of the info row's state; SetInfoPanelVisible writes it, and the Resize handler and
' Button3's toggle read it. The constructor must run InitializeComponent before InitControls,
' because InitControls touches the designer-created layouts and buttons.
Imports PriviZo.SDK.Utility
Imports System.Windows.Forms

''' <summary>
''' ndLayoutContainer
''' </summary>
<System.ComponentModel.Designer(GetType(ndLayoutContainerDesigner))> _
Public Class ndLayoutContainer

    ''' <summary>
    ''' Grab point inside the splitter, in splitter coordinates, saved on left mouse down and used
    ''' as the origin of every drag offset.
    ''' </summary>
    Private m_MousePoint As Point
    Private m_MouseDown As Boolean
    ''' <summary>
    ''' Lowest width the left column may be dragged to: the packed button widths plus 20.
    ''' LayoutButtons sets it, and InitControls runs LayoutButtons through the Button3 setter.
    ''' </summary>
    Private m_MinWidth As Integer
    Private m_InfoPanelVisible As Boolean
    ''' <summary>
    ''' Title drawn by Panel3_Paint; it stays Nothing until ndInfoTitle is set.
    ''' </summary>
    Private m_InfoText As String

    Public Delegate Sub Button1_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Button 1, 2 and 4 clicks are forwarded with the inner button as sender, not this container.
    ''' </summary>
    Public Event Button1_Click As Button1_ClickEventHandler
    Public Delegate Sub Button2_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Button2_Click As Button2_ClickEventHandler
    Public Delegate Sub Button3_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Button3_Click As Button3_ClickEventHandler
    Public Delegate Sub Button4_ClickEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Button4_Click As Button4_ClickEventHandler
    Public Delegate Sub InfoPanelVisibleChangedEventHandler(ByVal sender As Object, ByVal e As InfoPanel_VisibleChanged_EventArgs)
    ''' <summary>
    ''' Raised only by the InfoPanelVisible setter, after the slide has finished; toggling through
    ''' Button3 does not raise it.
    ''' </summary>
    Public Event InfoPanelVisibleChanged As InfoPanelVisibleChangedEventHandler

    Public Sub New()
        InitializeComponent()
        InitControls()
    End Sub

    '----------------------------------------------
    '初始化状态
    '----------------------------------------------
    Private Sub InitControls()
        ' Row 1 is set to its open height here, and m_InfoPanelVisible follows it.
        TableLayoutPanel1.RowStyles(1).SizeType = SizeType.Absolute
        TableLayoutPanel1.RowStyles(1).Height = 135
        m_InfoPanelVisible = True
        ' Hiding the toggle button goes through its setter, so LayoutButtons runs here and
        ' m_MinWidth gets its first value.
        Button3 = False
        ' Collapses the right status row to height 0.
        ndStatusRightVisible = False
        Me.Spliter.Cursor = Cursors.VSplit
    End Sub
#Region " ButtonPanel "


    '----------------------------------------------
    '按钮1（最左边）
    '----------------------------------------------
    Public Property Button1() As Boolean
        Get
            Return Me.ndButton1.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.ndButton1.Visible = Value
            ' Re-packing is needed because a hidden button takes no width, so the buttons after it
            ' and the status label shift left.
            LayoutButtons()
        End Set
    End Property

    '----------------------------------------------
    '按钮2
    '----------------------------------------------
    Public Property Button2() As Boolean
        Get
            Return Me.ndButton2.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.ndButton2.Visible = Value
            LayoutButtons()
        End Set
    End Property

    '----------------------------------------------
    '按钮3
    '----------------------------------------------
    Public Property Button3() As Boolean
        Get
            Return Me.ndButton3.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.ndButton3.Visible = Value
            LayoutButtons()
        End Set
    End Property

    '----------------------------------------------
    '按钮4(最右边)
    '----------------------------------------------
    Public Property Button4() As Boolean
        Get
            Return Me.ndButton4.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.ndButton4.Visible = Value
            LayoutButtons()
        End Set
    End Property

    '----------------------------------------------
    '按钮1是否Enabled
    '----------------------------------------------
    Public Property Button1Enabled() As Boolean
        Get
            Return Me.ndButton1.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.ndButton1.Enabled = Value
        End Set
    End Property

    '----------------------------------------------
    '按钮2是否Enabled
    '----------------------------------------------
    Public Property Button2Enabled() As Boolean
        Get
            Return Me.ndButton2.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.ndButton2.Enabled = Value
        End Set
    End Property

    '----------------------------------------------
    '按钮3是否Enabled
    '----------------------------------------------
    Public Property Button3Enabled() As Boolean
        Get
            Return Me.ndButton3.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.ndButton3.Enabled = Value
        End Set
    End Property

    '----------------------------------------------
    '按钮4是否Enabled
    '----------------------------------------------
    Public Property Button4Enabled() As Boolean
        Get
            Return Me.ndButton4.Enabled
        End Get
        Set(ByVal Value As Boolean)
            Me.ndButton4.Enabled = Value
        End Set
    End Property

    '----------------------------------------------
    '按钮全部
    '----------------------------------------------
    Public WriteOnly Property ButtonPanelEnabled() As Boolean
        Set(ByVal Value As Boolean)
            Button1Enabled = Value
            Button2Enabled = Value
            Button3Enabled = Value
            Button4Enabled = Value
        End Set
    End Property

    '----------------------------------------------
    '信息标题
    '----------------------------------------------
    Public Property ndInfoTitle() As String
        Get
            Return m_InfoText
        End Get
        Set(ByVal Value As String)
            m_InfoText = Value
            ' Invalidate only queues the repaint; DoEvents then pumps pending messages, so the new
            ' title is drawn before the setter returns.
            ndPanel3.Invalidate()
            Application.DoEvents()
        End Set
    End Property


#End Region

#Region " StatusBar "

    Public Property ndStatusLeft() As String
        Get
            Return Me.lbl_Status_Left.Text
        End Get
        Set(ByVal Value As String)
            Me.lbl_Status_Left.Text = Value
        End Set
    End Property

    Public Property ndStatusRight() As String
        Get
            Return Me.lbl_Status_Right.Text
        End Get
        Set(ByVal Value As String)
            Me.lbl_Status_Right.Text = Value
        End Set
    End Property

    Public Property ndStatusRightIcon() As Image
        Get
            Return Me.lbl_Status_Right.ndIconImage
        End Get
        Set(ByVal Value As Image)
            Me.lbl_Status_Right.ndIconImage = Value
        End Set
    End Property

    Public Property ndStatusRightVisible() As Boolean
        Get
            ' Visibility is read back from the row height rather than from a field, so any
            ' positive height counts as shown.
            Return Me.TableLayoutPanel2.RowStyles(1).Height > 0
        End Get
        Set(ByVal Value As Boolean)
            Me.TableLayoutPanel2.RowStyles(1).SizeType = SizeType.Absolute
            If Value = True Then
                Me.TableLayoutPanel2.RowStyles(1).Height = 23
            Else
                Me.TableLayoutPanel2.RowStyles(1).Height = 0
            End If
        End Set
    End Property

#End Region

#Region " Panel "

    <System.ComponentModel.Localizable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Panel1() As ndLayoutPanel
        Get
            Return ndPanel1
        End Get
    End Property

    Public Property Panel1Width() As Integer
        Get
            ' The column width is a Single and is converted to Integer on return.
            Return Me.TableLayoutPanel1.ColumnStyles(0).Width
        End Get
        Set(ByVal Value As Integer)
            Me.TableLayoutPanel1.ColumnStyles(0).Width = Value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), System.ComponentModel.Localizable(False)> _
    Public ReadOnly Property Panel2() As ndLayoutPanel
        Get
            Return ndPanel2
        End Get
    End Property

    <System.ComponentModel.Localizable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Panel3() As ndLayoutPanel
        Get
            Return Me.ndPanel3
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content), System.ComponentModel.Localizable(False)> _
    Public ReadOnly Property PanelStatus() As ndLayoutPanel
        Get
            Return pnlStatus
        End Get
    End Property

#End Region

#Region " InfoPanel Manage "

    Public Property InfoPanelVisible() As Boolean
        Get
            Return m_InfoPanelVisible
        End Get
        Set(ByVal Value As Boolean)
            SetInfoPanelVisible(Value)
            ' The event fires after SetInfoPanelVisible has finished, so handlers see the final
            ' height of 135 or 0.
            RaiseEvent InfoPanelVisibleChanged(Me, New InfoPanel_VisibleChanged_EventArgs(Value))
        End Set
    End Property

#End Region

#Region " Resize InfoPanel "

    Private Sub Spliter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Spliter.MouseMove
        If m_MouseDown Then
            If e.Button = MouseButtons.Left Then
                ' e.X is relative to the splitter, which moves with the column, so subtracting the
                ' grab point gives the step since the last move. Example: grabbed at X 3, event at
                ' X 10, column 200 gives offset 7 and new width 207.
                Dim offset As Integer = e.X - m_MousePoint.X
                Dim newwidth As Integer = TableLayoutPanel1.ColumnStyles(0).Width + offset
                ' The width is clamped to [m_MinWidth, client width] so the buttons stay uncovered
                ' and the column cannot grow past the layout.
                If newwidth < m_MinWidth Then
                    newwidth = m_MinWidth
                ElseIf newwidth >= TableLayoutPanel1.ClientRectangle.Width Then
                    newwidth = TableLayoutPanel1.ClientRectangle.Width
                End If
                TableLayoutPanel1.ColumnStyles(0).Width = newwidth
            End If
        End If
    End Sub

    Private Sub Spliter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Spliter.MouseDown
        ' The grab point inside the splitter is kept for the whole drag.
        If e.Button = MouseButtons.Left Then
            m_MousePoint = e.Location
            m_MouseDown = True
        End If
    End Sub

    Private Sub Spliter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Spliter.MouseUp
        ' Releasing the left button ends the drag; moves after that are ignored by the m_MouseDown
        ' check.
        If e.Button = MouseButtons.Left Then m_MouseDown = False
    End Sub

#End Region

#Region "按钮事件"

    Private Sub ndButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ndButton1.Click
        RaiseEvent Button1_Click(sender, e)
    End Sub

    Private Sub ndButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ndButton2.Click
        RaiseEvent Button2_Click(sender, e)
    End Sub

    Private Sub ndButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ndButton3.Click
        ' The toggle flips the state without going through InfoPanelVisible, so listeners get
        ' Button3_Click but not InfoPanelVisibleChanged.
        SetInfoPanelVisible(Not InfoPanelVisible)
        RaiseEvent Button3_Click(sender, e)
    End Sub

    Private Sub ndButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ndButton4.Click
        RaiseEvent Button4_Click(sender, e)
    End Sub

#End Region

#Region "信息面板"


    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ndPanel3.Paint
        Dim g As Graphics = e.Graphics
        Using br As New SolidBrush(Panel1.BackColor)
            ' Two bands of Panel1's back colour, 0 to 30 and 105 to 135, fill the top and bottom
            ' of the 135-pixel open info height.
            g.FillRectangle(br, 0, 0, ndPanel3.ClientRectangle.Width, 30)
            g.FillRectangle(br, 0, 105, ndPanel3.ClientRectangle.Width, 30)
        End Using
        '阴影
        GraphicSupport.WriteText(g, m_InfoText, ndPanel3.Font, True, ContentAlignment.MiddleCenter, Color.FromArgb(255, 255, 255), 0, 1, ndPanel3.ClientRectangle.Width, 31)
        ' The white pass at y 1 was drawn first, so this grey pass at y 0 lands over it and leaves
        ' a one-pixel white edge below the text.
        GraphicSupport.WriteText(g, m_InfoText, ndPanel3.Font, True, ContentAlignment.MiddleCenter, Color.FromArgb(120, 128, 141), 0, 0, ndPanel3.ClientRectangle.Width, 30)
    End Sub

    Private Sub ndLayoutContainer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' While the info row is open, a resize re-forces it to an absolute 135 pixels. When it is
        ' closed, the row is left as it is.
        If m_InfoPanelVisible = True Then
            If TableLayoutPanel1.RowStyles(1).Height <> 135 Then
                TableLayoutPanel1.RowStyles(1).SizeType = SizeType.Absolute
                TableLayoutPanel1.RowStyles(1).Height = 135
            End If
        End If
    End Sub
#End Region

#Region "内部过程"
    Private Sub LayoutButtons()
        ' Each visible button takes its width minus one, so neighbours overlap by one pixel; a
        ' hidden one takes 0. IIf evaluates both branches and returns Object, which is converted
        ' to Integer here.
        Dim b1 As Integer = IIf(ndButton1.Visible = True, ndButton1.Width - 1, 0)
        Dim b2 As Integer = IIf(ndButton2.Visible = True, ndButton2.Width - 1, 0)
        Dim b3 As Integer = IIf(ndButton3.Visible = True, ndButton3.Width - 1, 0)
        Dim b4 As Integer = IIf(ndButton4.Visible = True, ndButton4.Width - 1, 0)
        ' Example with 30-pixel buttons and only button 3 hidden: b values 29, 29, 0, 29 put the
        ' buttons at x 0, 29, 58, 58, the label at 90, and m_MinWidth at 107.
        ndButton1.Location = New Point(0, 1)
        ndButton2.Location = New Point(b1, 1)
        ndButton3.Location = New Point(b1 + b2, 1)
        ndButton4.Location = New Point(b1 + b2 + b3, 1)
        lbl_Status_Left.Location = New Point(b1 + b2 + b3 + b4 + 3, 1)
        ' The label stretches from its new left edge to 3 pixels before the splitter, at the full
        ' tool-panel height.
        lbl_Status_Left.Size = New Size(Spliter.Left - lbl_Status_Left.Left - 3, Me.pnlTools.ClientRectangle.Height)
        m_MinWidth = b1 + b2 + b3 + b4 + 20
    End Sub

    Private Sub SetInfoPanelVisible(ByVal value As Boolean)
        Dim Current As Integer
        ' Closing counts down from this starting height in a local copy, so each step sets the row
        ' from Current instead of reading the row back.
        Current = TableLayoutPanel1.RowStyles(1).Height

        If value = True Then
            ' Button3's images are swapped to the set that matches the new state before the row
            ' starts to move.
            ndButton3.ndImageMouseDown = My.Resources.button_hide_d
            ndButton3.ndImageMouseHover = My.Resources.button_hide
            ndButton3.ndImageMouseLeave = My.Resources.button_hide
            TableLayoutPanel1.RowStyles(1).SizeType = SizeType.Absolute
            ' Opening grows the row from its current height by 8 per step until it passes 135,
            ' then snaps it to 135. From 0 this takes 17 steps (0 to 136). If the height is
            ' already above 135, the loop is skipped.
            Do Until TableLayoutPanel1.RowStyles(1).Height > 135
                TableLayoutPanel1.RowStyles(1).Height += 8
                ' DoEvents repaints each step, and the 10 ms sleep paces the slide. Pending input
                ' is also processed during the loop, so other handlers can run mid-slide.
                Application.DoEvents()
                System.Threading.Thread.Sleep(10)
            Loop
            TableLayoutPanel1.RowStyles(1).Height = 135
            m_InfoPanelVisible = True
        Else
            ndButton3.ndImageMouseDown = My.Resources.button_show_d
            ndButton3.ndImageMouseHover = My.Resources.button_show
            ndButton3.ndImageMouseLeave = My.Resources.button_show
            TableLayoutPanel1.RowStyles(1).SizeType = SizeType.Absolute
            ' Closing steps down by 8 and clamps at 0, so the loop ends on an exact 0. From 135
            ' this takes 17 steps (127 down to 7, then 0).
            Do Until TableLayoutPanel1.RowStyles(1).Height <= 0
                Current -= 8
                If Current < 0 Then Current = 0
                TableLayoutPanel1.RowStyles(1).Height = Current
                Application.DoEvents()
                System.Threading.Thread.Sleep(10)
            Loop
            TableLayoutPanel1.RowStyles(1).Height = 0
            m_InfoPanelVisible = False
        End If
    End Sub
#End Region

#Region "界面大小调整"

    Private Sub ndPanel2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ndPanel2.Resize
        ' Children hosted in the designer are not moved or resized.
        If Me.DesignMode Then Return

        ' Each Panel or Form child is pinned to the origin and sized to ndPanel2's client area;
        ' other controls keep their own bounds. Because ctrl is an Object, these calls are
        ' late-bound.
        For Each ctrl As Object In ndPanel2.Controls
            If TypeOf ctrl Is Panel OrElse TypeOf ctrl Is Form Then
                ctrl.Location = New Point(0, 0)
                ctrl.Size = ndPanel2.ClientRectangle.Size
            End If
        Next

    End Sub

#End Region
End Class
