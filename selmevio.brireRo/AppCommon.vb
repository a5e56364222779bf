' Holds shared helpers: one pulls a single query-string value out of a URL and URL-decodes it, the
' other checks whether a queue of download tasks already holds a task with a given ID.
Imports System.Web
''' <summary>
''' 应用程序公用方法
''' </summary>
Public Class AppCommon
    ''' <summary>
    ''' 解析请求地址中的参数
    ''' </summary>
    Public Shared Function GetRequestValue(ByVal url As String, ByVal param As String) As String
        Dim result As String = String.Empty
        If Not String.IsNullOrEmpty(param) Then
            param = IIf(param.EndsWith("="), param, param & "=")
            If url.IndexOf("?") > 0 Then
                url = url.Substring(url.IndexOf("?") + 1).ToLower
                ' Putting & in front of both sides matches only whole parameter names, so id= does
                ' not hit userid=; for a.aspx?id=5&name=x and name, the query id=5&name=x gives
                ' idx 5, and the value read from there is x.
                Dim idx As Integer = ("&" & url).IndexOf("&" & param)
                If idx >= 0 Then
                    url = url.Substring(idx + param.Length)
                    If url.IndexOf("&") >= 0 Then
                        result = url.Substring(0, url.IndexOf("&"))
                    Else
                        result = url
                    End If
                End If
            End If
        End If
        Return HttpUtility.UrlDecode(result)
    End Function

    ''' <summary>
    ''' 检查是否重复添加
    ''' </summary>
    Public Shared Function IsContains(ByVal strId As String, ByVal q As Queue(Of DownloadTask)) As Boolean
        ' A linear scan by ID; an empty ID, a missing queue or any exception during the scan all
        ' give False.
        Try
            If Not strId = String.Empty AndAlso Not q Is Nothing Then
                For Each d As DownloadTask In q
                    If d.ID = strId Then Return True
                Next
                Return False
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
