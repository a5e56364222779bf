''' <summary>
''' Extends a text-box control with a combined read-only mode that also sets its colours, select-all
''' on focus, and Enter, Up and Down keys that move focus by sending Tab or Shift+Tab. It also
''' enforces a character limit and keeps a right-trimmed copy of the text. The AutoTabType flags in
''' m_AutoTab decide which keys KeyDown turns into focus moves, and KeyPress also checks the Enter
''' flag. ndMaxLength is enforced twice: KeyPress drops keystrokes typed at the limit, and
''' TextChanged cuts off anything that still gets past it. m_TextBind is written by the ndTextBind
''' setter and by TextChanged, so it follows what the user types.
''' </summary>
Public Class ndTextc : Inherits ndTextBase

    Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Mirrors Text without trailing spaces. TextChanged updates it only while the text is within
    ''' the limit.
    ''' </summary>
    Private m_TextBind As String = ""
    Private m_SelMark As Boolean = True
    Private m_ReadOnly As ndTextc.ReadOnlyType = ndTextc.ReadOnlyType.Normal
    Private m_AutoTab As ndTextc.AutoTabType = ndTextc.AutoTabType.EnterUpDown
    ''' <summary>
    ''' A value of 0 turns the length limit off in both KeyPress and TextChanged.
    ''' </summary>
    Private m_MaxLength As Integer = 256

    ''' <summary>
    ''' NotReadOnly and NoReadOnly share the value 0 with Normal, so they select the Normal case in
    ''' the ndReadOnly setter.
    ''' </summary>
    Enum ReadOnlyType
        Normal = 0
        [ReadOnly] = 1
        Disabled = 2
        NotReadOnly = Normal
        NoReadOnly = Normal
        ' 008's composer sets it on the box the message is typed in, which stays white, blue and enabled.
        FullReadOnly = Normal
    End Enum

    Public Property ndReadOnly() As ndTextc.ReadOnlyType
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal Value As ndTextc.ReadOnlyType)
            m_ReadOnly = Value
            ' ReadOnly keeps the box enabled, so it can still take focus and have its text
            ' selected. Disabled, and any value other than 0 or 1, disables the box without
            ' clearing an earlier ReadOnly flag.
            Select Case Value
                Case ndTextc.ReadOnlyType.Normal
                    Me.BackColor = Color.White
                    Me.ForeColor = Color.Blue
                    If Me.ReadOnly = True Then Me.ReadOnly = False
                    If Me.Enabled = False Then Me.Enabled = True
                Case ndTextc.ReadOnlyType.ReadOnly
                    Me.BackColor = Color.Gainsboro
                    Me.ForeColor = Color.Black
                    Me.ReadOnly = True
                    Me.Enabled = True
                Case Else
                    Me.BackColor = Color.Gainsboro
                    Me.ForeColor = Color.Black
                    Me.Enabled = False
            End Select
        End Set
    End Property

    <System.ComponentModel.Category("PriviZo 属性") _
     , System.ComponentModel.Description("取得焦点时是否选取全部内容")> _
    Public Property ndSelMark() As Boolean
        Get
            Return m_SelMark
        End Get
        Set(ByVal Value As Boolean)
            m_SelMark = Value
        End Set
    End Property

    Public Property ndAutoTab() As ndTextc.AutoTabType
        Get
            Return m_AutoTab
        End Get
        Set(ByVal Value As ndTextc.AutoTabType)
            m_AutoTab = Value
        End Set
    End Property

    Public Property ndMaxLength() As Integer
        Get
            Return m_MaxLength
        End Get
        Set(ByVal Value As Integer)
            m_MaxLength = Value
        End Set
    End Property

    ''' <summary>
    ''' These are bit flags, so combinations are Or-ed values. For example, EnterDown = 1 Or 4 = 5,
    ''' and KeyDown tests each key with And.
    ''' </summary>
    Enum AutoTabType
        Enter = 1
        Up = 2
        Down = 4
        EnterUp = Enter Or Up
        EnterDown = Enter Or Down
        UpDown = Up Or Down
        EnterUpDown = Enter Or Up Or Down
        ndAutoTab_None = 0
        All = EnterUpDown
        ndAutoMixed = EnterUpDown
    End Enum

    Public Property ndTextBind() As String
        Get
            Return m_TextBind
        End Get
        Set(ByVal Value As String)
            m_TextBind = RTrim(Value)
            ' Assigning Text raises TextChanged, which stores the same trimmed value again.
            Me.Text = m_TextBind
        End Set
    End Property

    Private Sub ndTextc_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Saved before any change because the multiline branch restores it.
        Dim m_nCurPos As Integer = Me.SelectionStart
        If m_SelMark Then
            MyBase.Select(False, Me.Text.Length <> 0)
        ElseIf Multiline = False Then
            ' In a single-line box, focus puts the caret after the last character.
            Me.SelectionStart = Me.Text.Length
            Me.SelectionLength = Me.Text.Length
        Else
            ' The caret is clamped to the current length. For example, a saved position 12 in an
            ' 8-character text becomes 8.
            Me.SelectionStart = CInt(IIf(m_nCurPos > Me.TextLength, Me.TextLength, m_nCurPos))
        End If
    End Sub


    Private Sub ndTextc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Only unmodified keys are handled, so Shift+Enter or Ctrl+Up keep their normal behaviour.
        If Not e.Alt AndAlso Not e.Control AndAlso Not e.Shift Then
            Select Case e.KeyCode
                Case Keys.Enter
                    If m_AutoTab And ndTextc.AutoTabType.Enter Then
                        ' Enter moves focus only in single-line boxes, so multiline boxes keep
                        ' Enter for new lines.
                        If Multiline = False Then System.Windows.Forms.SendKeys.Send("{TAB}")
                    End If
                Case Keys.Up
                    If m_AutoTab And ndTextc.AutoTabType.Up Then
                        ' Up moves focus backward only when the caret is on the first line.
                        If GetLineIndex = 1 Then
                            System.Windows.Forms.SendKeys.Send("+{TAB}")
                        End If
                    End If
                Case Keys.Down
                    If m_AutoTab And ndTextc.AutoTabType.Down Then
                        If GetLineIndex = Me.Lines.Length OrElse Me.Lines.Length = 0 Then
                            System.Windows.Forms.SendKeys.Send("{TAB}")
                        End If
                    End If
            End Select
        End If
    End Sub

    Private Sub ndTextc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim bytChr As Integer = Asc(e.KeyChar)
        ' AndAlso binds tighter than OrElse, so the test reads: (a limit is set, the text is at or
        ' over it, and the key is not Backspace) OrElse (the key is Enter and Enter is a focus
        ' key).
        If ndMaxLength <> 0 AndAlso (ndMaxLength <= Len(Me.Text) AndAlso bytChr <> System.Windows.Forms.Keys.Back) OrElse (bytChr = System.Windows.Forms.Keys.Enter AndAlso (m_AutoTab And ndTextc.AutoTabType.Enter) <> 0) Then
            ' The key is dropped only when the caret sits exactly at the limit. For example, with
            ' limit 5 and text "abcde", typing at position 5 is blocked. Typing at position 2 gets
            ' through and TextChanged trims the text back to 5.
            If Len(Me.Text.Substring(0, Me.SelectionStart)) = ndMaxLength Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub ndTextc_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ' Reassigning Text raises TextChanged, which also refreshes m_TextBind.
        Me.Text = RTrim(Me.Text)
    End Sub

    Private Sub ndTextc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
        If ndMaxLength <> 0 AndAlso ndMaxLength < Len(Me.Text) Then
            Dim intIndex As Integer = Me.SelectionStart
            ' Mid$ is 1-based, so this keeps the first ndMaxLength characters. Setting Text
            ' re-enters this handler, now within the limit, and the Else branch then updates
            ' m_TextBind.
            Me.Text = Mid$(Me.Text, 1, ndMaxLength)
            Me.SelectionStart = intIndex
        Else
            m_TextBind = RTrim(Me.Text)
        End If
    End Sub

    Private Function GetLineIndex() As Integer
        Dim intLineIndex As Integer

        ' GetLineFromCharIndex is zero-based. Adding 1 makes it comparable to Lines.Length in
        ' KeyDown.
        intLineIndex = MyBase.GetLineFromCharIndex(Me.SelectionStart) + 1
        Return intLineIndex

    End Function

End Class
