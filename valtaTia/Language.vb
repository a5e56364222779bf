''' <summary>
''' Looks up localized UI strings by key from a key=value text resource. The first GetString call
''' runs LoadLanguagePack, which fills mcolLanguage; later calls only read it. Keys are matched
''' lowercased, and literal \r, \n and \r\n in values become CRLF.
''' </summary>
Public Module Language
    Private mcolLanguage As Collection = Nothing

    Public Function GetString(ByVal sKey As String) As String
        Dim sBuffer As String = ""
        Try
            If mcolLanguage Is Nothing Then
                LoadLanguagePack()
            End If
            sKey = sKey.ToLower()
            ' A missing key, or any error, yields an empty string instead of an exception.
            If mcolLanguage.Contains(sKey) Then
                '注意换行符的处理
                sBuffer = mcolLanguage(sKey).ToString().Replace("\r\n", vbCrLf).Replace("\r", vbCrLf).Replace("\n", vbCrLf)
            Else
                sBuffer = ""
            End If
        Catch ex As Exception
            sBuffer = ""
        End Try
        Return sBuffer
    End Function

    ''' <summary>
    ''' Reads mcolLanguage directly, so it expects GetString to have loaded the pack first.
    ''' </summary>
    Public Function Contains(ByVal Key As String) As Boolean
        Return mcolLanguage.Contains(Key)
    End Function

#Region "加载语言包"
    Private Function LoadLanguagePack() As Boolean
        Dim bRet As Boolean = False
        Try
            Dim cur As String = Nothing
            Dim Key As String = ""
            Dim Value As String = ""
            Dim p As Integer = 0

            ' Created before parsing, so even a failed load leaves a non-null collection and
            ' GetString does not retry.
            mcolLanguage = New Collection
            ' Without a resource named after the current culture, the installed UI culture picks
            ' zh_CN, zh_TW for other zh- names, or en_US.
            Dim strLangages As String = My.Resources.ResourceManager.GetString(System.Globalization.CultureInfo.CurrentCulture.Name)
            If strLangages Is Nothing Then
                If My.Computer.Info.InstalledUICulture.Name = "zh-CN" Then
                    strLangages = My.Resources.zh_CN
                Else
                    If (My.Computer.Info.InstalledUICulture.Name.StartsWith("zh-")) Then
                        strLangages = My.Resources.zh_TW
                    Else
                        strLangages = My.Resources.en_US
                    End If
                End If
            End If
            Using sr As New IO.StringReader(strLangages)
                Do
                    cur = sr.ReadLine()
                    If Not (cur Is Nothing) Then
                        cur = cur.Trim().Replace(vbTab, "")
                        If cur.Length <> 0 AndAlso Left(cur, 1) <> "'" AndAlso Left(cur, 1) <> ";" AndAlso Left(cur, 1) <> "/" Then
                            ' Splits at the first =, so 'a.b = x=y' gives key a.b and value x=y;
                            ' lines without = are skipped.
                            p = InStr(cur, "=")
                            If p > 0 Then
                                Key = Left(cur, p - 1).ToLower().Trim()
                                Value = LTrim(Mid(cur, p + 1))
                                Value = Value.Replace("\r\n", vbCrLf) '注意换行符的处理
                                Value = Value.Replace("\r", vbCrLf)
                                Value = Value.Replace("\n", vbCrLf)
                                ' The first definition of a key wins, since Collection.Add throws
                                ' on a duplicate key.
                                If Not mcolLanguage.Contains(Key) Then
                                    mcolLanguage.Add(Value, Key, Nothing, Nothing)
                                End If
                            End If
                        End If
                    End If
                Loop While Not (cur Is Nothing)
            End Using
            bRet = True
        Catch ex As Exception
            bRet = False
        End Try
        Return bRet
    End Function
#End Region
End Module
