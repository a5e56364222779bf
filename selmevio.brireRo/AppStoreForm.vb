Imports selmevio.ndWin32
Imports WindowsMobile
Imports WindowsComputer
Imports System.Web
Imports System.Text
Imports System.Xml
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Form that hosts the store pages in a WebBrowser. It posts device details and the installed app
''' list to the store, intercepts navigations that name downloadable packages or registration
''' actions, and drives the registration flows through the device helpers and the parent form's
''' download form.
''' </summary>
Public Class AppStoreForm
    Inherits selmevio.ndWin32.GuiBaseForm
    ''' <summary>
    ''' Holds a Boolean as its string form. wbWebSite_Navigating converts it back with CType; when
    ''' it is True, that one navigation's URL is treated as empty and the flag is reset to False.
    ''' </summary>
    Private m_updated As String = CStr(False)
    ''' <summary>
    ''' Appended to every download URL that Form1_Click builds, after the file metadata parameters.
    ''' </summary>
    Private m_suffix As String = "&sign=YOUR_SIGN_HERE&return=fp"
    ''' <summary>
    ''' 现在使用的Url
    ''' </summary>
    ''' <remarks></remarks>
    Dim postUrl As String = "http://pc.store.example/soft/all/checkupdate_result.aspx?net=mini&app=soft&controller=wm&action=checkupdate&method=post&imei=" & WindowsMobile.DeviceInformation.Serial
    ''' <summary>
    ''' Target of the POST in SearchSoft.
    ''' </summary>
    Dim m_SearchUrl As String = "http://pc.store.example/soft/all/Search_Result.aspx?net=mini&app=soft&controller=wm&action=search"
    ''' <summary>
    ''' PostSync posts the filtered app list here.
    ''' </summary>
    Dim m_MoveplatUrl As String = "http://pc.store.example/soft/all/MovePlat.aspx?app=api&controller=moveplat"
    ''' <summary>
    ''' RePostData posts here, passing the intercepted URL as continueurl.
    ''' </summary>
    Dim m_ResessionUrl = "http://pc.store.example/soft/all/regsession.aspx?net=mini&app=soft&controller=wm&action=RegSession"
    ''' <summary>
    ''' RunAutoRegisterExe downloads this into the PC suite folder when the local AutoRegister.exe
    ''' is missing or fails the version comparison.
    ''' </summary>
    Dim m_AutoregisterUrl = "http://pc.store.example/Resources/Soft/autoregister.exe"
    ''' <summary>
    ''' Parent AppForm, set in InitControls. Its appInfoList and m_DownloadForm are used by posting
    ''' and navigation handling, so InitControls must run before any of them.
    ''' </summary>
    Private m_AppForm As AppForm = Nothing
    ''' <summary>
    ''' Store URL remembered by GetRegImei in case 4, so that RegisterEvent can later append the
    ''' UserKey the device sends back.
    ''' </summary>
    Private m_RegUrl As String = String.Empty
    ''' <summary>
    ''' DocumentCompleted is hooked by hand here, while the other browser events use Handles. The
    ''' SocketMessage singleton subscription is removed again in AppStoreForm_FormClosing.
    ''' </summary>
    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        AddHandler Me.wbWebSite.DocumentCompleted, AddressOf wbWebSite_DocumentCompleted
        ' The event comes from a shared instance, not from this form, which is why RegisterEvent
        ' checks InvokeRequired and marshals with BeginInvoke.
        AddHandler WindowsMobile.SocketMessage.Instance.RegistereEvent, AddressOf RegisterEvent
    End Sub
    ''' <summary>
    ''' Resolves the parent form before LoadWeb, because PostInformation iterates the parent's
    ''' appInfoList.
    ''' </summary>
    Protected Overrides Sub InitControls()
        MyBase.InitControls()
        PressEscCanClose = False
        m_AppForm = CType(Me.ParentForm, AppForm)
        LoadWeb()
    End Sub

    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()
    End Sub

    Public Sub LoadWeb()
        ' When no network is available nothing is posted and the browser is left as it is.
        If My.Computer.Network.IsAvailable Then
            PostInformation(False)
        End If
    End Sub

    ''' <summary>
    ''' Posts the same device fields as PostInformation plus the URL-encoded keyword, so the search
    ''' results page is rendered for this device and language.
    ''' </summary>
    Public Sub SearchSoft(ByVal key As String)
        Dim szFormat As String
        Dim key2 As String = String.Empty
        szFormat = "src={0}&srcver={1}&phone={2}&psys={3}&psysver={4}&uniqueid={5}&resolution={6}&timestamp={7}"
        ' Param 0 maps to "sp" and any other value to "ppc". The OS version is "major.minor" and
        ' the resolution is "widthxheight", e.g. 240 and 320 give "240x320". The timestamp is
        ' HTML-encoded, not URL-encoded.
        Dim info = String.Format(szFormat, "pandapcsuite", System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion, "wm", IIf(WindowsMobile.DeviceInformation.Param = 0, "sp", "ppc"), WindowsMobile.DeviceInformation.MajorVersion.ToString + "." + WindowsMobile.DeviceInformation.MinorVersion.ToString, WindowsMobile.DeviceInformation.Serial, WindowsMobile.DeviceInformation.CXScreen.ToString + "x" + WindowsMobile.DeviceInformation.CYScreen.ToString, HttpUtility.HtmlEncode(Date.Now.ToString))
        ' Only the field string goes through UrlDecoder.EncodeInfo with -1. The lang and keyword
        ' parameters are appended afterwards, outside that encoding.
        Dim postData As String = UrlDecoder.EncodeInfo(info, -1) & "&lang=" & Resource.GetInstance.CurrentLang.ToLower().Trim() & "&keyword=" & HttpUtility.UrlEncode(key)
        Dim httpHeader As String = "Content-Type: application/x-www-form-urlencoded" & vbLf & vbCr
        Dim postDataBytes() As Byte = Encoding.UTF8.GetBytes(postData)
        wbWebSite.Navigate(m_SearchUrl, key2, postDataBytes, httpHeader)
    End Sub

    ''' <summary>
    ''' Sends the device fields plus the name, identifier and version of each installed app to the
    ''' update check page, which renders the available updates in the browser.
    ''' </summary>
    Friend Sub PostInformation(Optional ByVal repost As Boolean = False)
        Dim szFormat As String
        szFormat = "src={0}&srcver={1}&phone={2}&psys={3}&psysver={4}&uniqueid={5}&resolution={6}&timestamp={7}"

        Dim addInfo As String
        Dim __dllFileName As New Object
        __dllFileName = Application.StartupPath & "\\WindowsMobile.dll"
        Dim blnIsExit As Boolean = False
        blnIsExit = IO.File.Exists(__dllFileName)
        Dim info = String.Format(szFormat, "pandapcsuite", System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion, "wm", IIf(WindowsMobile.DeviceInformation.Param = 0, "sp", "ppc"), WindowsMobile.DeviceInformation.MajorVersion.ToString + "." + WindowsMobile.DeviceInformation.MinorVersion.ToString, WindowsMobile.DeviceInformation.Serial, WindowsMobile.DeviceInformation.CXScreen.ToString + "x" + WindowsMobile.DeviceInformation.CYScreen.ToString, HttpUtility.HtmlEncode(Date.Now.ToString))
        ' Same device description as SearchSoft, encoded the same way, with the language appended.
        addInfo = UrlDecoder.EncodeInfo(info, -1) & "&lang=" & Resource.GetInstance.CurrentLang.ToLower().Trim()

        If (repost) Then
            ' TrimEnd drops any trailing ampersands first, so repost=1 follows exactly one
            ' separator.
            addInfo = addInfo.TrimEnd("&") & "&repost=1"
        End If

        ' i advances for every app in the list, including skipped ones. So softinfo indices can
        ' have gaps: with apps 0 and 2 valid and app 1 lacking a version, the keys are softinfo[0]
        ' and softinfo[2].
        Dim i As Integer = 0
        For Each app As WindowsMobile.AppItem In m_AppForm.appInfoList
            ' Only apps with a nonempty version and identifier are sent. Their names and values
            ' are appended without URL encoding.
            If app.Version.Length > 0 And app.Identifier.Length > 0 Then
                addInfo += String.Format("&softinfo[{0}][name]={1}", i, app.Name)
                addInfo += String.Format("&softinfo[{0}][identifier]={1}", i, app.Identifier)
                addInfo += String.Format("&softinfo[{0}][version]={1}", i, app.Version)
            End If
            i = i + 1
        Next
        Dim httpHeader As String = "Content-Type: application/x-www-form-urlencoded" & vbLf & vbCr
        Dim postDataBytes() As Byte = Encoding.UTF8.GetBytes(addInfo)

        Dim lang As String = Resource.GetInstance.CurrentLang.ToLower.Trim
        If lang.StartsWith("en-") Then
            wbWebSite.Navigate(postUrl, String.Empty, postDataBytes, httpHeader)
        Else
            wbWebSite.Navigate(postUrl, String.Empty, postDataBytes, httpHeader)
        End If
    End Sub

    ''' <summary>
    ''' Describes the current device with the same fields as PostInformation and hands that to
    ''' PostSync as the old phone, so source and target describe this device.
    ''' </summary>
    Friend Sub PostRestore(ByVal xmlAppList As List(Of WindowsMobile.AppItem))
        Dim szFormat As String
        szFormat = "src={0}&srcver={1}&phone={2}&psys={3}&psysver={4}&uniqueid={5}&resolution={6}&timestamp={7}"

        Dim oldphone = String.Format(szFormat, "pandapcsuite", System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion, "wm", IIf(WindowsMobile.DeviceInformation.Param = 0, "sp", "ppc"), WindowsMobile.DeviceInformation.MajorVersion.ToString + "." + WindowsMobile.DeviceInformation.MinorVersion.ToString, WindowsMobile.DeviceInformation.Serial, WindowsMobile.DeviceInformation.CXScreen.ToString + "x" + WindowsMobile.DeviceInformation.CYScreen.ToString, HttpUtility.HtmlEncode(Date.Now.ToString))
        PostSync(xmlAppList, oldphone)
    End Sub

    ''' <summary>
    ''' Keeps the apps from xmlAppList that are not already on the device at the same version, then
    ''' posts old and new device descriptions and the remaining apps to the MovePlat page.
    ''' </summary>
    Friend Sub PostSync(ByVal xmlAppList As List(Of WindowsMobile.AppItem), ByVal oldphone As String)
        ' Apps currently installed on the device, compared by identifier and version below.
        Dim devApps As Object = AppDevice.GetApps()

        Dim apps As New List(Of WindowsMobile.AppItem)
        ' Each app is added first and removed again only if the device has the same identifier at
        ' the same version. A differing version exits the inner loop and leaves the app in; no
        ' match also leaves it in. E.g. list {A 1.0, B 2.0} and device {A 1.0, B 1.5} keep only B.
        For Each pcapp In xmlAppList
            apps.Add(pcapp)
            For Each devapp As AppItem In devApps
                If devapp.Identifier = pcapp.Identifier Then
                    If devapp.Version <> pcapp.Version Then Exit For
                    apps.Remove(pcapp)
                    Exit For
                End If
            Next
        Next

        Dim szFormat As String
        ' Unlike the other field strings, resolution here uses two placeholders joined by a
        ' literal "x". The version comes from My.Application instead of the executable's file
        ' version, and psys is always "ppc".
        szFormat = "src={0}&srcver={1}&phone={2}&psys={3}&psysver={4}&uniqueid={5}&resolution={6}x{7}&timestamp={8}"

        Dim addInfo = String.Format(szFormat, "pandapcsuite", My.Application.Info.Version.ToString(4), "wm", "ppc", WindowsMobile.DeviceInformation.MajorVersion.ToString + "." + WindowsMobile.DeviceInformation.MinorVersion.ToString, WindowsMobile.DeviceInformation.Serial, WindowsMobile.DeviceInformation.CXScreen.ToString, WindowsMobile.DeviceInformation.CYScreen.ToString, HttpUtility.HtmlEncode(Date.Now.ToString))

        ' With no old phone given, a fixed description is used as the source: iphonepcsuite, zero
        ' version and id, empty psys and 320x480.
        If oldphone Is Nothing Then
            Dim val = "0"
            Dim val2 = val
            szFormat = "src={0}&srcver={1}&phone={2}&psys={3}&psysver={4}&uniqueid={5}&resolution={6}&timestamp={7}"
            oldphone = String.Format(szFormat, "iphonepcsuite", My.Application.Info.Version.ToString(4), "iphone", "", val, val2, "320x480", HttpUtility.HtmlEncode(Date.Now.ToString))
        End If
        ' UrlDecoder.GetPhoneDataEx combines the old and new device strings into one post body.
        addInfo = UrlDecoder.GetPhoneDataEx(oldphone, addInfo)
        addInfo += "&charset=utf-8"
        Dim szFormat2 = ("&softinfo[{0}][name]={1}&softinfo[{0}][identifier]={2}&softinfo[{0}][version]={3}")
        Dim i As Integer = 0

        ' Indices here are contiguous, because every app left after filtering is posted.
        For Each app As WindowsMobile.AppItem In apps
            addInfo += String.Format(szFormat2, i, app.Name, app.Identifier, app.Version)
            i = i + 1
        Next

        Dim postDataBytes() As Byte = Encoding.UTF8.GetBytes(addInfo)
        wbWebSite.Navigate(m_MoveplatUrl, String.Empty, postDataBytes, "Content-Type: application/x-www-form-urlencoded" & vbLf & vbCr)
    End Sub

    ''' <summary>
    ''' Runs for each document the browser finishes loading. If the page has an element with id
    ''' "download", its click is routed to Form1_Click.
    ''' </summary>
    Private Sub wbWebSite_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        Dim ele As HtmlElement = wbWebSite.Document.GetElementById("download")
        If ele IsNot Nothing Then
            AddHandler ele.Click, AddressOf Form1_Click
        End If
    End Sub

    ''' <summary>
    ''' Detaches itself first, so each attachment handles one click. It then asks the page script
    ''' GetXml for the chosen items, hands each one to the download form and finally reloads the
    ''' update list.
    ''' </summary>
    Private Sub Form1_Click(ByVal sender As Object, ByVal e As HtmlElementEventArgs)
        RemoveHandler Me.wbWebSite.Document.GetElementById("download").Click, AddressOf Form1_Click
        ' TryCast gives Nothing when the script result is not a string, and the check below treats
        ' that like an empty result.
        Dim s As String = TryCast(Me.wbWebSite.Document.InvokeScript("GetXml"), String)
        If Not String.IsNullOrEmpty(s) Then
            Dim doc As XmlDocument = New XmlDocument()
            Try
                Dim nodeList As XmlNodeList
                doc.Load(New StringReader(s))
                ' Expects a root "content" element whose children each hold id, name, identifier,
                ' version, psys, infoupt_time, ext and url elements. Other child names fall to
                ' Case Else and are ignored.
                nodeList = doc.SelectSingleNode("content").ChildNodes
                Dim downUrl As String = String.Empty
                For Each node As XmlNode In nodeList
                    Dim iAppFileinfo As WindowsMobile.AppFileItem = New WindowsMobile.AppFileItem()
                    For Each element As XmlNode In node
                        Dim xe As XmlElement = CType(element, XmlElement)
                        Select Case xe.Name.ToLower()
                            Case "id"
                                ' CInt throws on a non-numeric id. Unlike infoupt_time, there is
                                ' no local catch, so the outer handlers decide.
                                iAppFileinfo.ID = CInt(xe.InnerText)
                            Case "name"
                                iAppFileinfo.Name = xe.InnerText
                            Case "identifier"
                                iAppFileinfo.Identifier = xe.InnerText
                            Case "version"
                                iAppFileinfo.Version = xe.InnerText
                            Case "psys"
                                iAppFileinfo.Param = xe.InnerText
                            Case "infoupt_time"
                                Try
                                    ' A non-numeric update time is swallowed, and UpdateTime keeps
                                    ' whatever value it already had.
                                    iAppFileinfo.UpdateTime = CInt(xe.InnerText)
                                Catch ex As System.Exception
                                End Try
                            Case "ext"
                                iAppFileinfo.Ext = xe.InnerText
                            Case "url"
                                downUrl = xe.InnerText
                            Case Else
                        End Select
                    Next
                    ' e.g. name "Game" and ext "cab" give "Game.cab". The file is placed in the
                    ' temp folder below.
                    iAppFileinfo.FileName = iAppFileinfo.Name & "." & iAppFileinfo.Ext
                    ' The item metadata is appended raw as f_ parameters, followed by m_suffix.
                    downUrl = downUrl & String.Format("&f_name={0}&f_identifier={1}&f_version={2}&f_psys={3}&f_infoupt_time={4}&ext={5}", iAppFileinfo.Name, iAppFileinfo.Identifier, _
                            iAppFileinfo.Version, iAppFileinfo.Param, iAppFileinfo.UpdateTime, iAppFileinfo.Ext) & m_suffix
                    ' Lets pending UI messages run between items.
                    Application.DoEvents()

                    iAppFileinfo.FilePath = Path.GetTempPath() & iAppFileinfo.FileName
                    Dim http As New valtaTia.Http

                    Dim autoInstall As Boolean = False

                    Try
                        ' Exceptions from the download form are swallowed, so one failing item
                        ' does not stop the rest. False is passed here, while wbWebSite_Navigating
                        ' passes True.
                        m_AppForm.m_DownloadForm.DownloadFileFromWeb(downUrl, iAppFileinfo, False)

                    Catch ex As Exception
                    End Try
                Next
            Catch xmlEx As XmlException
            Catch argEx As ArgumentException
            End Try
            ' Reloads the update list after the items are handed off, even when XML or argument
            ' errors were caught.
            PostInformation()
        End If

    End Sub


    Private Function GetPhoneData() As String
        Return ""
    End Function

    Private Function GetSoftInfo() As String
        Return ""
    End Function

    ''' <summary>
    ''' Returns the URL-decoded value of param from the query part. Matching is a substring search
    ''' on the lowercased query, so param must be lowercase, and a longer key can match first: "id="
    ''' also hits inside "uid=1". E.g. "a?x=1&amp;Id=5" with "id" gives "5". Returns empty when
    ''' there is no "?" or it is the first character.
    ''' </summary>
    Private Function GetRequestValue(ByVal url As String, ByVal param As String) As String
        Dim res As String = String.Empty
        If Not String.IsNullOrEmpty(param) Then
            param = IIf(param.EndsWith("=" _
     ), param, param + "=")
            If url.IndexOf("?" _
                           ) > 0 Then
                url = url.Substring(url.IndexOf("?" _
                                                ) + 1).ToLower()
                If url.IndexOf(param) >= 0 Then
                    url = url.Substring(url.IndexOf(param) + param.Length)
                    If url.IndexOf("&") >= 0 Then
                        res = url.Substring(0, url.IndexOf("&"))
                    Else
                        res = url
                    End If
                End If
            End If
        End If
        Return HttpUtility.UrlDecode(res)
    End Function
    ''' <summary>
    ''' 获取POST数据信息
    ''' </summary>
    ''' <param name="url"></param>
    ''' <param name="name"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetPostValue(ByVal url As String, ByVal name As String) As String
        ' Case-insensitive search for the first occurrence of name that is immediately followed by
        ' "=". The raw text up to the next "&" is returned. E.g. "a=1&RegInfo=AB12&b=2" with
        ' "RegInfo" gives "AB12". If that first occurrence is not followed by "=", the result is
        ' empty, even when a later one is.
        Dim i As Integer = url.ToLower().IndexOf(name.ToLower())
        ' The length check keeps Chars in range when name sits at the very end of the string.
        If Not (i = - 1) AndAlso i + name.Length < url.Length AndAlso CStr(url.Chars(i + (name.Length))) = "=" Then
            Dim _v As String = url.Substring(i)
            Dim keyValues As String() = _v.Split(New [Char]() {"&"C}, StringSplitOptions.RemoveEmptyEntries)
            If keyValues.Length > 0 Then
                Dim _key As String = keyValues(0)
                Dim pos As Integer = _key.IndexOf("=")
                If Not pos = - 1 Then
                    Dim cmdName As String = _key.Substring(0, pos)
                    ' Substring from pos keeps the "=", and TrimStart removes it along with any
                    ' further leading "=" characters.
                    Dim cmdValue As String = _key.Substring(pos).TrimStart(New [Char]() {"="C})
                    If cmdName.ToLower() = name.ToLower() Then
                        Return cmdValue
                    End If
                End If
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Reads the input as hex pairs, decrypts them with DES using the ASCII bytes of sKey as both
    ''' key and IV, and decodes with the system default code page. Any exception, e.g. from non-hex
    ''' text or a key of the wrong length for DES, yields an empty string.
    ''' </summary>
    Public Shared Function Decrypt(ByVal pToDecrypt As String, ByVal sKey As String) As String
        Try
            Dim des As System.Security.Cryptography.DESCryptoServiceProvider = New System.Security.Cryptography.DESCryptoServiceProvider
            ' Two hex characters per byte: 16 characters give upper = 7, i.e. eight bytes.
            Dim upper As Integer = CInt(pToDecrypt.Length / 2 - 1)
            Dim inputByteArray(upper) As Byte
            Dim x, i As Integer
            For x = 0 To upper
                i = CType(Convert.ToInt32(pToDecrypt.Substring(x * 2, 2), 16), Integer)
                inputByteArray(x) = CType(i, Byte)
            Next

            des.Key = System.Text.ASCIIEncoding.ASCII.GetBytes(sKey)
            des.IV = System.Text.ASCIIEncoding.ASCII.GetBytes(sKey)
            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim cs As System.Security.Cryptography.CryptoStream = New System.Security.Cryptography.CryptoStream(ms, _
                des.CreateDecryptor(), System.Security.Cryptography.CryptoStreamMode.Write)

            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' FlushFinalBlock processes the last block and strips its padding; invalid padding
            ' throws and leads to the empty result.
            cs.FlushFinalBlock()
            Return System.Text.Encoding.Default.GetString(ms.ToArray)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Private Delegate Sub RegisterDelegate(ByVal sender As Object, ByVal args As RegisterInfo)
    ''' <summary>
    ''' Handles the result the device reports for a registration request. It re-queues itself onto
    ''' the UI thread, because it calls page script and shows dialogs.
    ''' </summary>
    Private Sub RegisterEvent(ByVal sender As Object, ByVal args As RegisterInfo)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New RegisterDelegate(AddressOf RegisterEvent), sender, args)
        Else
            Select Case args.ResultID
                ' 0 means the device returned a key. It is appended to m_RegUrl as UserKey, and
                ' the whole URL is lowercased so the "buylistenter=1&" marker can be removed; this
                ' also lowercases the key. The page script ShowLoginDialog then receives the URL.
                Case 0
                    If Not String.IsNullOrEmpty(args.ResultStr) Then
                        Dim url As String = String.Concat(m_RegUrl, "&UserKey=", args.ResultStr)
                        url = url.ToLower.Replace("buylistenter=1&", String.Empty)
                        Me.wbWebSite.Document.InvokeScript("ShowLoginDialog", New Object() {url})
                    End If
                ' 1000 shows the device's own text as an error. Any other code shows a generic
                ' failure message.
                Case 1000
                    If Not String.IsNullOrEmpty(args.ResultStr) Then
                        MessageBox.Show(args.ResultStr, Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Case Else
                    MessageBox.Show(Resource.GetInstance().GetString("Application.Message.HandleFail"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Downloads the registration script and fills in the install path and code. It ensures
    ''' AutoRegister.exe exists on PC and device, copies both to the device root and launches it
    ''' there. Returns True only when that launch call is reached.
    ''' </summary>
    Public Function RunAutoRegisterExe(ByVal item As AppItem, ByVal scriptUrl As String, ByVal scriptVersion As String, Optional ByVal regCode As String = "") As Boolean

        Dim down As New DownLoad()
        ' GetTempFileName creates an empty file, so a download that writes nothing is caught by
        ' the length check below.
        Dim tempFile As String = Path.GetTempFileName()


        If down.DownLoadFile(scriptUrl, tempFile) Then
            Dim fs As New FileStream(tempFile, FileMode.Open)
            If fs.Length = 0 Then
                fs.Close()
                Return False
            End If
            ' The upper bound is Length - 1, giving exactly Length bytes for the single Read.
            Dim b(fs.Length - 1) As Byte
            fs.Read(b, 0, b.Length)
            fs.Close()
            Dim script As String = Encoding.UTF8.GetString(b)
            If String.IsNullOrEmpty(script) Then
                Return False
            End If
            ' Without an InstallDir, the method skips everything and falls through to the final
            ' return.
            If Not String.IsNullOrEmpty(item.InstallDir) Then
                ' The install directory gets exactly one trailing backslash, so "\Program
                ' Files\App" and "\Program Files\App\" both become "\Program Files\App\" before
                ' UnifiedPath.
                script = script.Replace("$Path$", DirectoryDevice.UnifiedPath(item.InstallDir.Trim("\"c) + "\")).Replace("$RegCode$", regCode)

                Dim name As String = Path.GetTempFileName()
                Dim fs2 = New FileStream(name, FileMode.Create)
                ' The filled script is written as UTF-16 (Encoding.Unicode), whatever encoding the
                ' download used.
                Dim sw = New StreamWriter(fs2, Encoding.Unicode)
                sw.WriteLine(script)
                sw.Close()
                fs2.Close()


                Dim tmpComputeAutoRegisterPath As String
                Dim tmpDeviceAutoRegisterPath As String
                Dim tmpDeviceRegisterScriptPath As String

                ' tmpComputerVersion stays empty when the PC copy is missing, which turns off the
                ' device version comparison below.
                tmpComputeAutoRegisterPath = ComputerFolder.PCSuitePath & "AutoRegister.exe"
                tmpDeviceAutoRegisterPath = "\AutoRegister.exe"
                tmpDeviceRegisterScriptPath = "\ndRegister.txt"
                Dim tmpComputerVersion As String = String.Empty
                Dim tmpDeviceVersion As String = String.Empty
                Dim tmpDevice As New FileHelper
                Dim isCopyToComputer As Boolean = False


                If Not (System.IO.File.Exists(tmpComputeAutoRegisterPath)) Then
                    isCopyToComputer = True
                Else
                    tmpComputerVersion = FileComputer.GetAppVersion(tmpComputeAutoRegisterPath)
                    ' When CompareVersion(local, required) returns False, a fresh copy is
                    ' downloaded over the local file.
                    If Not FileComputer.CompareVersion(tmpComputerVersion, scriptVersion) Then

                        isCopyToComputer = True
                    End If

                End If

                If isCopyToComputer Then
                    If Not down.DownLoadFile(m_AutoregisterUrl, tmpComputeAutoRegisterPath) Then
                        MessageBox.Show(Resource.GetInstance().GetString("Application.Message.NoNetConnect"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If
                End If
                Dim isCopyToDevice As Boolean = False
                If Not (WindowsMobile.FileDevice.Exists(tmpDeviceAutoRegisterPath)) Then
                    isCopyToDevice = True
                Else
                    tmpDeviceVersion = WindowsMobile.FileDevice.GetAppVersion(tmpDeviceAutoRegisterPath)

                    ' The device copy is replaced only when both versions are known and the
                    ' comparison fails. A device copy without a readable version is kept.
                    If Not String.IsNullOrEmpty(tmpDeviceVersion) And Not String.IsNullOrEmpty(tmpComputerVersion) Then
                        If Not FileComputer.CompareVersion(tmpDeviceVersion, tmpComputerVersion) Then
                            isCopyToDevice = True
                        End If
                    End If

                End If
                If isCopyToDevice AndAlso Not tmpDevice.CopyToDevice(tmpComputeAutoRegisterPath, tmpDeviceAutoRegisterPath) Then
                    MessageBox.Show(Resource.GetInstance().GetString("Application.Message.NoScript"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If


                ' Or evaluates both sides, so the script copy is attempted even when the
                ' executable is absent on the device. Either failure aborts.
                If Not WindowsMobile.FileDevice.Exists(tmpDeviceAutoRegisterPath) Or Not tmpDevice.CopyToDevice(name, tmpDeviceRegisterScriptPath) Then
                    MessageBox.Show(Resource.GetInstance().GetString("Application.Message.NoMachineCode"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                ' The device process receives "runscript|" followed by the script path as its
                ' command line.
                Device.Instance.RAPI.CreateProcess(tmpDeviceAutoRegisterPath, "runscript|" + tmpDeviceRegisterScriptPath)
                Return True
            End If
        End If
        ' Reached when the script download fails or InstallDir is empty. The function's result
        ' variable has not been assigned on those paths, so this returns False.
        Return RunAutoRegisterExe

    End Function

    ''' <summary>
    ''' Picks how to get the user key from UserKeyType. 1 uses the device serial; 2 needs an owner
    ''' name, then also uses the serial; 3 navigates straight to strUrl; 4 runs the auto-register
    ''' script and leaves the answer to RegisterEvent. Only 1 and 2 end in ShowLoginDialog here.
    ''' </summary>
    Public Sub GetRegImei(ByVal reginfo As String, ByVal strUrl As String, ByVal item As AppItem)

        Dim num As String = GetPostValue(reginfo, "UserKeyType")

        Dim res As String = String.Empty
        Select Case num
            Case "1" 'imei
                If String.IsNullOrEmpty(WindowsMobile.DeviceInformation.Serial) Then
                    MessageBox.Show(Resource.GetInstance().GetString("Application.Message.NotGetCode"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    res = WindowsMobile.DeviceInformation.Serial
                End If

            Case "2" 'username

                ' With no owner name set, the user is asked for one and it is written to the
                ' device. ClearAllInfo runs after a successful write, before OwnerName is read
                ' again below.
                If String.IsNullOrEmpty(WindowsMobile.DeviceInformation.OwnerName) Then

                    Dim _ned = New WindowsCommon.EditLabelForm()

                    _ned.LabelInfo = Resource.GetInstance().GetString("Application.Label.NameInfo")

                    _ned.TxtNote = Resource.GetInstance().GetString("Application.Message.SetNameInfo")

                    _ned.IsEmpty = False

                    If DialogResult.OK = _ned.ShowDialog() Then

                        Dim name As String = _ned.TxtBoxInfo

                        If WindowsMobile.AutoRegister.SetOwnerName(name) Then
                            WindowsMobile.DeviceInformation.ClearAllInfo()
                        End If

                    End If
                End If
                ' The key sent is still the serial; the owner name only has to exist.
                If Not String.IsNullOrEmpty(WindowsMobile.DeviceInformation.OwnerName) Then
                    res = WindowsMobile.DeviceInformation.Serial
                Else
                    MessageBox.Show(Resource.GetInstance().GetString("Application.Message.NameInfoEmpty"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Case "3"
                Dim httpheader As String = "Content-Type: application/x-www-form-urlencoded" & vbLf & vbCr

                ' Lowercasing both the URL and the marker makes the Replace case-insensitive. No
                ' post data is sent.
                Me.wbWebSite.Navigate(strUrl.ToLower.Replace("BuyListenter=1&".ToLower, String.Empty), String.Empty, Nothing, httpheader)
                Return
            Case "4"
                If DialogResult.OK <> MessageBox.Show(Resource.GetInstance().GetString("Application.Message.IsContunueGetCode"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) Then
                    Return
                End If
                ' The version parameter is read under the key "SpriteVersion", as in SetRegCode.
                Dim scriptUrl As String = HttpUtility.UrlDecode(GetPostValue(reginfo, "ScriptUrl"))
                Dim scriptVersion As String = HttpUtility.UrlDecode(GetPostValue(reginfo, "SpriteVersion"))
                ' Stored so RegisterEvent can build the ShowLoginDialog URL when the device
                ' replies.
                m_RegUrl = strUrl
                ' The Boolean result is not used; failing paths have already shown their own
                ' message.
                RunAutoRegisterExe(item, scriptUrl, scriptVersion)
                Return

        End Select

        ' An empty res, after an error message or an unknown type, ends without calling the page.
        If Not String.IsNullOrEmpty(res) Then
            Dim url As String = String.Concat(strUrl, "&UserKey=", res)
            url = url.ToLower.Replace("buylistenter=1&", String.Empty)
            Me.wbWebSite.Document.InvokeScript("ShowLoginDialog", New Object() {url})
        End If

    End Sub

    ''' <summary>
    ''' Applies a registration code according to RegType. 2 writes the code directly with
    ''' AutoRegister.SetRegisterCode, and 3 runs the device script with it; both ask for
    ''' confirmation first. Type 1 and any other value do nothing.
    ''' </summary>
    Public Sub SetRegCode(ByVal reginfo As String, ByVal item As AppItem)

        Dim regType As String = GetPostValue(reginfo, "RegType")

        Select Case regType
            Case "1"


            Case "2"
                Dim regCode As String = HttpUtility.UrlDecode(GetPostValue(reginfo, "RegCode"))
                Dim identifier As String = item.Identifier
                ' The success text is expected to contain a {0} placeholder, which receives the
                ' code. The user confirms before regCode and identifier are validated.
                Dim msg As String = String.Format(Resource.GetInstance().GetString("Application.Message.ExchangeSuccess") + vbCrLf + vbCrLf + Resource.GetInstance().GetString("Application.Message.IsAutoEnrol"), regCode.ToString())
                If DialogResult.OK <> MessageBox.Show(msg, Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) Then
                    Return
                End If
                If String.IsNullOrEmpty(regCode) Or String.IsNullOrEmpty(identifier) Then
                    MessageBox.Show(Resource.GetInstance().GetString("Application.Message.InfoNoComplete"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                Dim autoReg = New WindowsMobile.AutoRegister()
                If autoReg.SetRegisterCode(item.Identifier, regCode) Then
                    Dim msgInfo As String = Resource.GetInstance().GetString("Application.Message.CodeSuccess")
                    ' Name takes priority over AppName in the success message. Without either, a
                    ' generic rerun message replaces it.
                    If Not String.IsNullOrEmpty(item.Name) Then
                        msgInfo = String.Format(msgInfo, item.Name)
                    ElseIf Not String.IsNullOrEmpty(item.AppName) Then
                        msgInfo = String.Format(msgInfo, item.AppName)
                    Else
                        msgInfo = Resource.GetInstance().GetString("Application.Message.Rerun")
                    End If
                    MessageBox.Show(msgInfo, Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "3"
                Dim regCode As String = HttpUtility.UrlDecode(GetPostValue(reginfo, "RegCode"))

                If String.IsNullOrEmpty(regCode) Then
                    MessageBox.Show(Resource.GetInstance().GetString("Application.Message.ExchangeFail"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Question)
                    Return
                End If
                Dim msg As String = String.Format(Resource.GetInstance().GetString("Application.Message.ExchangeSuccess") + vbCrLf + vbCrLf + Resource.GetInstance().GetString("Application.Message.IsAutoEnrol"), regCode.ToString())
                If DialogResult.OK <> MessageBox.Show(msg, Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) Then
                    Return
                End If

                Dim scriptUrl As String = HttpUtility.UrlDecode(GetPostValue(reginfo, "ScriptUrl"))
                Dim scriptVersion As String = HttpUtility.UrlDecode(GetPostValue(reginfo, "SpriteVersion"))
                ' regCode replaces $RegCode$ in the downloaded script.
                RunAutoRegisterExe(item, scriptUrl, scriptVersion, regCode)
        End Select

    End Sub


    ''' <summary>
    ''' Runs before each navigation. It first refreshes account state from the store cookie named by
    ''' the query's imei value, then dispatches on the URL. f=2 reposts through the session page,
    ''' and a URL that AppFileItem accepts becomes a download. The BuyListenter and RegListenter
    ''' controller URLs start the registration flows; anything else navigates normally.
    ''' </summary>
    Private Sub wbWebSite_Navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles wbWebSite.Navigating
        If Not String.IsNullOrEmpty(e.Url.PathAndQuery) Then
            ' GetQurey returns the text after the first "?". Without one, it returns Nothing,
            ' which IsNullOrEmpty treats as empty.
            Dim cookieStr As String = GetQurey(e.Url.PathAndQuery)
            If Not String.IsNullOrEmpty(cookieStr) Then
                Const _LEN As Integer = 1000
                Dim str As New StringBuilder(_LEN)
                Dim _imei As String = GetValue(cookieStr, "imei", "&"c)
                Dim _pcLoginUrl As String = GetValue(cookieStr, "pcLoginUrl", "&"c)
                ' The cookie value is split on "&" and read by position, so at least four parts
                ' are expected. Part 1 must be exactly "islogin=1" for a logged-in state; parts 2
                ' and 3 hold the nickname and uid after their "=".
                If ResourceDll.ResourceCookie.InternetGetCookie("http://store.example", _imei, str, _LEN) Then
                    Dim strs() As String = str.ToString().Split("&"c)
                    ResourceDll.Account.IsLogin = IIf(strs(1) = "islogin=1", True, False)
                    Dim s1 As String = strs(2)
                    ResourceDll.Account.NickName = s1.Split("=")(1)
                    Dim s2 As String = strs(3)
                    ResourceDll.Account.Uid = s2.Split("=")(1)
                    If Not String.IsNullOrEmpty(ResourceDll.Account.Uid) Then
                        ' Scores are fetched only when a uid was read.
                        ResourceDll.Account.TotolScore = ResourceDll.ResourceCookie.GetUserInfo("http://pc.store.example/ScoreGetting.aspx?uid={0}", ResourceDll.Account.Uid, "total")
                        ResourceDll.Account.Available = ResourceDll.ResourceCookie.GetUserInfo("http://pc.store.example/ScoreGetting.aspx?uid={0}", ResourceDll.Account.Uid, "available")
                    End If
                End If
            End If

        End If
        ' While m_updated is True, the URL is treated as empty, so this navigation skips every
        ' check below. The flag is then cleared for the next one.
        Dim url As String = CStr(IIf(CType(m_updated, Boolean), String.Empty, e.Url.OriginalString))
        If CType(m_updated, Boolean) Then
            m_updated = CStr(False)
        End If
        Dim f As String = UrlDecoder.GetValue(url, "f", "&"c)
        If url <> String.Empty Then

            If f = "2" Then

                ' RePostData starts a new navigation that carries this URL as continueurl.
                RePostData(url)
                Return
            End If
            ' AppFileItem parses the URL, and UrlCorrect decides whether it names a downloadable
            ' package.
            Dim fileInfo = New AppFileItem(url)

            If fileInfo.UrlCorrect Then
                ' Cancelling before the hand-off stops the browser from opening the file itself.
                ' The progress bar is shown while the download form takes over.
                e.Cancel = True
                Me.prgSingle.Visible = True
                Application.DoEvents()
                Dim http = New valtaTia.Http()
                Dim autoInstall As Boolean = False

                Try
                    m_AppForm.m_DownloadForm.DownloadFileFromWeb(url, fileInfo, True)
                Catch ex As Exception
                End Try
                Me.prgSingle.Visible = False

                Return
            End If

            ' Both sides are lowercased, so the controller match ignores case.
            Dim pos As Integer = url.ToLower().IndexOf("Controller.ashx?BuyListenter=1".ToLower())
            If pos <> - 1 Then
                e.Cancel = True
                ' RegInfo holds hex-encoded DES data. Once decrypted, it is itself a key=value
                ' string read with GetPostValue.
                Dim regInfo As String = GetPostValue(url, "RegInfo")
                '解密
                Dim data = Decrypt(regInfo, "YOUR_KEY")

                Dim downUrlEncode As String = GetPostValue(data, "DownUrl")


                Dim downUrl = HttpUtility.UrlDecode(downUrlEncode)
                ' The identifier comes from the f_Identifier parameter inside the decoded DownUrl
                ' and is compared in lowercase.
                Dim need As String = HttpUtility.UrlDecode(GetPostValue(downUrl, "f_Identifier")).ToLower()

                For Each app As AppItem In m_AppForm.appInfoList
                    If app.Identifier.ToLower() = need Then
                        GetRegImei(data, url, app)
                        Return
                    End If
                Next

                ' When the app is not installed, the user is offered an install from DownUrl.
                ' After a successful install, the app list is reloaded from the device and
                ' searched again.
                If Not String.IsNullOrEmpty(downUrl) AndAlso DialogResult.OK = MessageBox.Show(Resource.GetInstance().GetString("Application.Message.IsInstall"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question) Then
                    Dim app As New AppFileItem(downUrl)
                    If app.UrlCorrect Then

                        If WindowsCommon.AppInstall.Install(app, True) Then
                            ' Replaces the parent's list, so later lookups and PostInformation see
                            ' the new app.
                            m_AppForm.appInfoList = WindowsMobile.AppDevice.GetApps()
                            For Each item As AppItem In m_AppForm.appInfoList
                                If item.Identifier.ToLower = need Then
                                    GetRegImei(data, url, item)
                                    Return
                                End If
                            Next
                        End If
                        ' The package file is deleted when installing failed or the app was still
                        ' not found. The Return above skips this on success.
                        Try
                            System.IO.File.Delete(app.FilePath)
                        Catch ex As System.Exception
                        End Try
                    End If
                End If
            End If

            ' Also reached after the BuyListenter branch when that branch did not return. No
            ' Cancel is set for this case.
            pos = url.ToLower().IndexOf("Controller.ashx?RegListenter=1".ToLower())
            If pos <> - 1 Then
                Dim regInfo As String = GetPostValue(url, "RegInfo")

                Dim data = Decrypt(regInfo, "YOUR_KEY")
                ' SoftIdentifier is read from the decrypted data and compared in lowercase with
                ' the installed identifiers.
                Dim need As String = HttpUtility.UrlDecode(GetPostValue(data, "SoftIdentifier")).ToLower()
                For Each app In m_AppForm.appInfoList
                    If app.Identifier.ToString.ToLower = need Then
                        SetRegCode(data, app)
                        Return
                    End If
                Next
                ' No installed app matches the identifier, so the login failure message is shown.
                MessageBox.Show(Resource.GetInstance().GetString("Application.Message.LoginFail"), Resource.GetInstance().GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If


    End Sub

    ''' <summary>
    ''' While a page loads, row 1 of the layout is shown 23 pixels high with the URL and progress. A
    ''' non-positive maximum collapses that row to zero height.
    ''' </summary>
    Private Sub wbWebSite_ProgressChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserProgressChangedEventArgs) Handles wbWebSite.ProgressChanged
        If e.MaximumProgress > 0 Then
            If e.CurrentProgress >= 0 Then
                ndLayout.RowStyles(1).SizeType = SizeType.Absolute
                ndLayout.RowStyles(1).Height = 23
                lbl_info.Text = MyResource.GetString("Application.Label.VisitingWeb")
                ' sender is typed Object, so Url is resolved by late binding.
                If sender.Url() IsNot Nothing Then
                    lbl_info.Text &= sender.Url.ToString()
                End If

                prgSingle.Maximum = e.MaximumProgress
                prgSingle.Value = e.CurrentProgress
            End If
        Else
            ndLayout.RowStyles(1).SizeType = SizeType.Absolute
            ndLayout.RowStyles(1).Height = 0
        End If
    End Sub

    ''' <summary>
    ''' The IndexOf call runs before the null check, so callers pass a non-empty string, as
    ''' wbWebSite_Navigating does.
    ''' </summary>
    Private Function GetQurey(ByVal strUrl As String) As String
        Dim i As Integer = strUrl.IndexOf("?"c)
        If (Not String.IsNullOrEmpty(strUrl)) AndAlso (Not (i = - 1)) Then _
                Return strUrl.Substring(i + 1)
    End Function

    ''' <summary>
    ''' Returns the value of the first segment whose trimmed text starts with key=
    ''' (case-insensitive) and has at least one character after it. E.g. "a=1&amp; imei=42" with
    ''' "imei" gives "42", while "imei=" alone gives empty. An empty key returns src.
    ''' </summary>
    Private Function GetValue(ByVal src As String, ByVal key As String, ByVal spliter As Char) As String
        If String.IsNullOrEmpty(src) Then
            Return String.Empty
        End If
        If String.IsNullOrEmpty(key) Then
            Return src
        End If


        Dim strs() As String = src.Split(spliter)

        Dim s As String

        For i As Integer = 0 To strs.Length - 1
            s = strs(i)
            If s.Trim.StartsWith(key + "=", StringComparison.CurrentCultureIgnoreCase) AndAlso _
               s.Trim.Length > key.Length + 1 Then
                Return s.Trim.Substring(key.Length + 1)
            End If
        Next
        Return String.Empty
    End Function



    ''' <summary>
    ''' Rebuilds the form's region from the background whenever the browser is resized.
    ''' </summary>
    Private Sub wbWebSite_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles wbWebSite.Resize
        BitmapRegion.CreateControlRegion(Me, Me.ndGuiBackground)
    End Sub

    ''' <summary>
    ''' Posts the phone data from UrlDecoder.GetPhoneData, the URL-encoded original URL as
    ''' continueurl, and the language to the session page.
    ''' </summary>
    Private Sub RePostData(ByVal strUrl As String)
        Dim postData As Object
        Dim additionHeader As String = String.Empty
        Dim httpHeader As String = "Content-Type: application/x-www-form-urlencoded" & vbLf & vbCr
        Dim info As String

        info = String.Format("{0}&continueurl={1}&lang={2}", UrlDecoder.GetPhoneData(WindowsMobile.DeviceInformation.MajorVersion.ToString + "." + WindowsMobile.DeviceInformation.MinorVersion.ToString, WindowsMobile.DeviceInformation.Serial), HttpUtility.UrlEncode(strUrl), Resource.GetInstance.CurrentLang.ToLower().Trim())


        postData = Encoding.UTF8.GetBytes(info)
        wbWebSite.Navigate(m_ResessionUrl, additionHeader, postData, httpHeader)

    End Sub
    ''' <summary>
    ''' Unsubscribes from the shared SocketMessage, so the singleton no longer calls RegisterEvent
    ''' on a closed form.
    ''' </summary>
    Private Sub AppStoreForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        RemoveHandler WindowsMobile.SocketMessage.Instance.RegistereEvent, AddressOf RegisterEvent
    End Sub

End Class
