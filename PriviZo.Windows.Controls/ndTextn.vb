' Numeric entry box built on ndTextBase. It filters keystrokes to digits, one decimal point and a
' leading minus. It checks the whole text after every change and rolls back any change that breaks
' the length or character rules. The rounded value is kept in m_TextBind and is re-derived from
' Text on each TextChanged, while setting ndTextBind writes formatted text back, which raises
' TextChanged in turn. Commas are stripped when the box gets focus and the text is reformatted
' when it loses focus; KeyDown and MouseDown record the caret so that a rejected edit can restore
' it.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports PriviZo.Windows.Controls.Utility

Public Class ndTextn
    Inherits ndTextBase


    ''' <summary>
    ''' Numeric value behind the text, kept in step by TextChanged and the ndTextBind setter.
    ''' </summary>
    Private m_TextBind As Double = 0
    Private m_CommaFg As Boolean = False
    ''' <summary>
    ''' Decimal count with the show-zero flag folded in: 100 is added while ndShowZore is on, so the
    ''' setter keeps it within 0 to 10 or 100 to 110.
    ''' </summary>
    Private m_DecCount As Integer = 0
    Private m_SelMark As Boolean = True
    ''' <summary>
    ''' Character limit, checked before a key is accepted and again after each change, where commas
    ''' are not counted.
    ''' </summary>
    Private m_MaxLength As Integer = 15
    Private m_ReadOnly As ReadOnlyType = ReadOnlyType.Normal
    Private m_AutoTab As AutoTabType = AutoTabType.EnterUpDown
    ''' <summary>
    ''' Caret position from the last KeyDown or MouseDown, put back when TextChanged undoes a
    ''' rejected edit.
    ''' </summary>
    Private m_OriginalStart As Integer = 0

    Private m_ShowZero As Boolean = True
    Private m_Minus As Boolean = True
    Private m_KeysFunType As NotKeyInCodeEnum = NotKeyInCodeEnum.None
    Private m_RoundMode As RoundModeEnum = RoundModeEnum.None
    <Description("当数值为0时，是否要显示。"), _
    Category("PriviZo 属性"), _
    DefaultValue(True)> _
    Public Overloads Property ndShowZore() As Boolean
        Get
            Return m_ShowZero
        End Get
        Set(ByVal Value As Boolean)
            m_ShowZero = Value
            ' m_ShowZero is set first, so the ndDecimalCount setter sees the new flag. The guards
            ' stop the 100 offset being added or removed twice: count 2 with the flag turned on
            ' becomes 102, and turning it off again gives 2.
            If Value = True Then
                ndDecimalCount += IIf(ndDecimalCount >= 100, 0, 100)
            Else
                ndDecimalCount -= IIf(ndDecimalCount < 100, 0, 100)
            End If
        End Set
    End Property
    <Description("该数值是否可以输入负数。"), _
    Category("PriviZo 属性"), _
    DefaultValue(True)> _
    Public Overloads Property ndMinus() As Boolean
        Get
            Return m_Minus
        End Get
        Set(ByVal Value As Boolean)
            m_Minus = Value
        End Set
    End Property
    <Description("设定与取得进位方式。"), _
    Category("PriviZo 属性"), _
    DefaultValue(GetType(RoundModeEnum), "None")> _
    Public Overloads Property ndRoundMode() As RoundModeEnum
        Get
            Return m_RoundMode
        End Get
        Set(ByVal Value As RoundModeEnum)
            m_RoundMode = Value
        End Set
    End Property
    <Category("PriviZo 属性"), _
    Description("不可以输入的字符"), DefaultValue(GetType(NotKeyInCodeEnum), "None")> _
    Public Overloads Property ndKeysFunType() As NotKeyInCodeEnum
        Get
            Return m_KeysFunType
        End Get
        Set(ByVal Value As NotKeyInCodeEnum)
            m_KeysFunType = Value
        End Set
    End Property
    Public Overloads Property ndReadOnly() As ReadOnlyType
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal Value As ReadOnlyType)
            m_ReadOnly = Value
            ' Normal makes the box editable and enabled. ReadOnly keeps it enabled, so it can take
            ' focus but not edits. Any other value disables it. Both locked modes share the grey
            ' look.
            Select Case Value
                Case ReadOnlyType.Normal
                    BackColor = Color.White
                    ForeColor = Color.Blue
                    If [ReadOnly] Then
                        [ReadOnly] = False
                    End If
                    If Enabled = False Then Enabled = True
                Case ReadOnlyType.ReadOnly
                    BackColor = Color.Gainsboro
                    ForeColor = Color.Black
                    [ReadOnly] = True
                    Enabled = True
                Case Else
                    BackColor = Color.Gainsboro
                    ForeColor = Color.Black
                    Enabled = False
            End Select
        End Set
    End Property
    <Description("千位符号。"), _
    DefaultValue(False), _
    Category("PriviZo 属性")> _
    Public Overloads Property ndCommaFg() As Boolean
        Get
            Return m_CommaFg
        End Get
        Set(ByVal Value As Boolean)
            m_CommaFg = Value
        End Set
    End Property
    <Description("小数位数。"), _
    DefaultValue(2), _
    Category("PriviZo 属性")> _
    Public Overloads Property ndDecimalCount() As Integer
        Get
            Return m_DecCount
        End Get
        Set(ByVal value As Integer)
            ' 小数点位数
            If value < 0 Then
                value = 0
            End If
            If m_ShowZero = True And value < 100 Then value += 100
            If value > 110 Then
                value = 110
            ElseIf value < 100 And value > 10 Then
                value = 10
            End If

            m_DecCount = value
        End Set
    End Property
    <Description("取得焦点时是否选取全部内容"), _
    Category("PriviZo 属性")> _
    Public Overloads Property ndSelMark() As Boolean
        Get
            Return m_SelMark
        End Get
        Set(ByVal Value As Boolean)
            m_SelMark = Value
        End Set
    End Property


    Public Overloads Property ndAutoTab() As AutoTabType
        Get
            Return m_AutoTab
        End Get
        Set(ByVal Value As AutoTabType)
            m_AutoTab = Value
        End Set
    End Property
    Public Overloads Property ndMaxLength() As Integer
        Get
            Return m_MaxLength
        End Get
        Set(ByVal Value As Integer)
            m_MaxLength = Value
        End Set
    End Property
    Public Overloads Property ndTextBind() As Object
        Get
            Return m_TextBind
        End Get
        Set(ByVal Value As Object)
            ' Non-numeric input, Nothing included, stores 0. The text is then rewritten from the
            ' rounded value, which raises TextChanged and recomputes m_TextBind from that text.
            Dim test As New LyNumeric
            If IsNumeric(Value) Then
                m_TextBind = CDbl(Value)
            Else
                m_TextBind = 0
            End If
            Me.Text = LyNumeric.NumtoStr(LyNumeric.LyRound(m_TextBind, m_DecCount, m_RoundMode), m_DecCount, m_CommaFg, True)
        End Set
    End Property
    Private Sub nText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        '判断
        Dim asci As Integer = Asc(e.KeyChar)
        '判断是否可以输入特殊字符
        Select Case m_KeysFunType
            Case NotKeyInCodeEnum.DotNot
                If asci = 46 Then
                    e.Handled = True
                    Exit Sub
                End If
        End Select

        ' Accepted keys are digits, backspace, a minus only with the caret at position 0, and a
        ' decimal point only while the text has none; anything else is swallowed. ndMinus is not
        ' consulted here; chk_text enforces it after the change.
        If asci >= 48 And asci <= 57 Then   'Number

        ElseIf asci = 8 Then                '8==BackSpace

        ElseIf asci = 45 Then
            If Me.SelectionStart <> 0 Then
                e.Handled = True
                Exit Sub
            End If
        ElseIf asci = 46 And Me.Text.IndexOf(".") < 0 Then '.

        Else
            e.Handled = True
            Exit Sub
        End If
        ' Length the text would have once the selection is replaced by the new character: with 15
        ' characters and 3 selected, 15 - 3 + 1 = 13, which the default limit of 15 allows.
        If Asc(e.KeyChar) <> 8 Then
            Dim out As Integer = Len(Me.Text) - Len(Me.SelectedText) + 1
            If out > m_MaxLength Then
                e.Handled = True
                Beep()
            End If
        End If

    End Sub

    Private Sub nText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
        Dim test As New LyNumeric
        ' Covers text that does not come through KeyPress, such as pasted text. Text that is too
        ' long (commas ignored) or has invalid characters rolls back to the previous text and
        ' caret.
        If Len(Me.Text.Replace(",", "")) > m_MaxLength Then
            Me.Undo()
            Me.SelectionStart = m_OriginalStart
        ElseIf Me.chk_text(Me.Text) = False Then
            Me.Undo()
            Me.SelectionStart = m_OriginalStart
        End If

        ' The value is taken from whatever text stands after any rollback. ClearUndo leaves only
        ' the latest change undoable, so the next rollback reverts exactly one edit.
        m_TextBind = LyNumeric.LyRound(LyNumeric.StrtoNum(Me.Text, Me.m_DecCount, True), m_DecCount, m_RoundMode)
        ClearUndo()
    End Sub

    Private Sub nText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        '根据判断进行设置
        Dim test As New LyNumeric
        ' Commas are removed for editing. ndSelMark chooses between selecting everything and
        ' placing the caret at the end.
        Me.Text = LyNumeric.DelComma(Me.Text)
        If Me.m_SelMark Then
            Me.SelectionStart = 0
            Me.SelectionLength = Len(Me.Text)
        Else
            Me.SelectionStart = Len(Me.Text)
            Me.SelectionLength = Len(Me.Text)
        End If
    End Sub

    Private Sub nText_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        Dim test As New LyNumeric
        ' The text is parsed back to a number and reformatted with the current decimals, rounding
        ' mode and separator setting.
        Dim value As Double = LyNumeric.StrtoNum(Me.Text, Me.m_DecCount, True)
        Dim formatted As String = LyNumeric.NumtoStr(LyNumeric.LyRound(value, m_DecCount, m_RoundMode), m_DecCount, m_CommaFg, True)
        ' Leading zeros typed before the number are kept, so "0012" gives "0012.00"; a zero that
        ' the formatted value has itself, as in "0.50", is not added again.
        Me.Text = "".PadRight(Math.Max(0, (Me.Text.Length - Me.Text.TrimStart("0"c).Length) - (formatted.Length - formatted.TrimStart("0"c).Length)), "0"c) + formatted
    End Sub

    Private Sub nText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' The caret is saved before the key takes effect, so TextChanged can restore it on
        ' rollback.
        m_OriginalStart = Me.SelectionStart
        With e
            ' Only unmodified Enter, Up and Down move focus, each tested against its bit in
            ' m_AutoTab. Up sends Shift+Tab to move backwards.
            If Not .Alt And Not .Control And Not .Shift Then
                Select Case .KeyCode
                    Case Keys.Enter     'Enter
                        If m_AutoTab And AutoTabType.Enter Then
                            SendKeys.Send("{TAB}")
                        End If
                    Case Keys.Up        'Up
                        If m_AutoTab And AutoTabType.Up Then
                            SendKeys.Send("+{TAB}")
                        End If
                    Case Keys.Down      'Down
                        If m_AutoTab And AutoTabType.Down Then
                            SendKeys.Send("{TAB}")
                        End If
                End Select
            End If
        End With
    End Sub
    Private Sub nText_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        m_OriginalStart = Me.SelectionStart
    End Sub
    ''' <summary>
    ''' Returns False at the first character that is not a digit, not a minus at index 0 while
    ''' ndMinus is on, and not the first decimal point; an empty string passes. For example, "-1.5."
    ''' stops at index 4, the second point, so i stays below the length and the result is False.
    ''' </summary>
    Private Function chk_text(ByVal strS As String) As Boolean      '資料檢查
        Dim asci As Integer
        Dim i As Integer
        Dim ret As Boolean = True
        If strS <> "" Then
            For i = 0 To Len(strS) - 1
                asci = Asc(strS.Substring(i, 1))
                If (asci < 48 OrElse asci > 57) AndAlso (asci <> 45 OrElse i <> 0 OrElse m_Minus = False) AndAlso Not (asci = 46 AndAlso strS.Substring(0, i).IndexOf("."c) = -1) Then
                    Exit For
                End If
            Next
            If i <= Len(strS) - 1 Then
                ret = False
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Extra characters that KeyPress refuses.
    ''' </summary>
    Public Enum NotKeyInCodeEnum
        None
        DotNot '不能输入小数点
    End Enum
    Public Enum RoundModeEnum
        None
        Round
        Round_Ceiling
        Round_Floor
    End Enum
    Public Enum ReadOnlyType
        Normal
        [ReadOnly]
        Disabled
    End Enum
    ''' <summary>
    ''' Bit flags tested with And in KeyDown. The combined members are sums of the single keys, e.g.
    ''' EnterDown = Enter 1 + Down 4 = 5.
    ''' </summary>
    Public Enum AutoTabType
        Enter = &H1
        Up = &H2
        Down = &H4
        EnterUp = &H3
        EnterDown = &H5
        UpDown = &H6
        EnterUpDown = &H7
    End Enum


End Class
