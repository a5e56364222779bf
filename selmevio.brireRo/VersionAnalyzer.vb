''' <summary>
''' 软件版本比较
''' </summary>
Public Class VersionAnalyzer
    ''' <summary>
    ''' Returns whichever of the two strings is the newer version, or an empty string when either is
    ''' null or empty, when both match ignoring case and outer spaces, or when no segment decides.
    ''' Both are split into runs of digits, letters and other characters, and runs at the same
    ''' position are compared from left to right.
    ''' </summary>
    Public Shared Function CompareVersion(ByVal ver1 As String, ByVal ver2 As String) As String
        If String.IsNullOrEmpty(ver1) OrElse String.IsNullOrEmpty(ver2) Then Return String.Empty
        If ver1.Trim.ToLower = ver2.Trim.ToLower Then Return String.Empty

        Dim analyzer_1 As New Analyzer
        analyzer_1.SetSourceString(ver1)
        Dim analyzer_2 As New Analyzer
        analyzer_2.SetSourceString(ver2)

        Dim minLength As Int32
        Dim src_1() As String = Nothing
        Dim src_2() As String = Nothing
        Dim tgt_1() As Analyzer.CharType = Nothing
        Dim tgt_2() As Analyzer.CharType = Nothing
        Try
            analyzer_1.Analyze(src_1, tgt_1)
            analyzer_2.Analyze(src_2, tgt_2)
        Catch ex As Exception
        End Try

        minLength = IIf(src_1.Length > src_2.Length, src_2.Length, src_1.Length)
        For i As Integer = 0 To minLength - 1
            ' Runs are compared only when their kinds match; separator runs and mismatched kinds
            ' never decide, so the loop moves on.
            If tgt_1(i) = tgt_2(i) Then
                Select Case tgt_1(i)
                    Case Analyzer.CharType.Number
                        ' Integer.MaxValue has 10 digits, so runs of up to 9 digits fit Integer
                        ' and longer ones are parsed as Long.
                        If src_1(i).Length < Integer.MaxValue.ToString.Length AndAlso src_2(i).Length < Integer.MaxValue.ToString.Length Then
                            If Integer.Parse(src_1(i)) > Integer.Parse(src_2(i)) Then Return ver1
                            If Integer.Parse(src_1(i)) < Integer.Parse(src_2(i)) Then Return ver2
                        Else
                            If Long.Parse(src_1(i)) > Long.Parse(src_2(i)) Then Return ver1
                            If Long.Parse(src_1(i)) < Long.Parse(src_2(i)) Then Return ver2
                        End If
                    Case Analyzer.CharType.Letter
                        If src_1(i).Length = 1 AndAlso src_2(i).Length = 1 Then
                            If CChar(src_1(i)) > CChar(src_2(i)) Then Return ver1
                            If CChar(src_1(i)) < CChar(src_2(i)) Then Return ver2
                        Else
                            ' Longer words rank by the last listed token they contain, alpha <
                            ' beta < ultra < final; a word with none of them gets -1 and so ranks
                            ' below alpha.
                            Dim tokens() As String = New String() {"alpha", "beta", "ultra", "final"}
                            Dim ver1_index As Integer = -1
                            Dim ver2_index As Integer = -1
                            For j As Integer = 0 To tokens.Length - 1
                                If src_1(i).Contains(tokens(j)) Then ver1_index = j
                                If src_2(i).Contains(tokens(j)) Then ver2_index = j
                            Next
                            If ver1_index > ver2_index Then Return ver1
                            If ver1_index < ver2_index Then Return ver2
                        End If
                End Select
            End If
            ' now, the split charset is different.
            If i = minLength - 1 AndAlso src_1.Length <> src_2.Length Then
                Dim tgtArray() As Analyzer.CharType = Nothing
                Dim srcArray() As String = Nothing
                Dim ver_max As String = ver1
                Dim ver_min As String = ver2
                If tgt_1.Length > tgt_2.Length Then
                    tgtArray = tgt_1
                    srcArray = src_1
                Else
                    tgtArray = tgt_2
                    srcArray = src_2
                    ver_max = ver2
                    ver_min = ver1
                End If
                For j As Integer = minLength To tgtArray.Length - 1
                    If tgtArray(j) = Analyzer.CharType.Letter Then
                        ' deduce with differect strategy.
                        If srcArray(j).Contains("alpha") OrElse srcArray(j).Contains("beta") Then
                            Return ver_min
                        ElseIf srcArray(j).Contains("ultra") OrElse srcArray(j).Contains("final") Then
                            Return ver_max
                        End If
                    End If
                Next
                Return ver_max
            End If
        Next
        ' Reached when all shared runs tie and both versions have the same number of runs, as in
        ' 1-0 against 1.0.
        Return String.Empty
    End Function

    ''' <summary>
    ''' Tokenizer over one trimmed, lowercased string; index is the read position and length the
    ''' character count, both set by SetSourceString before Analyze is called.
    ''' </summary>
    Private Class Analyzer
        Private source() As Char
        Private index As Integer = 0
        Private length As Integer = 0

        Friend Sub SetSourceString(ByVal source As String)
            ' A null or empty input leaves source unset and length 0, so Analyze then yields empty
            ' arrays.
            If String.IsNullOrEmpty(source) Then Return
            Me.source = source.Trim.ToLower.ToCharArray
            Me.index = 0
            Me.length = Me.source.Length
        End Sub

        Friend Sub Analyze(ByRef sArray() As String, ByRef tArray() As CharType)
            Dim str As String = String.Empty
            Dim type As CharType
            Dim currentType As CharType = CharType.Init

            Dim buffer As New List(Of String)
            Dim charTypeList As New List(Of CharType)
            ' Read appends each character to str; when its kind differs from the current run, that
            ' character is split off, so str holds the finished run and the next run starts with
            ' it.
            Do While Read(str, type)
                If currentType = CharType.Init OrElse type = currentType Then
                    currentType = type
                Else
                    Dim tmp As String = str.Substring(str.Length - 1, 1)
                    str = str.Substring(0, str.Length - 1)
                    buffer.Add(str)
                    charTypeList.Add(currentType)
                    currentType = type
                    str = tmp
                End If
            Loop
            ' Flushes the last run; both outputs stay the same length, one kind per run.
            If Not str = String.Empty Then
                buffer.Add(str)
                charTypeList.Add(currentType)
            End If
            sArray = buffer.ToArray()
            tArray = charTypeList.ToArray()
        End Sub

        Private Function Read(ByRef str As String, ByRef type As CharType) As Boolean
            Dim result As Boolean = False
            type = CharType.Unknow

            If index < length Then
                Dim charASCII As Integer = AscW(source(index))
                ' Codes 48-57 are digits and 97-122 are lowercase letters; uppercase was already
                ' lowered, and every other character, including non-ASCII letters, counts as
                ' Signal.
                If charASCII > 47 AndAlso charASCII < 58 Then
                    type = CharType.Number
                ElseIf charASCII > 96 AndAlso charASCII < 123 Then
                    type = CharType.Letter
                Else
                    type = CharType.Signal
                End If
                str = str & source(index)
                index += 1
                result = True
            End If
            Return result
        End Function

        Friend Enum CharType As Integer
            Init = 0
            Number = 1
            Letter = 2
            Signal = 3
            Unknow = 4
        End Enum
    End Class
End Class
