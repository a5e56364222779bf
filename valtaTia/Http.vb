' Downloads a URL into a local file while keeping the window responsive, reporting progress
' through an optional late-bound wait form, an optional ProgressBar and the ProgressChanged event.
' Every overload funnels into one of two workers. The String worker returns the saved path, or ""
' on failure. The Boolean worker needs an explicit path and lets an event handler cancel. Both
' follow redirects, copy the body chunk by chunk with Application.DoEvents between steps, and can
' show errors in a message box captioned through Language.GetString.
Imports System.Net
Imports System.IO
Public Class Http
#Region "事件"
    ''' <summary>
    ''' Raised after each chunk is written, with the cumulative byte count and the server's
    ''' ContentLength, which is -1 when the server sends none.
    ''' </summary>
    Public Event ProgressChanged(ByVal sender As Object, ByVal e As DownLoadEventArgs)
#End Region

    ''' <summary>
    ''' The overloads down to the String worker fill missing arguments with an empty file (save to
    ''' the temp folder), no message box, the default User-Agent and no wait form.
    ''' </summary>
    Public Function DownLoadFile(ByVal URL As String) As String
        Return DownLoadFile(URL, "", False, False, Nothing)
    End Function

    Public Function DownLoadFile(ByVal URL As String, ByVal ndWaitForm As Object) As String
        Return DownLoadFile(URL, "", False, False, ndWaitForm)
    End Function

    Public Function DownLoadFile(ByVal URL As String, ByVal ShowMessage As Boolean) As String
        Return DownLoadFile(URL, "", ShowMessage, False, Nothing)
    End Function

    Public Function DownLoadFile(ByVal URL As String, ByVal ShowMessage As Boolean, ByVal ndWaitForm As Object) As String
        Return DownLoadFile(URL, "", ShowMessage, False, ndWaitForm)
    End Function

    Public Function DownLoadFile(ByVal URL As String, ByVal ShowMessage As Boolean, ByVal AppTappInstaller As Boolean) As String
        Return DownLoadFile(URL, "", ShowMessage, AppTappInstaller, Nothing)
    End Function

    Public Function DownLoadFile(ByVal URL As String, ByVal ShowMessage As Boolean, ByVal AppTappInstaller As Boolean, ByVal ndWaitForm As Object) As String
        Return DownLoadFile(URL, "", ShowMessage, AppTappInstaller, ndWaitForm)
    End Function

    Public Function DownLoadFile(ByVal URL As String, ByVal file As String, ByVal ShowMessage As Boolean, ByVal AppTappInstaller As Boolean) As String
        Return DownLoadFile(URL, file, ShowMessage, AppTappInstaller, Nothing)
    End Function

    Public Function DownLoadFile(ByVal URL As String, ByVal file As String, ByVal ShowMessage As Boolean, ByVal AppTappInstaller As Boolean, ByVal ndWaitForm As Object) As String
        Dim FileName As String = ""
        Application.DoEvents()
        Try

            ' Create returns a WebRequest, so for a non-HTTP scheme such as ftp the implicit cast
            ' fails and the Catch treats it as a failed download.
            Dim req As HttpWebRequest = HttpWebRequest.Create(URL)
            ' Bounds the wait for GetResponse in milliseconds; reads from the body stream fall
            ' under ReadWriteTimeout, left at its default.
            req.Timeout = 5000
            req.AllowAutoRedirect = True ' 自动跳转
            ' 针对ModMyi系列软件，需要指定 UserAgent
            If AppTappInstaller Then
                req.UserAgent = "AppTapp Installer/3.0 (iPhone)"
            End If
            ' Error status codes such as 404 throw a WebException here and end in the Catch.
            Dim res As HttpWebResponse = req.GetResponse()
            Dim FileLength As Int64 = res.ContentLength
            ' ndWaitForm is late bound and must expose ProgressMaxValue and ProgressValue; the
            ' scale is units of 3 KB, e.g. 3,145,728 bytes gives 3145728 / 1024 / 3 = 1024.
            If Not ndWaitForm Is Nothing AndAlso ndWaitForm.ProgressMaxValue <> FileLength / 1024 / 3 Then
                ndWaitForm.ProgressMaxValue = FileLength / 1024 / 3
            End If
            Using resStream As Stream = res.GetResponseStream()
                If file.Trim().Length > 0 Then
                    FileName = Path.GetFileName(file)
                Else
                    ' ResponseUri is the address after redirects, so its last segment names the
                    ' file, e.g. .../pkg/tool.zip gives tool.zip, and the temp path is what gets
                    ' returned.
                    FileName = res.ResponseUri.Segments(res.ResponseUri.Segments.Length - 1)
                    file = Folder.TempFolder & FileName
                End If
                '下载文件时,不能将实际文件名全部用小写，
                'Windows中对大小写并不区分，
                'CenOS/Unix下大小写是区分的

                Using fs As FileStream = New FileStream(file, FileMode.Create)
                    Dim BytesProcessed As Long = 0
                    ' Upper bound 5120 makes a 5121-byte buffer; Read may return fewer bytes, so
                    ' only BytesRead are written.
                    Dim Buffer As Byte() = New Byte(5120) {}
                    Dim BytesRead As Integer = resStream.Read(Buffer, 0, Buffer.Length)
                    Dim ProgressCurrentValue As Long

                    ' End of stream stops the loop, also when the server closes before
                    ' ContentLength bytes.
                    While BytesRead > 0
                        BytesProcessed = BytesRead + BytesProcessed
                        Application.DoEvents()

                        fs.Write(Buffer, 0, BytesRead)
                        ' Same 3 KB scale as the maximum, rounded into the Long, e.g. 5121 bytes
                        ' is 1.667 and is stored as 2.
                        ProgressCurrentValue = BytesProcessed / 1024 / 3
                        If Not ndWaitForm Is Nothing AndAlso ndWaitForm.ProgressValue <> ProgressCurrentValue Then
                            ndWaitForm.ProgressValue = ProgressCurrentValue
                        End If
                        ' The args are not kept, so a handler's Cancel has no effect in this
                        ' overload.
                        RaiseEvent ProgressChanged(Me, New DownLoadEventArgs(URL, file, FileName, FileLength, BytesProcessed))
                        BytesRead = resStream.Read(Buffer, 0, Buffer.Length)
                        Application.DoEvents()
                    End While
                End Using
            End Using
        Catch ex As Exception
            If ShowMessage = True Then
                MessageBox.Show(ex.Message, Language.GetString("Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' The empty string is the failure signal that the Boolean wrapper tests.
            file = ""
        End Try

        Return file
    End Function


    '2008,7,23  升级
    Public Function DownLoadFile(ByVal URL As String, ByVal file As String) As Boolean
        ' A typed Nothing binds the call to the ProgressBar worker rather than to the Object
        ' overload of the same shape.
        Dim Prog As ProgressBar = Nothing
        Return DownLoadFile(URL, file, Prog, True)
    End Function

    '2008,7,23 升级
    Public Function DownLoadFile(ByVal URL As String, ByVal file As String, ByVal Prog As ProgressBar) As Boolean
        Return DownLoadFile(URL, file, Prog, True)
    End Function

    ''' <summary>
    ''' Downloads to file and drives ndWaitForm as the String overload does; True when the download
    ''' succeeded.
    ''' </summary>
    Public Function DownLoadFile(ByVal URL As String, ByVal file As String, ByVal ndWaitForm As Object, ByVal ShowMessage As Boolean) As Boolean
        ' With an empty file the String worker saves to the temp folder and returns that path, so
        ' this still reports True.
        Return DownLoadFile(URL, file, ShowMessage, False, ndWaitForm) <> ""
    End Function

    '2008,7,23 升级
    Public Function DownLoadFile(ByVal URL As String, ByVal file As String, ByVal Prog As ProgressBar, ByVal ShowMessage As Boolean) As Boolean
        Dim FileName As String = ""
        Application.DoEvents()
        Try

            Dim req As HttpWebRequest = HttpWebRequest.Create(URL)
            req.Timeout = 5000
            req.AllowAutoRedirect = True ' 自动跳转
            Dim res As HttpWebResponse = req.GetResponse()
            Dim FileLength As Int64 = res.ContentLength
            If Not Prog Is Nothing AndAlso FileLength >= 0 Then
                ' Lengths above Integer.MaxValue overflow here, and the call returns False. With no
                ' length (-1) the bar keeps its Maximum, where Value stops.
                Prog.Maximum = CType(FileLength, Integer)
            End If
            FileName = Path.GetFileName(file)
            Using resStream As Stream = res.GetResponseStream()
                Using fs As FileStream = New FileStream(file, FileMode.Create)
                    Dim BytesProcessed As Long = 0
                    Dim Buffer As Byte() = New Byte(1024) {}
                    Dim BytesRead As Integer = resStream.Read(Buffer, 0, Buffer.Length)
                    ' The first zero-byte read ends the loop.
                    While BytesRead > 0
                        BytesProcessed = BytesRead + BytesProcessed
                        Application.DoEvents()
                        fs.Write(Buffer, 0, BytesRead)
                        If Not Prog Is Nothing Then
                            ' Setting Value above Maximum throws, so the clamp keeps a body longer
                            ' than Maximum from aborting the download.
                            Prog.Value = CType(Math.Min(BytesProcessed, Prog.Maximum), Integer)
                        End If
                        Dim args As New DownLoadEventArgs(URL, file, FileName, FileLength, BytesProcessed)
                        RaiseEvent ProgressChanged(Me, args)
                        ' A handler sets Cancel to stop the download, which then counts as failed.
                        If args.Cancel Then Return False
                        BytesRead = resStream.Read(Buffer, 0, Buffer.Length)
                        Application.DoEvents()
                    End While
                End Using
            End Using
            ' Reached after both Using blocks have disposed the streams, so the file is closed
            ' when True returns; the early Return False disposes them too.
            Return True
        Catch ex As Exception
            If ShowMessage = True Then
                MessageBox.Show(ex.Message, Language.GetString("Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reports whether any network connection is up, not whether a given URL is reachable.
    ''' </summary>
    Public Shared ReadOnly Property IsConnected() As Boolean
        Get
            Return My.Computer.Network.IsAvailable
        End Get
    End Property
End Class
