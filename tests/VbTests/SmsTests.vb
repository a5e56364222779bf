Imports System.IO
Imports selmevio.brireRo
Imports WindowsMobile

''' <summary>
''' The SMS manager (008 SMSForm) on a copy of the sample phone: folders Inbox (with Work),
''' Outbox, Sent Items, Deleted Items, Drafts and Saved; contacts in the categories Business,
''' Family and Friends.
''' </summary>
Public Class SmsTests
    Implements IDisposable

    ''' <summary>
    ''' The phone folder is per test instance; the other three fields are set only by OpenManager,
    ''' which every test must call first.
    ''' </summary>
    Private ReadOnly phone As String = Connect()
    ''' <summary>
    ''' These fields are Nothing until OpenManager runs; SelectFolder, Shown and SelectAll read
    ''' them.
    ''' </summary>
    Private form As SMSForm
    Private tree As TreeView
    Private list As ListView

    Public Sub Dispose() Implements IDisposable.Dispose
        Disconnect(phone)
    End Sub

    ''' <summary>
    ''' Opens the manager and looks up its tree and list by field name.
    ''' </summary>
    Private Sub OpenManager()
        form = Open(New SMSForm())
        tree = CType(Part(form, "tvwTree"), TreeView)
        list = CType(Part(form, "lvwList"), ListView)
    End Sub

    ''' <summary>
    ''' The path is walked below the root node, one name at a time. "Categories\Sent\Family" goes
    ''' root, Categories, Sent, Family. First throws when a name is missing. DoEvents lets the
    ''' selection load the list.
    ''' </summary>
    Private Sub SelectFolder(ByVal path As String)
        Dim node As TreeNode = tree.Nodes(0)
        For Each name As String In path.Split("\"c)
            node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name)
        Next
        tree.SelectedNode = node
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The third column (SubItems(2)) holds the message body.
    ''' </summary>
    Private Function Shown() As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(2).Text).ToArray()
    End Function

    ''' <summary>
    ''' Sends Ctrl+A as a key-down on the list.
    ''' </summary>
    Private Sub SelectAll()
        Fire(list, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.A))
    End Sub

    ''' <summary>30 messages in Saved, so that the phone is asked in batches of 25.</summary>
    Private Sub AddThirtyToSaved()
        ' The ids run from 101 to 130 so they follow the sample's records. The {2:00} pads the day
        ' to two digits, so i = 1 gives id=101, a time on day 01 and the body "Note 1". AddRecords
        ' separates the records with blank lines.
        AddRecords(phone, "messages.txt", Enumerable.Range(1, 30).Select(Function(i) String.Format("id={0}{1}folder=7{1}flags=1{1}time=2010-01-{2:00} 10:00:00{1}from=13912345678{1}body=Note {0}", 100 + i, vbLf, i)))
    End Sub

    <Fact>
    Public Sub TreeHoldsThePhoneFoldersAndTheFavouriteViewsAndOpensOnTheInbox()
        OpenManager()
        Dim root As TreeNode = tree.Nodes(0)
        ' The root's first child holds the phone folders in the phone's order, and its second
        ' child holds the favourite views.
        Assert.Equal({"Inbox", "Outbox", "Sent Items", "Deleted Items", "Drafts", "Saved"}, root.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        Assert.Equal("Work", root.Nodes(0).Nodes(0).Nodes(0).Text)
        For Each view As TreeNode In root.Nodes(1).Nodes
            Assert.Equal({"Business", "Family", "Friends"}, view.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        Next
        ' On opening, the Inbox is selected and its three bodies are listed.
        Assert.Equal("Inbox", tree.SelectedNode.Text)
        Assert.Equal({"Lunch at 12?", "The meeting moved to Thursday." & vbLf & "Please bring the drawings.", "Your balance is 23.50."}, Shown())
        ' The Attach column: where the sender's number is from.
        Assert.Equal("上海", list.Items(0).SubItems(1).Text)
    End Sub

    <Fact>
    Public Sub CategoryViewsListTheMessagesOfThatCategorysContacts()
        OpenManager()
        SelectFolder("Categories\Sent\Family")
        ' Sent to Zhang, Wei and Liu, Fang: Liu, Fang is in Family.
        Assert.Equal({"Happy new year!"}, Shown())
        ' The unread and read views filter by the message's read state as well as by the category
        ' of its contact.
        SelectFolder("Categories\Unread\Business")
        Assert.Equal({"The meeting moved to Thursday." & vbLf & "Please bring the drawings."}, Shown())
        SelectFolder("Categories\Read\Friends")
        Assert.Equal({"Lunch at 12?"}, Shown())
    End Sub

    <Fact>
    Public Sub MessageStillSelectedAfterASecondIsReadOnThePhone()
        OpenManager()
        ' A bold row marks an unread message. After selecting it, the pump gives time for the read
        ' flag to be written to the phone and for this same row object to be unbolded. If the list
        ' were rebuilt instead, this held row would stay bold.
        Dim item As ListViewItem = list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Zhang, Wei")
        Assert.True(item.Font.Bold)
        item.Selected = True
        Application.DoEvents()
        Assert.StartsWith("The meeting moved", CType(Part(form, "lbContent"), Control).Text)
        Pump(1500)
        Assert.False(item.Font.Bold)
        Assert.True(Messages("Inbox").First(Function(m) m.SenderName = "Zhang, Wei").IsRead)
    End Sub

    <Fact>
    Public Sub SearchKeepsTheMessagesWhoseNumberNameOrTextHoldsIt()
        OpenManager()
        ' The search takes effect only after the pump. Here it matches text in a body; "1391"
        ' matches a sender's number.
        CType(Part(form, "NdSearch"), PriviZo.Windows.Controls.ndSearch).SearchText = "balance"
        Pump(1500)
        Assert.Equal({"Your balance is 23.50."}, Shown())
        CType(Part(form, "NdSearch"), PriviZo.Windows.Controls.ndSearch).SearchText = "1391"
        Pump(1500)
        Assert.Equal({"Lunch at 12?"}, Shown())
    End Sub

    <Fact>
    Public Sub ClickingAColumnSortsByItAndAgainReversesIt()
        OpenManager()
        ' The first click sorts column 0 ascending, which puts the digits-only name first. A
        ' second click on the same column reverses the order.
        Fire(list, "OnColumnClick", New ColumnClickEventArgs(0))
        Assert.Equal({"10086", "Wang, Li", "Zhang, Wei"}, list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
        Fire(list, "OnColumnClick", New ColumnClickEventArgs(0))
        Assert.Equal({"Zhang, Wei", "Wang, Li", "10086"}, list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())
    End Sub

    <Fact>
    Public Sub DeleteMovesToTheWastebasketInBatchesAndThereDeletesForGood()
        ' With the 30 added, Saved takes two batches: 25, then 5. Deleted Items already holds one
        ' message, so it ends at 31.
        AddThirtyToSaved()
        OpenManager()
        SelectFolder("Messages\Saved")
        SelectAll()
        ' Every confirmation that opens while deleting is answered Yes.
        Using New Answerer(Function(f)
                               f.DialogResult = DialogResult.Yes
                               Return True
                           End Function)
            Click(CType(Part(form, "btnDelete"), Control))
            Assert.Empty(list.Items)
            Assert.Empty(Messages("Saved"))
            Assert.Equal(31, Messages("Deleted Items").Count)

            SelectFolder("Messages\Deleted Items")
            Assert.Equal(31, list.Items.Count)
            list.Items(0).Selected = True
            ' In Deleted Items, the Delete key removes the message for good: both the phone and
            ' the list drop from 31 to 30.
            Fire(list, "OnKeyUp", New KeyEventArgs(Keys.Delete))
        End Using
        Assert.Equal(30, Messages("Deleted Items").Count)
        Assert.Equal(30, list.Items.Count)
    End Sub

    <Fact>
    Public Sub MoveTakesTheSelectionToTheFolderPickedInBatches()
        AddThirtyToSaved()
        OpenManager()
        SelectFolder("Messages\Saved")
        SelectAll()
        ' In the move dialog, the answer picks the first child of its tree's root, Work under
        ' Inbox, then presses OK.
        Using New Answerer(Function(f)
                               Dim folders As TreeView = CType(Part(f, "tvwTree"), TreeView)
                               folders.SelectedNode = folders.Nodes(0).Nodes(0)
                               CType(Part(f, "btnOK"), Button).PerformClick()
                               Return True
                           End Function)
            ' Menu builds an item named "move" and passes it to the form's
            ' ToolStripMenuItem_Click.
            Menu(form, "move")
        End Using
        Assert.Empty(list.Items)
        ' Work held one message already, plus the 30 moved from Saved.
        Assert.Equal(31, Messages("Inbox\Work").Count)
        Assert.Empty(Messages("Saved"))
    End Sub

    <Fact>
    Public Sub MarkUnreadAndReadChangeTheFlagsOnThePhone()
        OpenManager()
        SelectAll()
        ' Marking is written to the phone for every Inbox message, and the list's bold font
        ' follows the new state.
        Menu(form, "unread")
        Assert.All(Messages("Inbox"), Sub(m) Assert.False(m.IsRead))
        Assert.All(list.Items.Cast(Of ListViewItem)(), Sub(i) Assert.True(i.Font.Bold))
        Menu(form, "read")
        Assert.All(Messages("Inbox"), Sub(m) Assert.True(m.IsRead))
        Assert.All(list.Items.Cast(Of ListViewItem)(), Sub(i) Assert.False(i.Font.Bold))
    End Sub

    <Fact>
    Public Sub ExportedMessagesComeBackByImportIntoTheirFolders()
        ' The file is placed in the phone folder, so Disconnect deletes it together with the
        ' phone.
        Dim file As String = Path.Combine(phone, "smsHistory.xml")
        OpenManager()
        ' Backup opens a save dialog and then a message box. The save dialog gets the file name,
        ' and the message box is answered OK.
        Using answers As New Answerer(Function(f)
                                          If IsMessageBox(f) Then
                                              f.DialogResult = DialogResult.OK
                                          Else
                                              ChooseFile(f, file)
                                          End If
                                          Return True
                                      End Function)
            Click(CType(Part(form, "btnBackup"), Control))
            Dim until As Date = Now.AddSeconds(10)
            ' The loop waits up to ten seconds for both windows to be answered, since the message
            ' box comes after the backup has run.
            Do While answers.Seen.Count < 2 AndAlso Now < until
                Pump(100)
            Loop
        End Using
        ' Bodies are gathered from the top folders and one level of subfolders, then sorted, so
        ' order does not matter. The count is 8.
        Dim before As String() = Bodies(New SMS().SMSFolderList.SelectMany(Function(f) f.SMSList.Concat(f.SubFolderList.SelectMany(Function(s) s.SMSList))))
        Assert.Equal(8, before.Length)

        ' An empty phone: every message goes, the folders stay.
        IO.File.WriteAllText(Path.Combine(phone, "messages.txt"), "")
        Using New Answerer(Function(f)
                               ChooseFile(f, file)
                               Return True
                           End Function)
            ' Restore reads the file chosen in the open dialog back into the emptied store.
            Click(CType(Part(form, "btnRestore"), Control))
        End Using
        Assert.Equal({"Lunch at 12?", "The meeting moved to Thursday." & vbLf & "Please bring the drawings.", "Your balance is 23.50."}, Bodies(Messages("Inbox")))
        Assert.Equal(Bodies(New SMS().SMSFolderList.SelectMany(Function(f) f.SMSList.Concat(f.SubFolderList.SelectMany(Function(s) s.SMSList)))), before)
        Assert.Single(Messages("Inbox\Work"))
        ' The Inbox stays selected, so the list shows its three restored messages.
        Assert.Equal(3, list.Items.Count)
        ' The progress counts each folder's messages once: it ends at the total.
        Assert.Equal(8L, CType(Part(form, "NdProgressBar"), PriviZo.Windows.Controls.ndProgressBar).Value)
    End Sub

    <Fact>
    Public Sub ExportWritesOneRowPerMessageWithSystemMasksAndNumberedFolders()
        Dim file As String = Path.Combine(phone, "export.xml")
        OpenManager()
        ' Fire calls the form's method by name; its Object result is cast to Boolean.
        Assert.True(CBool(Fire(form, "SaveSmsRecordToXML", file)))
        Using table As New DataTable()
            table.ReadXml(file)
            ' Distinct name:id:level triples give one entry per folder. Both sides are sorted, so
            ' the order of the rows in the file does not matter.
            Dim folders = table.Rows.Cast(Of DataRow)().Select(Function(r) String.Format("{0}:{1}:{2}", r("FolderName"), r("FolderID"), r("Level"))).Distinct().ToArray()
            ' System folders by their masks; Work (in the Inbox) counts up from 100. Saved (101) is empty.
            Assert.Equal({"Inbox:2:0", "Work:100:2", "Sent Items:4:0", "Deleted Items:5:0", "Drafts:1:0"}.OrderBy(Function(s) s), folders.OrderBy(Function(s) s))
            Dim draft As DataRow = table.Rows.Cast(Of DataRow)().First(Function(r) CStr(r("FolderName")) = "Drafts")
            ' The draft row carries the flag value and recipient exactly as stored on the phone.
            Assert.Equal(33, CInt(draft("ReadFlag")))
            Assert.Equal("15800002222", draft("Recipient"))
        End Using
    End Sub

    <Fact>
    Public Sub ReplyOpensAComposerWithTheConversationAndReusesItNextTime()
        OpenManager()
        ' Reply on a received message opens one composer addressed to the sender. Its history
        ' holds both directions in time order: the received line comes before the reply.
        list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "Wang, Li").Selected = True
        Fire(Part(form, "llbReply"), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
        Dim composer As SendSMSForm = OpenSendForms().Single()
        Assert.Equal({"13912345678"}, composer.GetNumberArray())
        Dim history As String = composer.txt_History.Text
        Assert.True(history.IndexOf("Lunch at 12?") < history.IndexOf("Yes, see you there."))

        ' A second Reply reuses the open composer instead of opening another.
        Fire(Part(form, "llbReply"), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
        Assert.Single(OpenSendForms())
    End Sub

    <Fact>
    Public Sub ForwardOpensAComposerWithTheText()
        OpenManager()
        list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "10086").Selected = True
        Fire(Part(form, "llbSendTo"), "OnLinkClicked", New LinkLabelLinkClickedEventArgs(Nothing))
        ' Forward copies the selected body into a new composer.
        Assert.Equal("Your balance is 23.50.", OpenSendForms().Single().txt_SMS.Text)
    End Sub

    <Fact>
    Public Sub NewMessageOpensAnEmptyComposer()
        OpenManager()
        Click(CType(Part(form, "btnNewSMS"), Control))
        ' A new message starts with no recipients.
        Assert.Empty(OpenSendForms().Single().GetNumberArray())
    End Sub

    <Fact>
    Public Sub AutoClearDeletesTheTickedFoldersMessagesInTheDateRange()
        OpenManager()
        ' The auto-clear form gets the date range and ticks Receive and Sent before pressing its
        ' Clear. Every other modal window, such as the confirmation, is answered Yes.
        Using New Answerer(Function(f)
                               If TypeOf f Is AutoClearSMSForm Then
                                   CType(Part(f, "DateTimePickerStart"), DateTimePicker).Value = #3/1/2010#
                                   CType(Part(f, "DateTimePickerEnd"), DateTimePicker).Value = #3/2/2010#
                                   CType(Part(f, "chkReceive"), CheckBox).Checked = True
                                   CType(Part(f, "chkSent"), CheckBox).Checked = True
                                   Click(CType(Part(f, "btnClear"), Control))
                               Else
                                   f.DialogResult = DialogResult.Yes
                               End If
                               Return True
                           End Function)
            Click(CType(Part(form, "btnAutoClear"), Control))
        End Using
        ' Only messages inside the range and in the ticked folders go: Sent Items empties, and
        ' Drafts, not ticked, keeps its message. The list, still on the Inbox, shows the one
        ' message left.
        Assert.Equal({"Your balance is 23.50."}, Bodies(Messages("Inbox")))
        Assert.Empty(Messages("Sent Items"))
        Assert.Single(Messages("Drafts"))
        Assert.Equal({"Your balance is 23.50."}, Shown())
    End Sub
End Class
