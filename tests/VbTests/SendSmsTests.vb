Imports System.Globalization
Imports System.IO
Imports selmevio.brireRo
Imports WindowsMobile

''' <summary>
''' The composer (008 SendSMSForm) on a copy of the sample phone, whose contacts are Wang, Li
''' (Friends), Zhang, Wei (Business, Friends), Liu, Fang (Family) and Taxi.
''' </summary>
Public Class SendSmsTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance connects its own copy of the sample phone; the path is kept for Dispose.
    ''' </summary>
    Private ReadOnly phone As String = Connect()

    ''' <summary>
    ''' Closes the forms left open before deleting the phone's folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Disconnect(phone)
    End Sub

    ''' <summary>
    ''' Turns each row into its text, a space, then the first subitem (the number). It is used for
    ''' both the picker and the recipient list lvwSelect.
    ''' </summary>
    Private Shared Function Rows(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & " " & i.SubItems(1).Text).ToArray()
    End Function

    Private Shared Function Picker(ByVal form As SendSMSForm) As ListView
        Return CType(Part(form, "lvwList"), ListView)
    End Function

    ''' <summary>
    ''' OnEnter is raised before the text is set, in the order focus and then typing would come.
    ''' Assigning Text raises TextChanged, which the counter and Send tests then depend on.
    ''' </summary>
    Private Shared Sub Type(ByVal form As SendSMSForm, ByVal text As String)
        Fire(form.txt_SMS, "OnEnter", EventArgs.Empty)
        form.txt_SMS.Text = text
    End Sub

    Private Shared Function Counter(ByVal form As SendSMSForm) As String
        Return CType(Part(form, "LabelContentLenght"), Label).Text
    End Function

    <Fact>
    Public Sub PickerListsEveryNumberOfEveryContactByName()
        Dim form As SendSMSForm = Open(New SendSMSForm())
        ' The picker has one row per number, not one per contact: a contact with three numbers
        ' gives three rows, and the label counts all seven rows. The rows are sorted ordinally
        ' because the picker's own order is not asserted.
        Assert.Equal({"Liu, Fang 15800002222", "Taxi 96106", "Wang, Li 010-62345678", "Wang, Li 13912345678", "Zhang, Wei +86 137 0000 1111", "Zhang, Wei 021-55501234", "Zhang, Wei 021-55501235"}, Rows(Picker(form)).OrderBy(Function(r) r, StringComparer.Ordinal).ToArray())
        Assert.Equal("7 contacts", CType(Part(form, "LabelContact"), Label).Text)
        Assert.True(form.txt_SMS.Enabled)
    End Sub

    <Fact>
    Public Sub CheckingRowsAndPickingACategoryFillTheRecipients()
        Dim form As SendSMSForm = Open(New SendSMSForm())
        Dim combo As ComboBox = CType(Part(form, "CoboContactType"), ComboBox)
        ' Categories are offered in alphabetical order. Choosing one replaces the recipients with
        ' that category's numbers: Business gives three rows, and Family then leaves a single row.
        Assert.Equal({"Business", "Family", "Friends"}, combo.Items.Cast(Of String)().ToArray())
        combo.SelectedItem = "Business"
        Assert.Equal({"Zhang, Wei +86 137 0000 1111", "Zhang, Wei 021-55501234", "Zhang, Wei 021-55501235"}, Rows(form.lvwSelect).OrderBy(Function(r) r, StringComparer.Ordinal).ToArray())
        combo.SelectedItem = "Family"
        Assert.Equal({"Liu, Fang 15800002222"}, Rows(form.lvwSelect))

        ' Items(1) is in the picker's own order. Ticking it appends its number after the
        ' category's number already in the recipients.
        Picker(form).Items(1).Checked = True
        Assert.Equal({"Liu, Fang 15800002222", "Taxi 96106"}, Rows(form.lvwSelect))
        form.lvwSelect.Items(0).Selected = True
        ' Double-clicking the selected recipient removes it from the list and also unticks its
        ' picker row, Items(0).
        Fire(form.lvwSelect, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal({"Taxi 96106"}, Rows(form.lvwSelect))
        Assert.False(Picker(form).Items(0).Checked)
        Click(CType(Part(form, "btnSelectAll"), Control))
        ' Select all adds every one of the seven numbers; select none then empties the list.
        Assert.Equal(7, form.lvwSelect.Items.Count)
        Click(CType(Part(form, "btnSelectNone"), Control))
        Assert.Empty(form.lvwSelect.Items)
    End Sub

    <Fact>
    Public Sub AnotherGroupUnticksEveryRecipientAndEmptiesTheToList()
        Dim form As SendSMSForm = Open(New SendSMSForm())
        Click(CType(Part(form, "btnSelectAll"), Control))
        form.AddNumber("13500004444")
        Type(form, "Hello")
        Dim combo As ComboBox = CType(Part(form, "CoboContactType"), ComboBox)
        ' Entering a category name that matches nothing clears every tick, including the typed
        ' number. The To label drops to 0 and Send is disabled, even though a message was typed.
        combo.Text = "Nobody"
        Fire(combo, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Empty(Picker(form).CheckedItems)
        Assert.Equal("To (0):", CType(Part(form, "LabelSendTo"), Label).Text)
        Assert.False(CType(Part(form, "btnSend"), Control).Enabled)
    End Sub

    <Fact>
    Public Sub QuickSearchFindsByNameOrByPinyinInitials()
        ' The record is key=value lines. Reconnect is needed before opening the form so the
        ' contact cache reads the new contact.
        AddRecords(phone, "contacts.txt", {"id=5" & vbLf & "FileAs=王小明" & vbLf & "MobileTelephoneNumber=13600003333"})
        Reconnect()
        Dim form As SendSMSForm = Open(New SendSMSForm())
        Dim search As TextBox = CType(Part(form, "txt_Search"), TextBox)
        Fire(search, "OnEnter", EventArgs.Empty)
        search.Text = "ta"
        ' Typing "ta" selects the picker row whose name begins with it; "wxm" must select the
        ' contact added above by its initials.
        Assert.Equal("Taxi", Picker(form).SelectedItems(0).Text)
        search.Text = "wxm"
        Assert.Equal("王小明", Picker(form).SelectedItems(0).Text)
    End Sub

    <Fact>
    Public Sub TypedNumbersAreAddedOnEnterOrCheckTheirContact()
        Dim form As SendSMSForm = Open(New SendSMSForm())
        Dim add As TextBox = CType(Part(form, "txt_Add"), TextBox)
        Fire(add, "OnEnter", EventArgs.Empty)
        Dim letter As New KeyPressEventArgs("a"c)
        Fire(add, "OnKeyPress", letter)
        ' A letter key press is marked Handled, so only digits reach the add box.
        Assert.True(letter.Handled)
        add.Text = "13500004444"
        ' Enter (character 13) adds the number and empties the box.
        Fire(add, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("", add.Text)
        For Each number As String In {"13912345678", "1234", "13700001111"}
            add.Text = number
            Fire(add, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Next
        ' Unknown numbers show as "None". A typed number that matches a contact shows the
        ' contact's name and the number as that contact stores it: "13700001111" appears as "+86
        ' 137 0000 1111". Order follows entry.
        Assert.Equal({"None 13500004444", "Wang, Li 13912345678", "None 1234", "Zhang, Wei +86 137 0000 1111"}, Rows(form.lvwSelect))
        Assert.Equal("To (4):", CType(Part(form, "LabelSendTo"), Label).Text)
    End Sub

    ''' <summary>
    ''' 70 characters a message when any character counts as Chinese (in a Chinese system's
    ''' code page), else 160.
    ''' </summary>
    <Fact>
    Public Sub MessagesHold160LatinOr70ChineseCharacters()
        Dim culture As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' The culture is saved first and restored in Finally, so a failing assert cannot leave
        ' zh-CN set for later tests.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("zh-CN")
        Try
            Dim form As SendSMSForm = Open(New SendSMSForm())
            ' 160 'a' fits one message and 161 needs two. 70 of the Chinese character fit one and
            ' 71 need two. One 'a' plus 70 Chinese is 71 characters under the 70 limit, so two.
            For Each c In {New With {.Text = New String("a"c, 160), .Count = 1}, New With {.Text = New String("a"c, 161), .Count = 2},
                           New With {.Text = New String("短"c, 70), .Count = 1}, New With {.Text = New String("短"c, 71), .Count = 2},
                           New With {.Text = "a" & New String("短"c, 70), .Count = 2}}
                Type(form, c.Text)
                Assert.Equal(String.Format("{0} characters, {1} messages", c.Text.Length, c.Count), Counter(form))
            Next
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub SendPutsTheMessageInSentItemsAndTheHistory()
        Dim form As SendSMSForm = Open(New SendSMSForm())
        ' Items(0) here is the Family number. The phone stores the recipients in entry order, the
        ' ticked contact first and then the typed number.
        Picker(form).Items(0).Checked = True
        form.AddNumber("13500004444")
        Type(form, "See you at eight")
        Click(CType(Part(form, "btnSend"), Control))
        Dim sent As SMSItem = Messages("Sent Items").Last()
        Assert.Equal("See you at eight", sent.MessageBody)
        Assert.Equal({"15800002222", "13500004444"}, sent.PhoneAddress)
        ' The history line names a known contact by name and an unknown one by number, joined by a
        ' comma, followed by the time in parentheses.
        Assert.Contains("Me=>Liu, Fang,13500004444 (", form.txt_History.Text)
        Assert.Contains("See you at eight", form.txt_History.Text)
        Assert.Equal("", form.txt_SMS.Text)
    End Sub

    <Fact>
    Public Sub WithoutARadioNothingIsSentAndTheHistorySaysSo()
        ' device.txt is edited before the form opens, so the form reads the changed line setting.
        File.WriteAllText(Path.Combine(phone, "device.txt"), File.ReadAllText(Path.Combine(phone, "device.txt")).Replace("Line=1", "Line=0"))
        Dim form As SendSMSForm = Open(New SendSMSForm())
        Picker(form).Items(0).Checked = True
        Type(form, "See you at eight")
        Click(CType(Part(form, "btnSend"), Control))
        ' After the failed send, Sent Items still holds 2 messages, and the history records the
        ' text followed by "(not sent)".
        Assert.Equal(2, Messages("Sent Items").Count)
        Assert.Contains("See you at eight(not sent)", form.txt_History.Text)
    End Sub

    <Fact>
    Public Sub HistoryShowsWhoWroteWhenAndClears()
        Dim form As SendSMSForm = Open(New SendSMSForm())
        ' The first received and the first sent message from the sample phone. Each adds a header
        ' line, a body line and a line end, which leaves an empty last element. CR is trimmed so
        ' either line ending passes.
        For Each m As SMSItem In Messages("Inbox").Take(1).Concat(Messages("Sent Items").Take(1))
            form.AddSmshistory(m)
        Next
        Assert.Equal({"Wang, Li (2010-03-01 09:15:00)", "Lunch at 12?", "我=>Wang, Li (2010-03-01 09:20:00)", "Yes, see you there.", ""}, form.txt_History.Text.Split(ControlChars.Lf).Select(Function(l) l.TrimEnd(ControlChars.Cr)).ToArray())
        Dim clear As Control = CType(Part(form, "btnClear"), Control)
        Click(clear)
        Assert.Equal("", form.txt_History.Text)
        ' Clear empties the history and disables its own button.
        Assert.False(clear.Enabled)
    End Sub

    <Fact>
    Public Sub DraftOpenedFromTheManagerIsDeletedWhenSent()
        Dim manager As SMSForm = Open(New SMSForm())
        Dim tree As TreeView = CType(Part(manager, "tvwTree"), TreeView)
        ' Drafts is looked up among the children of the root's first node, the phone's folders.
        tree.SelectedNode = tree.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Drafts")
        CType(Part(manager, "lvwList"), ListView).Items(0).Selected = True
        Fire(Part(manager, "llbReply"), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
        Dim form As SendSMSForm = OpenSendForms().Single()
        Assert.Equal({"Liu, Fang 15800002222"}, Rows(form.lvwSelect))
        Assert.Equal("Remember the tickets", form.txt_SMS.Text)
        ' Sending a draft opened through Reply stores it in Sent Items and removes it from Drafts.
        Click(CType(Part(form, "btnSend"), Control))
        Assert.Empty(Messages("Drafts"))
        Assert.Equal("Remember the tickets", Messages("Sent Items").Last().MessageBody)
    End Sub
End Class
