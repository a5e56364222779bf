' Formats numbers or numeric text as strings with a set count of decimals and optional thousands
' separators, and reads them back as Double. StrtoNum and LyRound both send the value through
' NumtoStr and parse its output with Val. A decimal count of 100 or more is passed along unchanged
' and makes NumtoStr print zero instead of an empty string.
Namespace Utility
    Public Class LyNumeric

        Public Shared Function NumtoStr(ByVal objVal As Object, ByVal intMinDecCnt As Integer, ByVal blnComm_fg As Boolean, Optional ByVal blnOrgDec As Boolean = True) As String
            'intMinDecCnt>=100->如果小數點後全為0,強制顯示
            Dim dblVal As Double '實際的金額
            Dim dbl_Dec As Integer = False '小數點後是否全0或為空白
            Dim lngDec_Pos As Integer, lngLen As Integer
            Dim strDec As String
            Dim strFmt As String '格式樣式
            Dim strIntFmt As String '整數格式樣式
            Dim strVal As String '目地字串
            Dim i As Integer '計數器

            ' Non-numeric input goes through Val, which reads only a leading number and gives 0
            ' when there is none.
            If IsNumeric(objVal) Then
                dblVal = objVal
            Else
                dblVal = Val(objVal)
            End If

            If intMinDecCnt >= 100 Then
                intMinDecCnt = intMinDecCnt - 100
                dbl_Dec = 1
            End If

            ' Trailing zeros of the fourteen-place fraction are stripped, so 1.25 leaves "25". An
            ' all-zero fraction stays whole and tests as zero below.
            lngDec_Pos = Format(dblVal, "#.00000000000000").IndexOf(".")
            strDec = Format(dblVal, "#.00000000000000").Substring(lngDec_Pos + 1) '取得小數部分
            For lngLen = strDec.Length - 1 To 0 Step -1
                If strDec.Substring(lngLen, 1) <> "0" Then
                    strDec = strDec.Substring(0, lngLen + 1)
                    Exit For
                End If
            Next lngLen
            ' With blnOrgDec, 1.2345 at count 2 widens to pattern 0.0000 and prints "1.2345".
            ' Without it, Format rounds to "1.23".
            If IsZero(Double.Parse(strDec)) = False Then
                If blnOrgDec = True AndAlso intMinDecCnt < strDec.Length Then intMinDecCnt = strDec.Length
            End If
            strFmt = IIf(blnComm_fg, "#,##0", "0") '須否顯示千分位
            '建立格式樣式
            For i = 1 To intMinDecCnt
                If i = 1 Then
                    strFmt = strFmt & "."
                End If
                strFmt = strFmt & "0"
            Next i
            ' With the 100 flag, 0 at count 102 with separators prints "0.00".
            If dblVal = 0 And dbl_Dec = 0 Then
                strVal = ""
            Else
                If CLng(dblVal) = dblVal Then
                    strVal = Format(CLng(dblVal), strFmt)
                Else
                    strVal = Format(dblVal, strFmt)
                End If
            End If

            Return strVal
        End Function

        Public Shared Function StrtoNum(ByVal strA As String, ByVal intDec_cnt As Integer, Optional ByVal blnOrgDec As Boolean = True) As Double
            '不管小數位數,傳回值都是Double
            StrtoNum = Val(NumtoStr(DelComma(strA), intDec_cnt, False, blnOrgDec))
        End Function

        Public Shared Function LyRound(ByVal objVal As Object, Optional ByVal intDec_cnt As Integer = 2, Optional ByVal intTrimType As Integer = 1) As Double
            'intTrimType=0->四捨五入,1->正負全捨,2->負整數進位,其他正整數捨棄
            Dim dblVal As Double
            Dim intSign As Integer

            If IsNumeric(objVal) Then
                dblVal = objVal
            Else
                dblVal = Val(objVal)
            End If
            intSign = Math.Sign(dblVal)
            ' A count of 100 or more only asks NumtoStr to show zero; the decimals are the rest.
            Dim intPow As Integer = intDec_cnt Mod 100

            Select Case intTrimType
                Case 2
                    ' Int(-x) * -1 is the ceiling of x, so the magnitude moves away from zero:
                    ' -1.231 at 2 decimals gives 124, then 1.24, then -1.24.
                    dblVal = Int(Math.Abs(dblVal) * 10 ^ intPow * -1) * -1 / 10 ^ intPow * intSign
                Case 3
                    ' Truncates toward zero: -1.239 at 2 decimals gives 123, then -1.23.
                    dblVal = Int(Math.Abs(dblVal) * 10 ^ intPow) / 10 ^ intPow * intSign
            End Select


            ' Type 0 keeps blnOrgDec on, so a value with more decimals than asked keeps them.
            ' Other types fix the count at intDec_cnt Mod 100.
            If intTrimType = 0 Then
                Return Val(NumtoStr(dblVal, intDec_cnt, False))
            Else
                Return Val(NumtoStr(dblVal, intDec_cnt, False, False))
            End If
        End Function

        Public Shared Function DelComma(ByVal strA As String) As String
            '將千分位逗號刪除
            DelComma = strA.Replace(",", "")
        End Function

        Public Shared Function IsZero(ByVal dblVal As Double) As Boolean
            ' The bounds are exclusive, so magnitudes below 1E-11 count as zero.
            If dblVal > -0.00000000001 AndAlso dblVal < 0.00000000001 Then
                IsZero = True
            Else
                IsZero = False
            End If
        End Function

    End Class
End Namespace
