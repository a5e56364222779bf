' Application-wide paths and helpers: folder fields derived from the application's directory,
' creation of the backup and temp folders, conversions between dates and second counts from a
' fixed epoch, text helpers, and loading a class from a DLL by reflection. Module fields
' initialize in declaration order, so each path may build on the ones declared above it.
Imports System.Xml
Imports System.Reflection
Imports PriviZo.SDK.Utility.Common

''' <summary>
''' 公共属性
''' </summary>
''' <remarks> 
''' </remarks>
Public Module PublicModule
    ''' <summary>
    ''' 程序主目录
    ''' </summary>
    ''' <remarks></remarks>
    Public gstrAppFolder As String = My.Application.Info.DirectoryPath & IIf(My.Application.Info.DirectoryPath.EndsWith("\"), "", "\")
    ''' <summary>
    ''' 程序的备份目录
    ''' </summary>
    ''' <remarks></remarks>
    Public gstrBackupFolder As String = gstrAppFolder & "Backup\"

    ''' <summary>
    ''' 系统临时目录
    ''' </summary>
    ''' <remarks></remarks>
    Public gstrTempFolder As String = My.Computer.FileSystem.SpecialDirectories.Temp & IIf(My.Computer.FileSystem.SpecialDirectories.Temp.EndsWith("\"), "", "\") & "Panda PC Suite\"

    ''' <summary>
    ''' Updater.exe的路径
    ''' </summary>
    ''' <remarks></remarks>
    Public gstrUpdater As String = gstrAppFolder & "AutoUpgrade.exe"

    Public gstrNewUpdater As String = gstrAppFolder & "Updater\AutoUpgrade.exe"

    ''' <summary>
    ''' PhoneDaemon.exe的路径
    ''' </summary>
    ''' <remarks></remarks>
    Public gstrPhoneDaemon As String = gstrAppFolder & "PhoneDaemon.exe"


    Public gblnTQServerInstallStillOnProcess As Boolean = False

    ''' <summary>
    ''' 检查和创建其它的目录
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckFolder() As Boolean
        Dim blnResult As Boolean = False
        ' The backup folder is created first; if that throws, the temp folder is not attempted and
        ' False is returned.
        Try
            '创建备份目录
            If My.Computer.FileSystem.DirectoryExists(gstrBackupFolder) = False Then My.Computer.FileSystem.CreateDirectory(gstrBackupFolder)
            '创建临时目录
            If My.Computer.FileSystem.DirectoryExists(gstrTempFolder) = False Then My.Computer.FileSystem.CreateDirectory(gstrTempFolder)
            blnResult = True
        Catch ex As Exception
            blnResult = False
        End Try
        Return blnResult

    End Function

    ''' <summary>
    ''' Counts whole seconds from the default epoch: a time 90 seconds after it gives 90, and a time
    ''' before it gives a negative count.
    ''' </summary>
    Public Function GetPhoneTime(ByVal date_time As Date) As Integer
        Return GetPhoneTime(date_time, CDate("2001-01-01 08:00"))
    End Function

    Public Function GetPhoneTime(ByVal date_time As Date, ByVal standard_time As Date) As Integer
        ' DateDiff returns a Long, and converting it to Integer throws OverflowException for spans
        ' beyond about 68 years (2,147,483,647 seconds).
        Return DateDiff(DateInterval.Second, standard_time, date_time)
    End Function

    ''' <summary>
    ''' Inverse of GetPhoneTime with the same epoch, so a time that falls on a whole second
    ''' round-trips unchanged.
    ''' </summary>
    Public Function GetPcTime(ByVal date_integer As Integer) As Date
        Return GetPcTime(date_integer, CDate("2001-01-01 08:00"))
    End Function

    Public Function GetPcTime(ByVal date_integer As Integer, ByVal standard_time As Date) As Date
        Return DateAdd(DateInterval.Second, date_integer, standard_time)
    End Function

    ''' <summary>
    ''' 获取XML字符串中key对应的value
    ''' </summary>
    ''' <param name="xmlText">XML文本</param>
    ''' <param name="xmlKey">Key值</param>
    ''' <returns>返回value</returns>
    ''' <remarks></remarks>
    Public Function SearchXmlByKey(ByVal xmlText As String, ByVal xmlKey As String) As String
        Dim strResult As String = ""
        Dim lngStart, lngEnd As Integer

        lngStart = 0 : lngEnd = 0
        ' This is a plain text search, not XML parsing: it finds the first case-sensitive match of
        ' xmlKey, then the next <string>, then the next </string>. Any missing piece gives an
        ' empty string.
        lngStart = InStr(xmlText, xmlKey, CompareMethod.Binary)
        If lngStart > 0 Then
            lngEnd = InStr(lngStart, xmlText, "<string>", CompareMethod.Binary)
            If lngEnd > lngStart Then
                ' Positions are 1-based: for "<key>Ver</key><string> 1.2 </string>" and key "Ver",
                ' <string> is at 15, so the value starts at 23. </string> is at 28, so Mid takes 5
                ' characters and Trim leaves "1.2".
                lngEnd = lngEnd + "<string>".Length
                lngStart = InStr(lngEnd, xmlText, "</string>", CompareMethod.Binary)
                If lngStart > lngEnd Then strResult = Mid(xmlText, lngEnd, lngStart - lngEnd)
            End If
        End If
        Return strResult.Trim()

    End Function

    ''' <summary>
    ''' 取po的手机号码
    ''' </summary>
    ''' <param name="number"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function NumberFormat(ByVal number As String) As String
        ' Strips spaces, plus signs, hyphens and parentheses and keeps every other character, so
        ' "+44 (20) 7946-0000" becomes "442079460000".
        number = number.Replace(" ", "")
        number = number.Replace("+", "")
        number = number.Replace("-", "")
        number = number.Replace("(", "")
        number = number.Replace(")", "")
        Return number
    End Function

    ''' <summary>
    ''' 时间格式转换
    ''' </summary>
    ''' <param name="iResource"></param>
    ''' <param name="strTime"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TimerFormat(ByVal iResource As selmevio.ndWin32.Resource, ByVal strTime As String) As String
        Dim strNow As String = Now.ToString("yyyy-MM-dd")

        ' Only the calendar date is compared: a time today gives the CallHistory.Today resource
        ' text plus HH:mm, and other days give yy-MM-dd HH:mm. strTime is parsed with the current
        ' culture, and unparseable text throws.
        If strNow = Convert.ToDateTime(strTime).ToString("yyyy-MM-dd") Then
            Return iResource.GetString("CallHistory.Today") & " " & Convert.ToDateTime(strTime).ToString("HH:mm")
        End If

        Return Convert.ToDateTime(strTime).ToString("yy-MM-dd HH:mm")

    End Function

    Public Function NetworkIsAvailable() As Boolean
        Return My.Computer.Network.IsAvailable
    End Function

    Private Function GetWhatIsNew() As String
        Dim strResult As String = ""
        Dim strFile As String = gstrAppFolder & "History.txt"
        ' Returns an empty string when History.txt is absent; otherwise it returns the whole file,
        ' read with the encoding CheckEncoding picks.
        If My.Computer.FileSystem.FileExists(gstrAppFolder & "History.txt") Then
            Using reader As New IO.StreamReader(strFile, CheckEncoding(strFile))
                strResult = reader.ReadToEnd()
            End Using
        End If
        Return strResult
    End Function

    Public Function CInteger(ByVal value As String) As Integer
        ' Val reads the leading number and ignores the rest, so "12abc" gives 12 and "abc" gives
        ' 0. The Double is then rounded to even, so "2.5" becomes 2 and "3.5" becomes 4.
        Return Val(value)
    End Function

    Public Function LoadClass(ByVal dllfile As String, ByVal ClassName As String, ByVal ParamArray args() As Object) As Object
        Dim obj As Object = Nothing
        Try
            ' Any failure, whether this missing file, a load error or no constructor matching
            ' args, is caught below and yields Nothing.
            If Not My.Computer.FileSystem.FileExists(dllfile) Then Throw New Exception("file not exists.")

            Dim asm As System.Reflection.Assembly = Assembly.LoadFrom(dllfile)
            Dim tp As Type
            For Each tp In asm.GetTypes
                ' Compares simple names, case-insensitive and trimmed, so the first type in
                ' GetTypes order wins whatever its namespace; no match also yields Nothing.
                If tp.Name.ToLower.Trim = ClassName.ToLower.Trim Then
                    obj = Activator.CreateInstance(tp, args)
                    Exit For
                End If
            Next
        Catch ex As Exception
            obj = Nothing
        End Try
        Return obj
    End Function
End Module
