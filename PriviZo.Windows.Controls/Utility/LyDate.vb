' Converts dates to and from fixed-layout strings whose Y, M and D letters mark where the year,
' month and day digits sit. DateNullstr builds the blank mask for a layout, and every reader
' treats that mask or an empty string as "no date". DtoFmt and DtoFmtS write a date into a layout.
' Fmt2ymd and Fmt2ymdS pull the number fields out of a string. The Chk and Fmtto functions then
' range-check those fields and round-trip them through DateSerial.
Namespace Utility

    Public Class LyDate

        ''' <summary>
        ''' Each Y, M or D (any case) becomes a blank, or an underscore when blnGridBeforeColUpdate
        ''' is set. Separators stay, so "YYYY/MM/DD" gives four blanks, a slash, two blanks, a slash
        ''' and two blanks. Callers compare input against this mask to detect an empty entry.
        ''' </summary>
        Public Shared Function DateNullstr(ByVal strFmt As String, Optional ByVal blnGridBeforeColUpdate As Boolean = False) As String
            '建立日期取代字串
            '加入日期欄位顯示_號,不作為空白判斷
            Dim strTmp As String
            Dim p As Integer

            strTmp = strFmt

            For p = 1 To Len(strFmt)
                If InStr("YMD", UCase(Mid(strTmp, p, 1))) > 0 Then
                    If blnGridBeforeColUpdate Then
                        Mid(strTmp, p, 1) = "_"
                    Else
                        Mid(strTmp, p, 1) = " "
                    End If
                End If
            Next
            DateNullstr = strTmp
        End Function

        Public Shared Function DtoFmt(ByVal objDate As Object, _
                                      ByVal strFmt As String) As String '輸入:Date,格式  輸出:字串
            Dim p As Integer
            Dim k As Integer
            Dim strTmp As String
            Dim strY As String
            Dim datTmp As Date

            ' Values that are not dates, and dates not later than 1900/1/1, come back as the blank
            ' mask instead of digits.
            If IsDate(objDate) Then
                If objDate > CDate("1900/1/1") Then
                    datTmp = objDate
                Else
                    Return DateNullstr(strFmt)
                End If
            Else
                Return DateNullstr(strFmt)
            End If

            ' The fixed "yyyy/MM/dd" text puts the month at characters 6-7 and the day at 9-10,
            ' which the Mid calls below copy from.
            strTmp = Format(datTmp, "yyyy/MM/dd")
            strY = Format(datTmp.Year, "0000")

            DtoFmt = strFmt
            ' Only the first M and the first D are filled, and each always takes two characters
            ' from that position.
            p = InStr(DtoFmt.ToUpper, "M", CompareMethod.Binary)
            If p > 0 Then Mid(DtoFmt, p, 2) = Mid(strTmp, 6, 2)
            p = InStr(DtoFmt.ToUpper, "D", CompareMethod.Binary)
            If p > 0 Then Mid(DtoFmt, p, 2) = Mid(strTmp, 9, 2)
            p = InStr(DtoFmt.ToUpper, "Y", CompareMethod.Binary)
            If p > 0 Then
                ' k counts the run of Y letters, up to four. With all four, the loop finishes at k
                ' = 4. The last k digits of the year are then copied, so "YY" takes Mid(strY, 3,
                ' 2), the final two digits.
                For k = 0 To 3
                    If Mid(DtoFmt, p + k, 1).ToUpper <> "Y" Then Exit For
                Next
                Mid(DtoFmt, p, k) = Mid(strY, 5 - k, k)
            End If
        End Function

        Public Shared Function DtoFmtS(ByVal objDate As Object, _
                                       ByVal strFmt As String) As String '輸入:Date,格式  輸出:字串
            Dim p As Integer
            Dim k As Integer
            Dim strTmp As String
            Dim strY As String
            Dim datTmp As Date


            ' Unlike DtoFmt, an invalid or early date gives an empty string rather than a mask.
            If IsDate(objDate) Then
                If objDate > CDate("1900/1/1") Then
                    datTmp = objDate
                Else
                    Return ""
                End If
            Else
                Return ""
            End If

            ' The trimmed mask starts with the first separator, so "YYYY/MM/DD" yields "/" and the
            ' layout becomes "YYYYMMDD". A layout with no separator trims to empty and is left
            ' unchanged. Only that one separator character is removed.
            Dim stpSpec As String = DateNullstr(strFmt)
            If stpSpec.Trim.Length > 0 Then
                stpSpec = stpSpec.Trim.Chars(0)
            End If
            If stpSpec.Length = 1 AndAlso stpSpec <> " " Then
                ' 移除格式中的間隔符號
                strFmt = strFmt.Replace(stpSpec, "")
            End If

            ' Compact "yyyyMMdd" text puts the month at 5-6 and the day at 7-8, matching the
            ' separator-free layout.
            strTmp = Format(datTmp, "yyyyMMdd")
            strY = Format(datTmp.Year, "0000")

            DtoFmtS = strFmt
            p = InStr(DtoFmtS.ToUpper, "M", CompareMethod.Binary)
            If p > 0 Then Mid(DtoFmtS, p, 2) = Mid(strTmp, 5, 2)
            p = InStr(DtoFmtS.ToUpper, "D", CompareMethod.Binary)
            If p > 0 Then Mid(DtoFmtS, p, 2) = Mid(strTmp, 7, 2)
            p = InStr(DtoFmtS.ToUpper, "Y", CompareMethod.Binary)
            If p > 0 Then
                For k = 0 To 3
                    If Mid(DtoFmtS, p + k, 1).ToUpper <> "Y" Then Exit For
                Next
                Mid(DtoFmtS, p, k) = Mid(strY, 5 - k, k)
            End If
        End Function

        Public Shared Function FmttoD(ByVal strDate As String, _
                                      ByVal strFmt As String) As Object '輸入:字串,格式  輸出:Date
            Dim intY As Integer, intM As Integer, intD As Integer

            ' Invalid text, the blank mask and an empty string all return Nothing. Otherwise the
            ' checked parts are fed to DateSerial.
            If Not ChkFmtDate(strDate, strFmt) _
                Or strDate = DateNullstr(strFmt) Or strDate = "" Then Return Nothing

            Fmt2ymd(strDate, strFmt, intY, intM, intD)
            Return DateSerial(intY, intM, intD)
        End Function

        Public Shared Function FmttoDS(ByVal strDate As String, _
                                      ByVal strFmt As String) As Object '輸入:字串,格式  輸出:Date
            Dim intY As Integer, intM As Integer, intD As Integer, _
            intRY As Integer, intRM As Integer, intRD As Integer 'Return Y/M/D

            ' Reads a separator-free string through Fmt2ymdS and does not call ChkFmtDate first.
            ' Validity rests on the year range and the round-trip check below.
            If strDate = DateNullstr(strFmt) Or strDate = "" Then Return Nothing

            Fmt2ymdS(strDate, strFmt, intY, intM, intD)
            ' A part whose uppercase letter is missing from the layout defaults to year 2000,
            ' month 1 or day 1. This lets a month-and-day layout still form a date.
            intY = IIf(intY = 0 AndAlso strFmt.IndexOf("Y") = -1, 2000, intY)
            intM = IIf(intM = 0 AndAlso strFmt.IndexOf("M") = -1, 1, intM)
            intD = IIf(intD = 0 AndAlso strFmt.IndexOf("D") = -1, 1, intD)
            If intY > 9999 Or intY < 1000 Then Return Nothing

            ' DateSerial rolls over out-of-range parts; month 13 becomes January of the next year.
            ' Comparing the result's parts with the inputs rejects such values, and Exit Function
            ' returns the date only when all three match.
            FmttoDS = DateSerial(intY, intM, intD)
            intRY = FmttoDS.Year
            intRM = FmttoDS.Month
            intRD = FmttoDS.Day
            If intY = intRY And intM = intRM And intD = intRD Then Exit Function
            Return Nothing
        End Function

        Public Shared Function ChkFmtDate(ByVal strDate As String, _
                                        ByVal strFmt As String) As Boolean
            Dim datTmp As Date
            Dim intY As Integer, intM As Integer, intD As Integer, _
                intRY As Integer, intRM As Integer, intRD As Integer, _
                blnReturn As Boolean = False
            ' A blank mask or an empty string counts as valid, meaning no date entered.
            If strDate = DateNullstr(strFmt) Or strDate = "" Then
                Return True
            End If

            Fmt2ymd(strDate, strFmt, intY, intM, intD)
            If intY > 9999 Or intY < 1900 Then Return False
            If intM > 12 Then Return False
            ' Day 0 of the following month is the last day of intM, so with intM = 2 this is the
            ' length of February for that year.
            If intD > DateSerial(intY, intM + 1, 0).Day Then Return False

            datTmp = DateSerial(intY, intM, intD)
            intRY = datTmp.Year
            intRM = datTmp.Month
            intRD = datTmp.Day
            ' The round trip also rejects a zero month or day. DateSerial moves those back into
            ' the previous month or year, so the parts no longer match.
            If intY = intRY And intM = intRM And intD = intRD Then Return True
            Return False
        End Function

        Public Shared Function ChkFmtDateS(ByVal strDate As String, _
                                ByVal strFmt As String, _
                                Optional ByRef datTmp As Object = Nothing) As Boolean
            Dim intY As Integer, intM As Integer, intD As Integer, _
                intRY As Integer, intRM As Integer, intRD As Integer, _
                blnReturn As Boolean = False
            ' A blank entry returns True without assigning datTmp.
            If strDate = DateNullstr(strFmt) Or strDate = "" Then
                blnReturn = True
            Else
                ' Uses Fmt2ymd, so a short year still gets 2000 added, and the layout keeps its
                ' separators. Missing parts default as in FmttoDS, and years below 1912 fail.
                Fmt2ymd(strDate, strFmt, intY, intM, intD)
                intY = IIf(intY = 0 AndAlso strFmt.IndexOf("Y") = -1, 2000, intY)
                intM = IIf(intM = 0 AndAlso strFmt.IndexOf("M") = -1, 1, intM)
                intD = IIf(intD = 0 AndAlso strFmt.IndexOf("D") = -1, 1, intD)
                If intY > 9999 Or intY < 1912 Then GoTo ExitLine
                If intM > 12 Then GoTo ExitLine
                If intD > DateSerial(intY, intM + 1, 0).Day Then GoTo ExitLine

                ' On success the built date is handed back through the ByRef datTmp. Every failed
                ' check jumps to ExitLine, where blnReturn is still False.
                datTmp = DateSerial(intY, intM, intD)
                intRY = datTmp.Year
                intRM = datTmp.Month
                intRD = datTmp.Day
                If intY = intRY And intM = intRM And intD = intRD Then Return True
            End If

ExitLine:
            Return blnReturn
        End Function

        Public Shared Sub Fmt2ymd(ByVal strDate As String, _
                                  ByVal strFmt As String, _
                                  ByRef intY As Integer, _
                                  ByRef intM As Integer, _
                                  ByRef intD As Integer)

            Dim p As Integer
            Dim k As Integer
            Dim strY As String

            intY = intM = intD = 0

            ' Positions in the layout map one-to-one onto the input. A string of a different
            ' length is not parsed at all.
            If Len(strDate) <> Len(strFmt) Then Exit Sub
            p = InStr(strFmt.ToUpper, "Y", CompareMethod.Binary)
            If p > 0 Then
                For k = 0 To 3
                    If Mid(strFmt, p + k, 1).ToUpper <> "Y" Then
                        Exit For
                    End If
                Next
                ' Val stops at the first non-numeric character and yields 0 for a blank or
                ' underscore field. A year read from fewer than four letters is taken as 2000 plus
                ' its value, so "YY" reading 7 gives 2007.
                strY = Mid(strDate, p, k)
                intY = Val(strY)
                If k < 4 Then intY += 2000
            End If

            p = InStr(strFmt.ToUpper, "M", CompareMethod.Binary)
            If p > 0 Then
                ' Month and day always read two characters at the first M or D, whatever the
                ' number of letters there.
                strY = Mid(strDate, p, 2)
                intM = Val(strY)
            End If

            p = InStr(strFmt.ToUpper, "D", CompareMethod.Binary)
            If p > 0 Then
                strY = Mid(strDate, p, 2)
                intD = Val(strY)
            End If
        End Sub

        Public Shared Sub Fmt2ymdS(ByVal strDate As String, _
                                   ByVal strFmt As String, _
                                   ByRef intY As Integer, _
                                   ByRef intM As Integer, _
                                   ByRef intD As Integer)

            Dim p As Integer
            Dim k As Integer
            Dim strY As String

            intY = intM = intD = 0

            ' Strips the separator the same way as DtoFmtS, so strDate is expected in compact
            ' form, such as eight digits for "YYYY/MM/DD".
            Dim stpSpec As String = DateNullstr(strFmt)
            If stpSpec.Trim.Length > 0 Then
                stpSpec = stpSpec.Trim.Chars(0)
            End If
            If stpSpec.Length = 1 AndAlso stpSpec <> " " Then
                ' 移除格式中的間隔符號
                strFmt = strFmt.Replace(stpSpec, "")
            End If

            If Len(strDate) <> Len(strFmt) Then Exit Sub
            p = InStr(strFmt.ToUpper, "Y", CompareMethod.Binary)
            If p > 0 Then
                For k = 0 To 3
                    If Mid(strFmt, p + k, 1).ToUpper <> "Y" Then Exit For
                Next
                strY = Mid(strDate, p, k)
                ' No century is added here. A two-letter year stays below 100, and FmttoDS then
                ' rejects it through its 1000 minimum.
                intY = Val(strY)
            End If

            p = InStr(strFmt.ToUpper, "M", CompareMethod.Binary)
            If p > 0 Then
                strY = Mid(strDate, p, 2)
                intM = Val(strY)
            End If

            p = InStr(strFmt.ToUpper, "D", CompareMethod.Binary)
            If p > 0 Then
                strY = Mid(strDate, p, 2)
                intD = Val(strY)
            End If
        End Sub

    End Class

End Namespace
