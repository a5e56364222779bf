Imports PriviZo.Windows.Controls
Imports PriviZo.Windows.Controls.Utility

Public Class TextTests
    ''' <summary>
    ''' Sends key to the KeyPress handler of the box's m_TextBox and returns e.Handled. In WinForms
    ''' a handled KeyPress is not typed, so True means the box refused the key.
    ''' </summary>
    Private Shared Function Typed(ByVal box As ndTextBase, ByVal key As Char) As Boolean
        Dim e As New KeyPressEventArgs(key)
        Raise(Member(box, "m_TextBox"), "OnKeyPress", e)
        Return e.Handled
    End Function

    ''' <summary>
    ''' The focus loss of m_TextBox is what triggers the trimming and number formatting that the
    ''' tests below check.
    ''' </summary>
    Private Shared Sub Leave(ByVal box As ndTextBase)
        Raise(Member(box, "m_TextBox"), "OnLostFocus", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub CharacterBoxCutsToItsLengthTrimsOnLeaveAndLocksWhenReadOnly()
        Using box As New ndTextc()
            ' With a limit of 5, a 7-character value set through Text is cut to its first five
            ' characters, abcde.
            box.ndMaxLength = 5
            box.Text = "abcdefg"
            Assert.Equal("abcde", box.Text)
            box.Text = "ab  "
            ' Trailing spaces go on leave, and the bound value follows the trimmed text.
            Leave(box)
            Assert.Equal("ab", box.Text)
            Assert.Equal("ab", box.ndTextBind)
            ' Disabled turns the whole control off. Going back to NotReadOnly enables it again and
            ' leaves the inner ReadOnly off.
            box.ndReadOnly = ndTextc.ReadOnlyType.Disabled
            Assert.False(box.Enabled)
            box.ndReadOnly = ndTextc.ReadOnlyType.NotReadOnly
            Assert.True(box.Enabled)
            Assert.False(box.ReadOnly)
        End Using
    End Sub

    <Fact>
    Public Sub NumberBoxTakesOnlyANumber()
        Using box As New ndTextn()
            box.ndMaxLength = 10
            ' A digit passes through and a letter is handled away.
            Assert.False(Typed(box, "7"c))
            Assert.True(Typed(box, "a"c))
            box.Text = "12"
            ' With the caret at the end of 12, a minus is refused and a first decimal point is
            ' accepted. Once the text already holds a point, another one is refused.
            box.SelectionStart = 2
            Assert.True(Typed(box, "-"c))
            Assert.False(Typed(box, "."c))
            box.Text = "1.5"
            Assert.True(Typed(box, "."c))
        End Using
    End Sub

    <Fact>
    Public Sub NumberBoxFormatsOnLeaveAndKeepsItsValueOverFocusCycles()
        Using box As New ndTextn()
            ' Commas on and two decimals, so 1234.5 leaves the box as 1,234.50.
            box.ndCommaFg = True
            box.ndDecimalCount = 2
            box.Text = "1234.5"
            Leave(box)
            Assert.Equal("1,234.50", box.Text)
            box.Text = "0.5"
            ' Leaving twice must give the same text, so formatting an already formatted value
            ' leaves it as it is.
            For i As Integer = 1 To 2
                Leave(box)
                Assert.Equal("0.50", box.Text)
            Next
            ' Leading zeros survive: 0012 becomes 0012.00, not 12.00.
            box.Text = "0012"
            Leave(box)
            Assert.Equal("0012.00", box.Text)
            ' Ceiling rounding lifts 1.231 to 1.24 at two decimals instead of cutting it to 1.23.
            box.ndRoundMode = ndTextn.RoundModeEnum.Round_Ceiling
            box.Text = "1.231"
            Leave(box)
            Assert.Equal("1.24", box.Text)
            ' A bound value that is no number reads as 0.
            box.ndTextBind = DBNull.Value
            Assert.Equal(0.0, box.ndTextBind)
        End Using
    End Sub

    <Fact>
    Public Sub NumbersAreFormattedAndRounded()
        ' With commas on, 1234.567 keeps all three decimals although two are asked for. With
        ' commas off and the fourth argument False, it rounds to 1234.57. Zero gives an empty
        ' string at a count of 2 and 0.00 at a count of 102.
        Assert.Equal("1,234.567", LyNumeric.NumtoStr(1234.567, 2, True))
        Assert.Equal("1234.57", LyNumeric.NumtoStr(1234.567, 2, False, False))
        Assert.Equal("", LyNumeric.NumtoStr(0, 2, False))
        Assert.Equal("0.00", LyNumeric.NumtoStr(0, 102, False))
        ' Parsing ignores the thousands comma.
        Assert.Equal(1234.5, LyNumeric.StrtoNum("1,234.5", 2))
        ' The last argument picks the rounding at two places. Here 0 leaves 1.239 as it is, 1
        ' takes 1.235 up to 1.24, 2 moves -1.231 away from zero to -1.24, and 3 cuts 1.239 to
        ' 1.23. At a count of 102, modes 2 and 3 still work on two places.
        Assert.Equal(1.239, LyNumeric.LyRound(1.239, 2, 0))
        Assert.Equal(1.24, LyNumeric.LyRound(1.235, 2, 1))
        Assert.Equal(-1.24, LyNumeric.LyRound(-1.231, 2, 2))
        Assert.Equal(1.23, LyNumeric.LyRound(1.239, 2, 3))
        Assert.Equal(1.24, LyNumeric.LyRound(1.231, 102, 2))
        Assert.Equal(1.23, LyNumeric.LyRound(1.239, 102, 3))
    End Sub

    <Fact>
    Public Sub DatesAreWrittenReadAndCheckedAgainstTheirMask()
        ' Masks are built from YYYY, YY, MM and DD, and their separators are copied as they stand.
        ' A Nothing date yields the mask with each digit position as a space.
        Assert.Equal("2024/03/05", LyDate.DtoFmt(New Date(2024, 3, 5), "YYYY/MM/DD"))
        Assert.Equal("24-03", LyDate.DtoFmt(New Date(2024, 3, 5), "YY-MM"))
        Assert.Equal("    /  /  ", LyDate.DtoFmt(Nothing, "YYYY/MM/DD"))
        ' 2024 is a leap year, so its 29 February reads back. The same day in 2023 fails the
        ' check, as does month 13. The all-blank mask passes as an empty date.
        Assert.Equal(New Date(2024, 2, 29), LyDate.FmttoD("2024/02/29", "YYYY/MM/DD"))
        Assert.False(LyDate.ChkFmtDate("2023/02/29", "YYYY/MM/DD"))
        Assert.False(LyDate.ChkFmtDate("2024/13/01", "YYYY/MM/DD"))
        Assert.True(LyDate.ChkFmtDate("    /  /  ", "YYYY/MM/DD"))
        ' The S forms drop the separators, giving the digits alone in year, month, day order. An
        ' impossible day such as 20240230 reads back as Nothing.
        Assert.Equal("20240305", LyDate.DtoFmtS(New Date(2024, 3, 5), "YYYY/MM/DD"))
        Assert.Equal(New Date(2024, 3, 5), LyDate.FmttoDS("20240305", "YYYY/MM/DD"))
        Assert.Null(LyDate.FmttoDS("20240230", "YYYY/MM/DD"))
    End Sub

    <Fact>
    Public Sub SearchBoxShowsItsHintClearsAndSearchesAfterAPause()
        Using search As New ndSearch()
            search.SearchTipText = "Search"
            ' The hint is stored as the inner box's own text, yet SearchText still reports an
            ' empty string.
            Dim box As TextBox = Member(search, "txtSearch")
            Assert.Equal("Search", box.Text)
            Assert.Equal("", search.SearchText)
            Dim searches As Integer = 0
            AddHandler search.TextChangedByTimer, Sub(s, e) searches += 1
            ' Getting focus clears the hint, so the text typed next is taken as the search.
            Raise(box, "OnGotFocus", EventArgs.Empty)
            box.Text = "abc"
            Assert.Equal("abc", search.SearchText)
            Assert.True(CType(Member(search, "btn_clear"), Control).Visible)
            ' A zero interval and a short sleep let the pause elapse. The private tick handler is
            ' then called directly instead of waiting for the timer. The second call, with
            ' unchanged text, does not raise TextChangedByTimer again, so searches stays at 1.
            search.TimerInterval = 0
            search.Timer = True
            Threading.Thread.Sleep(20)
            Dim tick As Reflection.MethodInfo = GetType(ndSearch).GetMethod("Timer1_Tick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            tick.Invoke(search, New Object() {Nothing, EventArgs.Empty})
            tick.Invoke(search, New Object() {Nothing, EventArgs.Empty})
            Assert.Equal(1, searches)
            ' Clear empties the search and raises one more search at once, without waiting for a
            ' tick.
            Raise(Member(search, "btn_clear"), "OnClick", EventArgs.Empty)
            Assert.Equal("", search.SearchText)
            Assert.Equal(2, searches)
            ' Losing focus with nothing typed brings the hint back.
            Raise(box, "OnLostFocus", EventArgs.Empty)
            Assert.Equal("Search", box.Text)
        End Using
    End Sub
End Class
