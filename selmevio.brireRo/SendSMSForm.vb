' Runs a form for composing an SMS and picking recipients from contacts or typed numbers, and
' keeps a coloured history of sent and received messages. LoadList fills lvwList with one row per
' contact phone number. Checking a row copies it into lvwSelect through lvwList_ItemChecked, and
' unchecking removes that copy. Typed numbers go straight into lvwSelect. btn_send_Click reads
' lvwSelect, sends one message to every valid number and writes the outcome into txt_History. The
' text boxes show grey placeholder text, and a box counts as empty whenever its ForeColor equals
' emptyColor, whatever text it holds.
Imports selmevio.ndWin32
Imports System.Runtime.InteropServices
Imports WindowsMobile
Imports WindowsComputer

Public Class SendSMSForm
    Inherits GuiBaseForm
    ''' <summary>
    ''' 是否发送短消息
    ''' </summary>
    ''' <remarks></remarks>
    Private mblnIsSendSMS As Boolean = False
    ''' <summary>
    ''' Set nowhere in the shown code.
    ''' </summary>
    Private mstrNumbers As String = ""
    ''' <summary>
    ''' Placeholder texts for the three input boxes, loaded from resources in SetInterface and
    ''' written back whenever a box is left empty.
    ''' </summary>
    Private emptyAdd As String = String.Empty
    Private emptyContent As String = String.Empty
    Private emptySearch As String = String.Empty
    ''' <summary>
    ''' Marks a box as showing its placeholder. Send, character counting and closing all test
    ''' ForeColor against this colour, never the text.
    ''' </summary>
    Private emptyColor As Color = Color.LightGray
    ''' <summary>
    ''' Set when the user confirms closing with unsent text; btn_send_Click checks it before each
    ''' recipient and stops.
    ''' </summary>
    Private bClose As Boolean = False
    ''' <summary>
    ''' Display text given to typed-in numbers in lvwSelect. btn_send_Click compares row text with
    ''' it to tell manual entries from contacts.
    ''' </summary>
    Private DefaultName As String = MyResource.GetString("SendSMS.Message.None")

    ''' <summary>
    ''' When both IDs are set, btn_send_Click deletes this draft through WindowsMobile.SMS.Delete
    ''' before sending.
    ''' </summary>
    Public DraftsSMSID() As Byte
    Public DraftsFolderID() As Byte

    Private iSelectContact As Integer = 0   '记录已选择联系人个数。

#Region "输入法控制"
    ''' <summary>
    ''' IME calls used by OnActivated to switch a full-width input mode back to half-width when the
    ''' form gets focus.
    ''' </summary>
    Public Declare Function ImmGetContext Lib "imm32.dll" (ByVal hwnd As IntPtr) As IntPtr
    Public Declare Function ImmGetOpenStatus Lib "imm32.dll" (ByVal himc As IntPtr) As Boolean
    Public Declare Function ImmSetOpenStatus Lib "imm32.dll" (ByVal himc As IntPtr, ByVal b As Boolean) As Boolean
    Public Declare Function ImmGetConversionStatus Lib "imm32.dll" (ByVal himc As IntPtr, ByRef lpdw As Int32, ByRef lpdw2 As Int32) As Boolean
    Public Declare Function ImmSimulateHotKey Lib "imm32.dll" (ByVal hwnd As IntPtr, ByVal lngHotkey As Int32) As Integer
    Private Declare Function ImmReleaseContext Lib "imm32.dll" (ByVal hwnd As IntPtr, ByVal himc As IntPtr) As Boolean
    ''' <summary>
    ''' Bit tested in the conversion mode and hotkey sent to toggle it, both used only by
    ''' OnActivated.
    ''' </summary>
    Private Const IME_CMODE_FULLSHAPE As Int32 = 8
    Private Const IME_CHOTKEY_SHAPE_TOGGLE As Int32 = 17

#End Region


#Region "构造函数"
    ''' <summary>
    ''' The TextChanged and ItemChecked handlers are attached by code, not by Handles. ItemChecked
    ''' is attached only after LoadList, so filling the contact list raises no selection events.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler txt_SMS.TextChanged, AddressOf txt_SMS_TextChanged
        AddToControl(btn_Exit)
        AddToControl(btnSend)
        GetContactType()
        LoadList(False)
        AddHandler lvwList.ItemChecked, AddressOf lvwList_ItemChecked
    End Sub


    ''' <summary>
    ''' The number is added before the text is set. The text is made black so that it counts as real
    ''' content and not as the placeholder.
    ''' </summary>
    Public Overloads Sub Show(ByVal strTel As String, ByVal stContent As String)
        AddNumber(strTel)
        txt_SMS.ForeColor = Color.Black
        txt_SMS.Text = stContent
        Show()
    End Sub

    ''' <summary>
    ''' Keeps only the characters Char.IsNumber accepts, e.g. "+86 (10) 1234" gives "86101234".
    ''' Contact rows store this as their Tag, and InitContactByType compares against it.
    ''' </summary>
    Private Function GetMatchPhoneNumber(ByVal phoneNumber As String) As String
        Dim sBuilder As New Text.StringBuilder
        For i As Integer = 0 To phoneNumber.Length - 1
            If Char.IsNumber(phoneNumber, i) Then
                sBuilder.Append(phoneNumber.Chars(i))
            End If
        Next
        Return sBuilder.ToString
    End Function

    ''' <summary>
    ''' Tries first to check a matching contact row in lvwList. When there is none, or every match
    ''' is already checked, the number goes into lvwSelect as a manual row with DefaultName as text
    ''' and the raw input as Tag. Returns True on every path, so AddAddressToListView always clears
    ''' the box.
    ''' </summary>
    Public Function AddNumber(ByVal strTel As String) As Boolean
        Dim strNumber As String = WindowsMobile.SMS.GeneralNumber(strTel)
        If Not String.IsNullOrEmpty(strNumber) Then
            For Each lvi As ListViewItem In lvwList.Items
                ' Tags hold digits only, so they are normalized the same way and must equal the
                ' number. The first unchecked match is checked, and ItemChecked copies it into
                ' lvwSelect.
                Dim ret As Integer = If(WindowsMobile.SMS.GeneralNumber(lvi.Tag.ToString) = strNumber, 0, -1)
                If ret <> -1 Then
                    If Not lvi.Checked Then
                        lvi.Checked = True
                        Return True
                    End If
                End If
            Next
        End If
        ' Manual rows use image index 1, while contact rows use image index 0 (set in LoadList).
        Dim lvis As ListViewItem = lvwSelect.Items.Add(DefaultName, DefaultName, 1)
        lvis.Tag = strTel
        lvis.SubItems.Add(strTel)
        lvis.Selected = True
        lvis.EnsureVisible()
        ' Only this path calls LoadLabel here; the checked-row path gets it from
        ' lvwList_ItemChecked.
        LoadLabel()
        Return True
    End Function
    ''' <summary>
    ''' Shows the recipient count. The tip panel appears only when the count goes from 0 to exactly
    ''' 1, because iSelectContact still holds the count from the previous call when it is compared.
    ''' </summary>
    Public Sub LoadLabel()
        LabelSendTo.Text = String.Format(MyResource.GetString("SendSMS.label.SendToAndNum"), _
                                         lvwSelect.Items.Count.ToString)

        If iSelectContact = 0 And lvwSelect.Items.Count = 1 Then
            ndPanel.Visible = True
        End If
        iSelectContact = lvwSelect.Items.Count
    End Sub
#End Region
#Region "列表相关"
    ''' <summary>
    ''' Both lists get the same two columns. SetInterface later replaces their headers with
    ''' localized text by index.
    ''' </summary>
    Protected Overrides Sub InitControls()
        MyBase.InitControls()
        With lvwList
            .Columns.Clear()
            .Columns.Add("Calendar", 80)
            .Columns.Add("Tel", 100)
        End With
        With lvwSelect
            .Columns.Clear()
            .Columns.Add("Calendar", 80)
            .Columns.Add("Tel", 100)
        End With
    End Sub
    ''' <summary>
    ''' The sorter is removed before filling, so rows are not re-sorted on every Add.
    ''' SendSMSForm_Load sorts by the name column afterwards.
    ''' </summary>
    Private Sub LoadList(Optional ByVal orderbyFirstSort As Boolean = True)
        lvwList.Items.Clear()
        ListViewSort(-1, lvwList)
        Dim nameList As New List(Of String)

        ' The eleven contact fields read for each contact, and each non-empty one becomes its own
        ' row.
        Dim phoneType As New ArrayList
        phoneType.Add(PIMPR_CONTACT.HomeTelephoneNumber)
        phoneType.Add(PIMPR_CONTACT.HomeTelephoneNumber2)
        phoneType.Add(PIMPR_CONTACT.HomeFaxNumber)
        phoneType.Add(PIMPR_CONTACT.BusinessTelephoneNumber)
        phoneType.Add(PIMPR_CONTACT.BusinessTelephoneNumber2)
        phoneType.Add(PIMPR_CONTACT.BusinessFaxNumber)
        phoneType.Add(PIMPR_CONTACT.MobileTelephoneNumber)
        phoneType.Add(PIMPR_CONTACT.PagerNumber)
        phoneType.Add(PIMPR_CONTACT.CarTelephoneNumber)
        phoneType.Add(PIMPR_CONTACT.CompanyMainTelephoneNumber)
        phoneType.Add(PIMPR_CONTACT.RadioTelephoneNumber)
        For Each itemContact As KeyValuePair(Of Integer, WindowsMobile.ContactItem) In WindowsComputer.ContactCache.Instance.Contacts
            Dim contact As WindowsMobile.ContactItem = itemContact.Value
            Dim contactName As String = contact.FileAs
            ' Contacts with an empty FileAs are left out of the list entirely.
            If contactName.Length > 0 Then
                For Each pt As Integer In phoneType
                    Dim strNumber As String = contact.GetItem(pt)
                    If Not String.IsNullOrEmpty(strNumber) Then
                        Dim pureNumber As String = GetMatchPhoneNumber(strNumber)
                        ' The row key is name plus digits, the visible text is the name, the Tag
                        ' is the digits and the subitem shows the number as stored.
                        Dim li As ListViewItem = lvwList.Items.Add(contactName & pureNumber, contactName, 0)
                        li.Tag = pureNumber
                        li.SubItems.Add(strNumber)
                    End If
                Next
            End If
        Next
        LabelContact.Text = String.Format(MyResource.GetString("SendSMS.Message.ContactPeopleNumber"), lvwList.Items.Count.ToString)
    End Sub

    ''' <summary>
    ''' Called from another thread, it re-posts itself to the UI thread; on the UI thread it returns
    ''' without doing anything.
    ''' </summary>
    Private Sub cContactManager_ReadCompleted(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New OutDelegate(AddressOf cContactManager_ReadCompleted), sender, e)
        Else
            Return
        End If
    End Sub
    Public Delegate Sub OutDelegate(ByVal sender As Object, ByVal e As System.EventArgs)


    ''' <summary>
    ''' Placeholders are written only into boxes that are still empty, so text set earlier by Show
    ''' is kept. Focus goes to the message box when recipients already exist, otherwise to the
    ''' number box.
    ''' </summary>
    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()
        LabelInfo.Text = Resource.GetInstance.GetString("SMS.Label.ClearInfo")
        LabelSendTo.Text = MyResource.GetString("SendSMS.Label.SendTo")
        LabelContentLenght.Text = MyResource.GetString("SendSMS.Message.NoMessage")
        LabelContact.Text = String.Format(MyResource.GetString("SendSMS.Message.ContactPeopleNumber"), lvwList.Items.Count.ToString)

        btnSend.LabelText = MyResource.GetString("SendSMS.Button.Send")
        btn_Exit.LabelText = MyResource.GetString("Common.Button.Close")
        btnClear.ndText = MyResource.GetString("SendSMS.Button.ClearRecord")
        btnSelectNone.ndText = MyResource.GetString("SendSMS.Button.ClearAll")
        btnSelectAll.ndText = MyResource.GetString("SendSMS.Button.SelectAll")
        lvwSelect.Columns(0).Text = MyResource.GetString("SMS.ListColumn.Calendar")
        lvwSelect.Columns(1).Text = MyResource.GetString("SMS.ListColumn.Tel")
        lvwList.Columns(0).Text = MyResource.GetString("SMS.ListColumn.Calendar")
        lvwList.Columns(1).Text = MyResource.GetString("SMS.ListColumn.Tel")
        Me.Text = MyResource.GetString("SendSMS.Text")
        lblContactType.Text = MyResource.GetString("Contact.Label.ContactGroup")

        emptyAdd = MyResource.GetString("SendSMS.Message.AddPhoneNumber")
        emptySearch = MyResource.GetString("SendSMS.Message.QuickSearch")
        emptyContent = MyResource.GetString("SendSMS.Message.EmptyContent")
        If txt_SMS.Text.Length = 0 Then
            txt_SMS.ForeColor = emptyColor
            txt_SMS.Text = emptyContent
        End If
        If txt_Add.Text.Length = 0 Then
            txt_Add.Text = emptyAdd
            txt_Add.ForeColor = emptyColor
        End If
        If txt_Search.Text.Length = 0 Then
            txt_Search.Text = emptySearch
            txt_Search.ForeColor = emptyColor
        End If
        If lvwSelect.Items.Count > 0 Then
            txt_SMS.Focus()
            Me.ActiveControl = txt_SMS
        Else
            Me.ActiveControl = txt_Add
        End If
    End Sub

    ''' <summary>
    ''' Form_Resize is called at the end so the window region is rebuilt from the newly set
    ''' background image.
    ''' </summary>
    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()
        Me.ndGuiBackground = MyResourceDLL.GetImage("bgr_white")
        btnSend.MouseDownImage = MyResourceDLL.GetImage("button_d")
        btnSend.MouseHoverImage = MyResourceDLL.GetImage("button_h")
        btnSend.MouseLeaveImage = MyResourceDLL.GetImage("button")
        btn_Exit.MouseDownImage = MyResourceDLL.GetImage("button_d")
        btn_Exit.MouseHoverImage = MyResourceDLL.GetImage("button_h")
        btn_Exit.MouseLeaveImage = MyResourceDLL.GetImage("button")
        PictureBoxAdd.Image = MyResourceDLL.GetImage("Add2")
        btnTipClose.ndIconImage = MyResourceDLL.GetImage("TipClose")
        PictureBoxSearch.Image = MyResourceDLL.GetImage("magnifier")
        NdPanel4.BackgroundImage = MyResourceDLL.GetImage("StatusBar_Background")
        btnSelectAll.ndIconImage = MyResourceDLL.GetImage("SelectAll")
        btnSelectAll.ndImageMouseDown = MyResourceDLL.GetImage("ClickMe")
        btnSelectAll.ndImageMouseHover = MyResourceDLL.GetImage("Item_Selected")
        btnSelectAll.ndImageMouseLeave = Nothing
        NdPanel3.BackgroundImage = MyResourceDLL.GetImage("StatusBar_Background")
        btnSelectNone.ndIconImage = MyResourceDLL.GetImage("SelectNone")
        btnSelectNone.ndImageMouseDown = MyResourceDLL.GetImage("ClickMe")
        btnSelectNone.ndImageMouseHover = MyResourceDLL.GetImage("Item_Selected")
        btnSelectNone.ndImageMouseLeave = Nothing

        NdPanel1.BackgroundImage = MyResourceDLL.GetImage("StatusBar_Background")
        btn_send.ndIconImage = MyResourceDLL.GetImage("lightning")
        btn_send.ndImageMouseDown = MyResourceDLL.GetImage("ClickMe")
        btn_send.ndImageMouseHover = MyResourceDLL.GetImage("Item_Selected")
        btnClear.ndIconImage = MyResourceDLL.GetImage("f_del")
        btnClear.ndImageMouseDown = MyResourceDLL.GetImage("ClickMe")
        btnClear.ndImageMouseHover = MyResourceDLL.GetImage("Item_Selected")
        PnlContactType.BackgroundImage = MyResourceDLL.GetImage("StatusBar_Background")
        Form_Resize(Me, New EventArgs)
    End Sub
    '用于在发送短消息中把号码集合传入短消息领域
    Public Function GetNumberArray() As List(Of String)
        ' Returns the Tag of each row in lvwSelect, in list order. Contact rows give digits only,
        ' while manual rows give the text as typed.
        Dim iStringTem As Integer = 0
        Dim List As New List(Of String)
        For Each lvi As ListViewItem In lvwSelect.Items
            List.Add(lvi.Tag)
            iStringTem += 1
        Next
        Return List
    End Function
    Public ReadOnly Property IsSendSMS() As Boolean
        Get
            Return mblnIsSendSMS
        End Get
    End Property

    '该方法将短信添加到历史记录。
    Public Sub AddSmshistory(ByVal smsdata As WindowsMobile.SMSItem)
        ' The time shows without a date when the message is from today. For example, a message at
        ' 09:05:00 today shows "(09:05:00)", and one from an earlier day shows "(yyyy-MM-dd
        ' 09:05:00)".
        Dim StrCurrentTime As String = Now.ToString("yyyy-MM-dd")
        Dim strTime2 As String = String.Empty
        If StrCurrentTime = smsdata.DateTime.ToString("yyyy-MM-dd") Then
            strTime2 = smsdata.DateTime.ToString("(HH:mm:ss)")
        Else
            strTime2 = smsdata.DateTime.ToString("(yyyy-MM-dd HH:mm:ss)")
        End If
        Dim strSmsName As String = smsdata.PhoneName

        Dim StrSmsTelephone As String = String.Empty
        Dim FrontColor = Color.Blue

        ' Sent messages get a "我=>" prefix and a blue header, received ones a green header. The
        ' body always follows in black on its own line.
        If smsdata.IsFromMe Then
            StrSmsTelephone = "我=>" + strSmsName + " " + strTime2

        Else
            StrSmsTelephone = strSmsName + " " + strTime2
            FrontColor = Color.Green
        End If
        AddText2History(StrSmsTelephone, FrontColor, True, True)
        AddText2History(smsdata.MessageBody, Color.Black, False, True)
    End Sub

    ''' <summary>
    ''' stTel may look like "Home" &lt;12345&gt;. The text between the first and last quote is the
    ''' name, and everything after "&lt;" with "&gt;" trimmed is the number. For that input the
    ''' header starts with Home, and without quotes it starts with 12345.
    ''' </summary>
    Public Sub AddSmsMessageInformation(ByVal stTel As String, ByVal stTime As String, ByVal stContent As String)
        Dim StrCurrentTime As String = Now.ToString("yyyy-MM-dd")

        ' An empty time falls back to the current time, shown without a date.
        If stTime.Length > 0 Then
            If StrCurrentTime = Convert.ToDateTime(stTime).ToString("yyyy-MM-dd") Then
                stTime = Convert.ToDateTime(stTime).ToString("(HH:mm:ss)")
            Else
                stTime = Convert.ToDateTime(stTime).ToString("(yyyy-MM-dd HH:mm:ss)")
            End If
        Else
            stTime = Now.ToString("(HH:mm:ss)")
        End If

        Dim strName As String = String.Empty
        If stTel.Contains("""") Then
            Dim iStar, iEnd As Integer
            iStar = stTel.IndexOf("""") + 1
            iEnd = stTel.LastIndexOf("""")
            If iEnd <> -1 Then
                strName = stTel.Substring(iStar, iEnd - iStar)
            End If
        End If
        ' If there is no "<", IndexOf gives -1 and the whole string is kept, apart from any
        ' trailing ">".
        Dim strNum As String = stTel.Substring(stTel.IndexOf("<") + 1).Trim(CChar(">"))

        Dim strAll As String = String.Empty
        If strName.Length > 0 Then
            strAll = strName
        Else
            strAll = strNum
        End If
        strAll += " " + stTime + ":"
        AddText2History(strAll, Color.Green, True, True)
        AddText2History(stContent, Color.Black, False, True)
    End Sub

    ''' <summary>
    ''' Replaces the whole history with the content and a blank line. The number, time and flag
    ''' arguments are not used.
    ''' </summary>
    Public Sub AddSMSContent(ByVal StrTelephoneNum As String, ByVal SendTime As DateTime, ByVal strContent As String, ByVal blType As Boolean)
        txt_History.Text = strContent + vbCrLf + vbCrLf
    End Sub

    Public Sub AddSMSContent(ByVal StrTelephoneNum As String, ByVal SendTime As DateTime, ByVal strContent As String)
        Call AddSMSContent(StrTelephoneNum, SendTime, strContent, False)
    End Sub
#End Region
#Region "其他，最小化，拖动"
    Public Sub FlashWindow()
        WindowsComputer.Window.FlashWindowEx(Me.Handle, 3)
    End Sub

#End Region

#Region "输入框操作"
    ''' <summary>
    ''' Moves the caret to the end with an empty selection, so the colour and font set next apply
    ''' only to the appended text. Any exception is swallowed and the history is left as it was.
    ''' </summary>
    Private Sub AddText2History(ByVal text As String, ByVal textcolor As Color, Optional ByVal bold As Boolean = False, Optional ByVal newLine As Boolean = True)
        Try
            With txt_History
                .SelectionStart = .TextLength '从内容后位置继续插入文本
                .SelectionLength = 0
                .SelectionColor = textcolor    '颜色
                .SelectionFont = New Drawing.Font(.Font, IIf(bold, FontStyle.Bold, FontStyle.Regular))   '加粗样式
                .AppendText(text & IIf(newLine, vbCrLf, ""))  '添加内容
                .ScrollToCaret()   '滚动到输入处
            End With
            ' Any appended text makes the history clearable again.
            If btnClear.Enabled = False Then
                btnClear.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Accepts digits, with an optional "+" only in the first position. For example, "+8612"
    ''' passes, "12+3" fails and "+" alone fails. The send loop skips empty numbers before calling
    ''' this.
    ''' </summary>
    Private Function CheckNum(ByVal number As String) As Boolean
        For i As Integer = 0 To number.Length - 1
            If i = 0 Then
                If number.Chars(i) = "+"c Or (number.Chars(i) >= "0"c And number.Chars(i) <= "9"c) Then
                    Continue For
                Else
                    Return False
                End If
            Else
                If number.Chars(i) >= "0"c And number.Chars(i) <= "9"c Then
                    Continue For
                Else
                    Return False
                End If
            End If
        Next
        If number.Length = 1 And number.Chars(0) = "+"c Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Shared by both send buttons and by ProcessCmdKey. Nothing happens without a connected
    ''' device. With one, recipients and real message text are required before anything is sent.
    ''' </summary>
    Private Sub btn_send_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_send.Click, btnSend.Click
        Dim result As Object = True
        If WindowsMobile.Device.Instance.IsConnected Then
            If lvwSelect.Items.Count > 0 And txt_SMS.Text.Length And txt_SMS.ForeColor <> emptyColor Then
                ' The line and subscriber details are cleared and read again. If the line is 0 or
                ' no subscriber is present, result becomes False, and after a successful send the
                ' history gets the orange note.
                WindowsMobile.DeviceInformation.ClearAllInfo()
                If WindowsMobile.DeviceInformation.Contains(WindowsMobile.DeviceInformation.Line) Then
                    Dim result2 As Boolean = WindowsMobile.DeviceInformation.Line <> 0
                    If (Not result2 Or Not WindowsMobile.DeviceInformation.Contains(WindowsMobile.DeviceInformation.Subscriber)) Then
                        result = False
                    End If
                End If
                Dim blFlag As Boolean = True
                ' Input and the buttons stay disabled while recipients are processed and are
                ' enabled again after the send.
                Me.txt_SMS.Enabled = False
                Me.btnSend.Enabled = False
                Me.btn_Exit.Enabled = False
                Dim stContent As String = txt_SMS.Text
                Dim blResult As Boolean = True
                ' Collects the history header, e.g. "<local>=>Home,12345 (09:05:00):", with
                ' contacts shown by name and manual rows by number.
                Dim strFirst As String = selmevio.ndWin32.Resource.GetInstance().GetString("SMS.Label.Local") & "=>"
                Dim list As New List(Of WindowsMobile.SMSContact)
                For Each lvis As ListViewItem In lvwSelect.Items
                    If bClose Then
                        Return
                    End If
                    Dim strNum As String = lvis.Tag
                    ' Progress text such as "Home(12345) <sending> 1/3", shown in the length label
                    ' while each row is handled.
                    Dim strTime As String = String.Format("{0}({1}) {2} {3}/{4}", lvis.Name, strNum, _
                                                          selmevio.ndWin32.Resource.GetInstance().GetString("SMS.Label.Sending"), _
                                                          (lvis.Index + 1).ToString, lvwSelect.Items.Count)
                    LabelContentLenght.Text = strTime

                    Dim strName As String = String.Empty
                    If strNum.Contains("""") Then
                        Dim iStar, iEnd As Integer
                        iStar = strNum.IndexOf("""") + 1
                        iEnd = strNum.LastIndexOf("""")
                        If iEnd <> -1 Then
                            strName = strNum.Substring(iStar, iEnd - iStar)
                        End If
                    End If
                    ' The same name/number split as in AddSmsMessageInformation; for contact and
                    ' manual rows the Tag normally has no "<", so the whole Tag is used.
                    Dim pureNumber As String = strNum.Substring(strNum.IndexOf("<") + 1).Trim(CChar(">"))

                    ' Rows with no number, or rows reached after the device disconnects, are
                    ' skipped without marking a failure.
                    If pureNumber = String.Empty Or Not WindowsMobile.Device.Instance.IsConnected Then
                        Continue For
                    End If
                    Dim isValidNum As Boolean = CheckNum(pureNumber)
                    If isValidNum = True Then
                        strFirst = strFirst + IIf(lvis.Text <> DefaultName, lvis.Text, pureNumber) + ","
                        Dim str As String = String.Empty

                        If String.Compare(lvis.Text, DefaultName) = 0 Then
                            str = pureNumber
                        Else
                            str = lvis.Text.Replace("|", "") + "|" + pureNumber
                        End If
                        If WindowsMobile.Device.Instance.IsConnected Then
                            Dim nametemp As String = lvis.Text
                            ' Manual rows are sent with an empty name, so the device gets only the
                            ' number.
                            If nametemp = DefaultName Then
                                nametemp = ""
                            End If
                            list.Add(New WindowsMobile.SMSContact(nametemp, pureNumber))
                        End If
                    Else
                        ' An invalid number is left out of the send. Because blResult is set, the
                        ' text is kept and Send stays enabled afterwards.
                        blFlag = False
                        blResult = False
                    End If
                Next
                '删除草稿箱中短信
                Try
                    If Not DraftsSMSID Is Nothing And Not DraftsFolderID Is Nothing Then
                        WindowsMobile.SMS.Delete(DraftsFolderID, DraftsSMSID)
                    End If
                    strFirst = strFirst.TrimEnd(CChar(",")) + " " + Now.ToString("(HH:mm:ss)") + ":"
                    ' blFlag is replaced by the send result. An invalid number found in the loop
                    ' only shows through blResult. If this block throws, blFlag is set to False.
                    blFlag = WindowsMobile.SMS.SendMessage(list, stContent)
                Catch ex As Exception
                    blFlag = False
                End Try
                If blFlag Then
                    AddText2History(strFirst, Color.Blue, True, True)
                    AddText2History(stContent, Color.Black, False, True)
                    ' Sent but not confirmed. The text is kept so it can be sent again, and the
                    ' count label is refreshed.
                    If result = False Then
                        AddText2History(MyResource.GetString("SendSMS.Message.OnFly"), Color.FromArgb(255, 165, 0), False, True)
                        CountSMSCount()
                        blResult = False
                    End If
                Else
                    AddText2History(strFirst, Color.Blue, True, True)
                    AddText2History(stContent + "(" + MyResource.GetString("SendSMS.SendFailure") + ")", Color.Black, False, True)
                    blResult = False
                End If
                ' The message box is cleared only when every step succeeded. Otherwise Send is
                ' enabled again for a retry.
                If blResult Then
                    txt_SMS.Text = String.Empty
                Else
                    btnSend.Enabled = True
                End If
                Me.txt_SMS.Enabled = True
                Me.btn_Exit.Enabled = True
            End If
            txt_SMS.Focus()
            Me.ActiveControl = txt_SMS
        End If
    End Sub

    ''' <summary>
    ''' Marks every key-up as handled, Ctrl+Enter included. Sending by keyboard happens in
    ''' ProcessCmdKey.
    ''' </summary>
    Private Sub txt_SMS_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_SMS.KeyUp
        If e.Control Then
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
            End If
        End If
        e.Handled = True
    End Sub
    Private Sub btn_Exit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Exit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True at the first character whose Asc value is negative. GetSMSCount treats that as
    ''' text containing Chinese.
    ''' </summary>
    Public Function IsChina(ByVal strSearch As String) As Boolean
        Dim bIsChina As Boolean = False
        For i As Integer = 0 To strSearch.Length - 1
            If Asc(strSearch.Chars(i)) < 0 Then
                bIsChina = True
                Return bIsChina
            End If
        Next
        Return bIsChina
    End Function

    ''' <summary>
    ''' Uses 70 characters per message when the text contains Chinese and 160 otherwise, rounded up.
    ''' For example, 75 Chinese characters give 2 messages, and 320 plain ones give 2.
    ''' </summary>
    Private Function GetSMSCount() As Integer
        Dim length As Integer = txt_SMS.Text.Length
        Dim BitCount As Integer = 0
        Dim iCount As Integer = 0

        If IsChina(txt_SMS.Text) Then '包含中文
            BitCount = 70
        Else
            BitCount = 160
        End If
        iCount = length \ BitCount
        If length Mod BitCount <> 0 Then
            iCount += 1
        End If

        Return iCount
    End Function

    ''' <summary>
    ''' A placeholder counts as 0 characters and 0 messages. Otherwise the label shows the real
    ''' length and the message count.
    ''' </summary>
    Private Sub txt_SMS_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        EnabledSendButton()
        Dim strFormat As String = MyResource.GetString("SendSMS.Message.NumOfCharacterAndSMS")
        If txt_SMS.ForeColor = emptyColor Then
            LabelContentLenght.Text = String.Format(strFormat, "0", "0")
        Else
            Dim count As Integer = txt_SMS.Text.Length
            LabelContentLenght.Text = String.Format(strFormat, count.ToString, GetSMSCount.ToString)
        End If
    End Sub


    Private Sub EnabledSendButton()
        ' Send is enabled only with real text and at least one recipient. ProcessCmdKey checks the
        ' same three conditions.
        If txt_SMS.ForeColor = emptyColor OrElse txt_SMS.Text.Length = 0 OrElse lvwSelect.Items.Count <= 0 Then
            btnSend.Enabled = False
        Else
            btnSend.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Entering clears the placeholder and switches to black, so anything typed from here on counts
    ''' as content.
    ''' </summary>
    Private Sub txt_SMS_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SMS.Enter
        If txt_SMS.ForeColor = emptyColor Then
            txt_SMS.Text = String.Empty
        End If
        txt_SMS.ForeColor = Color.Black
    End Sub

    Private Sub txt_SMS_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SMS.Leave
        If txt_SMS.Text = String.Empty Then
            txt_SMS.ForeColor = emptyColor
            txt_SMS.Text = emptyContent
        End If
    End Sub

#Region "列表操作"
    ''' <summary>
    ''' Passing -1 removes sorting. Passing the current column flips between ascending and
    ''' descending. Any other column starts ascending, and the previous column's header image is
    ''' cleared. Any exception also removes sorting.
    ''' </summary>
    Private Sub ListViewSort(ByVal Column As Integer, ByVal objListView As ListView)
        Dim ListComparer As ListViewItemComparer = CType(objListView.ListViewItemSorter, ListViewItemComparer)
        Dim Sort As SortOrder = SortOrder.Ascending
        If Not ListComparer Is Nothing Then
            If Column = ListComparer.Column Then
                Select Case ListComparer.SortOrder
                    Case SortOrder.Ascending
                        Sort = SortOrder.Descending
                    Case SortOrder.Descending
                        Sort = SortOrder.Ascending
                    Case Else
                        Sort = SortOrder.None
                End Select
            Else
                objListView.Columns(ListComparer.Column).ImageIndex = -1
            End If
        End If
        Try
            If Column = -1 Then
                objListView.ListViewItemSorter = Nothing
            Else
                ' Reads the column only to make an invalid index throw into the handler below.
                Dim temColumn As ColumnHeader = objListView.Columns(Column)
                objListView.ListViewItemSorter = New ListViewItemComparer(Column, Sort)
            End If
        Catch ex As Exception
            objListView.ListViewItemSorter = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Each check appends a clone to lvwSelect. Each uncheck removes the first lvwSelect row with
    ''' the same text and Tag through RemoveSelect.
    ''' </summary>
    Private Sub lvwList_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        If e.Item.Checked Then
            lvwSelect.Items.Add(e.Item.Clone)
        Else
            RemoveSelect(e.Item.Text, e.Item.Tag)
        End If
        LoadLabel()
        EnabledSendButton()
    End Sub

    Private Sub RemoveSelect(ByVal Name As String, ByVal Number As String)

        ' Stops after the first match, so duplicate rows lose only one copy per uncheck.
        For Each lvi As ListViewItem In lvwSelect.Items
            If Name = lvi.Text And Number = lvi.Tag Then
                lvi.Remove()
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every matching contact row. Each uncheck raises lvwList_ItemChecked, which tries to
    ''' remove that row from lvwSelect again.
    ''' </summary>
    Private Sub RemoveChecked(ByVal Name As String, ByVal Number As String)
        For Each lvi As ListViewItem In lvwList.Items
            If Name = lvi.Text And Number = lvi.Tag Then
                lvi.Checked = False
            End If
        Next
    End Sub


    ''' <summary>
    ''' Each row is removed before its contact row is unchecked, so the uncheck event finds nothing
    ''' left to remove. Manual rows have no contact row to uncheck.
    ''' </summary>
    Private Sub lvwSelect_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwSelect.DoubleClick
        For Each lvi As ListViewItem In lvwSelect.SelectedItems
            lvi.Remove()
            RemoveChecked(lvi.Text, lvi.Tag)
        Next
        LoadLabel()
        EnabledSendButton()
    End Sub

    Private Sub btnSelectNone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectNone.Click
        ' lvwSelect is cleared first, so the uncheck events that follow have nothing to remove.
        ' This also drops manual rows.
        lvwSelect.Items.Clear()
        For Each lvi As ListViewItem In lvwList.Items
            If lvi.Checked Then
                lvi.Checked = False
            End If
        Next
        LoadLabel()
        EnabledSendButton()
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ' Each check raises lvwList_ItemChecked, which adds the row and updates the label, so
        ' LoadLabel is not called here.
        For Each lvi As ListViewItem In lvwList.Items
            If Not lvi.Checked Then
                lvi.Checked = True
            End If
        Next
        EnabledSendButton()
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        txt_History.Text = ""
        btnClear.Enabled = False
    End Sub
#End Region

    Private Sub SendSMSForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' No sorter exists yet at this point, so this sorts the contact list ascending by name.
        ListViewSort(0, lvwList)
    End Sub

#Region "处理输入"
    ''' <summary>
    ''' Shared by the number and search boxes. Entering one that shows its placeholder clears it.
    ''' </summary>
    Private Sub txtBoxEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Add.Enter, txt_Search.Enter
        Dim txt As TextBox = CType(sender, TextBox)
        If txt.ForeColor = emptyColor Then
            txt.Text = String.Empty
        End If
        txt.ForeColor = Color.Black
    End Sub


    Private Sub txtBoxLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Add.Leave, txt_Search.Leave
        Dim txt As TextBox = CType(sender, TextBox)
        ' The two boxes are told apart by their Tag, "add" or "search". Leaving the number box
        ' with text commits it as a recipient, and the box then goes back to its placeholder.
        Dim ctrlName As String = txt.Tag.ToString.ToLower
        If ctrlName = "add" And txt.Text.Length > 0 Then
            AddAddressToListView()
        End If
        If txt.Text = String.Empty Then
            txt.ForeColor = emptyColor
            If ctrlName = "add" Then
                txt.Text = emptyAdd
            ElseIf ctrlName = "search" Then
                txt.Text = emptySearch
            End If
        End If
    End Sub

    Private Sub txt_Search_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Search.TextChanged
        Dim searchKey As String = txt_Search.Text
        If txt_Search.ForeColor = emptyColor Then
            searchKey = ""
        End If
        ' First looks for a row whose text begins with the key. If there is none, it looks for the
        ' first name whose initials from MakeSpellCode begin with the typed text. The match is
        ' selected and scrolled into view.
        Dim currentLvi As ListViewItem = lvwList.FindItemWithText(searchKey)
        lvwList.SelectedItems.Clear()
        If currentLvi Is Nothing Then
            For Each lvi As ListViewItem In lvwList.Items
                If SpellClass.MakeSpellCode(lvi.Text.Replace(" ", ""), ndWin32.SpellOptions.ndSimple).ToLower.StartsWith(txt_Search.Text.ToLower) Then  '只支持全拼首字母搜索
                    currentLvi = lvi
                    Exit For
                End If
            Next
        End If
        If Not currentLvi Is Nothing Then
            currentLvi.Selected = True
            currentLvi.EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' 将地址增加到LISTVIEW控件中
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddAddressToListView()
        ' AddNumber always returns True, so the box is emptied after each add.
        If txt_Add.Text.Length > 0 Then
            If AddNumber(txt_Add.Text) Then
                txt_Add.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter commits the number. Only digits, backspace and a "+" typed into an empty box get
    ''' through; every other key is dropped.
    ''' </summary>
    Private Sub txt_Add_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Add.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            AddAddressToListView()
        End If
        If ((e.KeyChar >= "0"c And e.KeyChar <= "9"c) Or ((e.KeyChar = "+"c And (txt_Add.Text.Length = 0))) Or e.KeyChar = ControlChars.Back) Then
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txt_Add_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Add.TextChanged
        LoadLabel()
        EnabledSendButton()
    End Sub
#End Region

    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
        ' Hides the info label on each tick.
        If LabelInfo.Visible Then
            LabelInfo.Visible = False
        End If
    End Sub


    Private Sub SendSMSForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Real unsent text triggers a Yes/No prompt. No cancels the close, and Yes sets bClose so
        ' a running send stops.
        If txt_SMS.Text.Length And txt_SMS.ForeColor <> emptyColor Then
            If Windows.Forms.DialogResult.Yes <> MessageBox.Show(MyResource.GetString("SendSMS.Message.NoSend"), MyResource.GetString("Common.Message.Info"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) Then
                e.Cancel = True
            Else
                bClose = True
            End If
        End If
    End Sub


    Private Sub btnTipClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTipClose.Click
        ndPanel.Visible = False '关闭提示信息
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        MyBase.OnActivated(e)

        ' The input context is released only when one was obtained.
        Dim rt As IntPtr = ImmGetContext(Me.Handle)
        If ImmGetOpenStatus(rt) Then
            Dim b As Boolean
            Dim iMode As Int32 = 0
            Dim iSentence As Int32 = 0
            b = ImmGetConversionStatus(rt, iMode, iSentence)
            If b Then
                If (iMode And IME_CMODE_FULLSHAPE) > 0 Then ' 如果是全角的话，
                    'To simulate an IME hotkey,send the WM_IME_CONTROL message to the UI window of the thread's active IME.
                    ImmSimulateHotKey(Me.Handle, IME_CHOTKEY_SHAPE_TOGGLE) ' 则ImmSimulateHotKey函数将其变为半角 
                End If
            End If
        End If
        If rt <> IntPtr.Zero Then
            ImmReleaseContext(Me.Handle, rt)
        End If
    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Cuts the window shape from the background bitmap, so it is rebuilt whenever the size or
        ' skin changes.
        BitmapRegion.CreateControlRegion(CType(Me, Control), Me.ndGuiBackground)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef m As System.Windows.Forms.Message, ByVal key As System.Windows.Forms.Keys) As Boolean
        ' Handles only WM_KEYDOWN (&H100) and WM_SYSKEYDOWN (&H104). Alt+S and Ctrl+Enter send
        ' under the same conditions that enable the Send button, and other keys go to the base
        ' class.
        If (m.Msg = &H100 Or m.Msg = &H104) Then
            Select Case key
                Case Keys.Alt + Keys.S
                    If txt_SMS.ForeColor <> emptyColor AndAlso txt_SMS.Text.Length <> 0 AndAlso lvwSelect.Items.Count > 0 Then
                        btn_send_Click(btnSend, New EventArgs)
                    End If
                Case Keys.Control + Keys.Enter
                    If txt_SMS.ForeColor <> emptyColor AndAlso txt_SMS.Text.Length <> 0 AndAlso lvwSelect.Items.Count > 0 Then
                        btn_send_Click(btnSend, New EventArgs)
                    End If
                Case Else
                    Return MyBase.ProcessCmdKey(m, key)
            End Select
        End If
        Return True
    End Function


    ''' <summary>
    ''' Refreshes the count label the same way txt_SMS_TextChanged does, but without touching the
    ''' Send button.
    ''' </summary>
    Private Sub CountSMSCount()
        Dim strFormat As String = MyResource.GetString("SendSMS.Message.NumOfCharacterAndSMS")
        If txt_SMS.ForeColor = emptyColor Then
            LabelContentLenght.Text = String.Format(strFormat, "0", "0")
        Else
            Dim count As Integer = txt_SMS.Text.Length
            LabelContentLenght.Text = String.Format(strFormat, count.ToString, GetSMSCount.ToString)
        End If
    End Sub

#Region "操作类型"

#Region "处理组类型"

    ''' <summary>
    ''' Fills the group combo with the categories from ContactCache; when there are none, the combo
    ''' stays empty.
    ''' </summary>
    Private Sub GetContactType()
        If WindowsComputer.ContactCache.Instance.Categories.Count > 0 Then
            Dim strItem As String
            For Each strItem In WindowsComputer.ContactCache.Instance.Categories
                CoboContactType.Items.Add(strItem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Picking a group replaces the current recipients with that group's contacts.
    ''' </summary>
    Private Sub CoboContactType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoboContactType.SelectedIndexChanged
        Dim contactType As String = CoboContactType.SelectedItem
        InitContactByType(contactType)
    End Sub


    ''' <summary>
    ''' Enter applies a group name typed into the combo, trimmed, the same way as picking it from
    ''' the list.
    ''' </summary>
    Private Sub CoboContactType_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CoboContactType.KeyDown
        If e.KeyCode = Keys.Enter AndAlso CoboContactType.Text.Trim.Length > 0 Then
            InitContactByType(CoboContactType.Text.Trim)
        End If
    End Sub

    ''' <summary>
    ''' Unchecks by name, so every number of a selected contact is unchecked. Clearing lvwSelect
    ''' afterwards also drops numbers typed in by hand. A copy of lvwSelect is walked, since each
    ''' uncheck removes its row from it.
    ''' </summary>
    Private Sub InitContactByType(contactType As String)
        '先去掉已选中项的选中状态
        For Each li As ListViewItem In New ArrayList(lvwSelect.Items)
            For Each lis As ListViewItem In lvwList.Items
                If lis.Text = li.Text Then
                    lis.Checked = False
                End If
            Next
        Next

        lvwSelect.Items.Clear()
        LoadLabel()
        EnabledSendButton()

        ' The group name is lowered before being looked up in each contact's CategoriesList.
        Dim DicContact As Generic.SortedList(Of Integer, WindowsMobile.ContactItem) = WindowsComputer.ContactCache.Instance.Contacts
        For Each itemContact As KeyValuePair(Of Integer, WindowsMobile.ContactItem) In DicContact
            Dim contact As WindowsMobile.ContactItem = itemContact.Value
            If contact.CategoriesList.Contains(contactType.ToLower) Then
                For Each item As ListViewItem In lvwList.Items
                    ' Tags hold digits only and are compared with the digits of the contact
                    ' fields. Other phone types are not compared here.
                    If (item.Tag <> GetMatchPhoneNumber(contact.MobileTelephoneNumber & "")) _
                    AndAlso (item.Tag <> GetMatchPhoneNumber(contact.BusinessTelephoneNumber & "")) _
                    AndAlso (item.Tag <> GetMatchPhoneNumber(contact.BusinessFaxNumber & "")) _
                    AndAlso (item.Tag <> GetMatchPhoneNumber(contact.HomeTelephoneNumber & "")) Then
                        Continue For
                    End If
                    ' Checking the row raises lvwList_ItemChecked, which adds it to lvwSelect and
                    ' updates the label and button.
                    item.Checked = True
                Next
            End If
        Next
    End Sub

#End Region

#End Region
End Class
