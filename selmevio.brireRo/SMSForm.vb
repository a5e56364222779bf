' Provides a window for browsing, searching, marking, deleting, moving, exporting and restoring
' text messages held on a connected phone. The tree mixes real device folders, whose nodes hold an
' SMSFolderItem in Tag, with virtual views tagged "unRead", "send" and "read", and each virtual
' view has one child per contact category. Almost every handler resolves its backing folder from
' the selected node's tag type: the node's own folder, SentItems for "send" and its children, or
' the Inbox otherwise. Each list row keeps its SMSItem in Tag, so device calls that return the IDs
' they handled can be matched back to rows and to cached folder lists. Bulk device work runs in
' batches of 25 behind a progress panel, and the form refuses to close while that panel is
' visible.
Imports System.Text
Imports System.IO
Imports selmevio.ndWin32
Imports WindowsMobile

Public Class SMSForm
    Inherits GuiBaseForm

#Region "variable"
    ''' <summary>
    ''' Signature used with Invoke to marshal connect and disconnect notifications onto the form's
    ''' thread; the Boolean is passed through unchanged to ConnectStateChange.
    ''' </summary>
    Private Delegate Sub ConnectStateChangeDelegate(ByVal isConnected As Boolean)
    Private FLAG_UNREAD As Integer = 1
    Private tnTree As TreeNode
    ''' <summary>
    ''' Starts as a localized default and is overwritten in LoadTree with the device's own
    ''' wastebasket folder name, so the move confirmation in DelSMS names the folder as it appears
    ''' in the tree.
    ''' </summary>
    Private WASTEBASKET_NAME As String = MyResource.GetString("SMS.Message.Recycler") '垃圾箱名字
    ''' <summary>
    ''' Message store created in InitControls before LoadTree runs; every virtual view and every
    ''' restore lookup resolves its folder through GetFolder on this one instance.
    ''' </summary>
    Private smsManager As SMS = Nothing
    Private frmWait As New WaitForm
    Private ParentNode As TreeNode
    ''' <summary>
    ''' Set when the list selection becomes empty and cleared when a row is selected again;
    ''' TimerCheck reads it 10 ms later so a brief empty selection does not blank the detail pane if
    ''' a new selection arrives first.
    ''' </summary>
    Private bClear As Boolean = False
    ''' <summary>
    ''' Folders rebuilt from an imported XML file, keyed by the integer FolderID written on export.
    ''' LoadSms fills it after clearing it, and RestoreSMS then walks it in ascending key order to
    ''' push each folder to the phone.
    ''' </summary>
    Private smsFolderList As New SortedList(Of Integer, SMSFolderItem)
#End Region

#Region "构造函数"
    Public Sub New()
        Me.InitializeComponent()

        AddHandler Me.FormClosed, Sub(sender As Object, e As FormClosedEventArgs)
                                  End Sub

        ' Registers the close, export, import and import-from-device buttons with the base form;
        ' the remaining buttons are not passed to AddToControl here.
        Me.AddToControl(Me.btnExit)
        Me.AddToControl(Me.btnBackup)
        Me.AddToControl(Me.btnRestore)
        Me.AddToControl(Me.btnImportFormiPhone)
    End Sub

    ''' <summary>
    ''' Notifications may be raised off the UI thread, and WinForms controls may only be touched
    ''' from the thread that owns them, so the state change is marshalled through Invoke when
    ''' required and called directly otherwise.
    ''' </summary>
    Private Sub myPhone_Disconnect(ByVal sender As Object, ByVal args As iPhone.NotificationMessage)
        If Me.InvokeRequired = True Then
            Me.Invoke(New ConnectStateChangeDelegate(AddressOf ConnectStateChange), New Object() {False})
        Else
            Me.ConnectStateChange(False)
        End If
    End Sub

    ''' <summary>
    ''' Same marshalling as the disconnect handler, passing True so refresh and delete become
    ''' available again.
    ''' </summary>
    Private Sub myPhone_Connect(ByVal sender As Object, ByVal args As iPhone.NotificationMessage)
        If Me.InvokeRequired = True Then
            Me.Invoke(New ConnectStateChangeDelegate(AddressOf ConnectStateChange), New Object() {True})
        Else
            Me.ConnectStateChange(True)
        End If
    End Sub

    ''' <summary>
    ''' Refresh and delete are the only controls tied to connection state; the selection-dependent
    ''' links keep whatever LoadLabel last set.
    ''' </summary>
    Private Sub ConnectStateChange(ByVal isConnected As Boolean)
        Me.btnRefresh.Enabled = isConnected
        Me.btnDelete.Enabled = isConnected
    End Sub

    ''' <summary>
    ''' Keeps the form hidden behind a wait dialog while the message store is created and the tree
    ''' is built, then shows it once the tree and initial selection exist.
    ''' </summary>
    Protected Overrides Sub InitControls()
        Me.Visible = False
        frmWait.ShowAndSetText(MyResource.GetString("Wait.Connect"))

        Me.NdLayoutContainer.InfoPanelVisible = False
        ' Called directly with Nothing arguments to size the list columns and window region before
        ' any rows exist; the handler ignores both arguments.
        SMSForm_Resize(Nothing, Nothing)

        ' The store has to exist before LoadTree, which enumerates smsManager.SMSFolderList and
        ' resolves virtual views through it.
        smsManager = New SMS()
        LoadTree()
        frmWait.Close()

        Me.Visible = True
    End Sub
#End Region

#Region "界面设置"

    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()
        ' Runs before the captions below are assigned; the count label reflects whichever node is
        ' selected at this moment, or the default caption when none is.
        Me.SetCountLabel()

        Me.Text = MyResource.GetString("SMS.Text")
        Me.lvwList.Columns(0).Text = MyResource.GetString("SMS.Columns.Contact")
        Me.lvwList.Columns(1).Text = Resource.GetInstance.GetString("SMS.Columns.Attach")
        Me.lvwList.Columns(2).Text = Resource.GetInstance.GetString("SMS.Columns.Content")
        Me.lvwList.Columns(3).Text = MyResource.GetString("SMS.Columns.SMSTime")
        Me.lbContactTag.Text = MyResource.GetString("SMS.Tag.Contact")
        Me.lbTimeTag.Text = MyResource.GetString("SMS.Tag.SMSTime")
        Me.llbReply.Text = MyResource.GetString("SMS.Reply")
        Me.llbSendTo.Text = MyResource.GetString("SMS.CopyTo")
        Me.llbTellTo.Text = Resource.GetInstance.GetString("SMS.Label.TellTo")

        btnDelete.LabelText = MyResource.GetString("Common.Button.Delete")
        btnExit.LabelText = MyResource.GetString("Common.Button.Close")
        btnRefresh.LabelText = MyResource.GetString("Common.Button.Refresh")
        btnBackup.LabelText = MyResource.GetString("Common.Button.Export")
        btnRestore.LabelText = MyResource.GetString("Common.Button.Import")
        btnNewSMS.LabelText = MyResource.GetString("SMS.Button.NewSMS")
        Me.btnImportFormiPhone.LabelText = MyResource.GetString("SMS.Button.ImportiPhone")
        btnAutoClear.LabelText = MyResource.GetString("SMS.Button.AutoClear")
        Me.mnuiToXml.Text = Resource.GetInstance.GetString("SMS.Button.ExportXml")
        Me.mnuiToExcel.Text = Resource.GetInstance.GetString("SMS.Button.ExportName")
    End Sub

    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()

        ' The same bitmap is used by both resize handlers to cut the window's shaped region with
        ' BitmapRegion.CreateControlRegion, so changing it requires rebuilding the region.
        ndGuiBackground = MyResourceDLL.GetImage("bgr_white")

        btnNewSMS.MouseDownImage = MyResourceDLL.GetImage("button1_d")
        btnNewSMS.MouseHoverImage = MyResourceDLL.GetImage("button1_h")
        btnNewSMS.MouseLeaveImage = MyResourceDLL.GetImage("button1")

        btnDelete.MouseDownImage = MyResourceDLL.GetImage("button1_d")
        btnDelete.MouseHoverImage = MyResourceDLL.GetImage("button1_h")
        btnDelete.MouseLeaveImage = MyResourceDLL.GetImage("button1")

        btnExit.MouseDownImage = MyResourceDLL.GetImage("button_d")
        btnExit.MouseHoverImage = MyResourceDLL.GetImage("button_h")
        btnExit.MouseLeaveImage = MyResourceDLL.GetImage("button")

        btnRefresh.MouseDownImage = MyResourceDLL.GetImage("button1_d")
        btnRefresh.MouseHoverImage = MyResourceDLL.GetImage("button1_h")
        btnRefresh.MouseLeaveImage = MyResourceDLL.GetImage("button1")

        btnBackup.MouseDownImage = MyResourceDLL.GetImage("button_d")
        btnBackup.MouseHoverImage = MyResourceDLL.GetImage("button_h")
        btnBackup.MouseLeaveImage = MyResourceDLL.GetImage("button")

        btnRestore.MouseDownImage = MyResourceDLL.GetImage("button_d")
        btnRestore.MouseHoverImage = MyResourceDLL.GetImage("button_h")
        btnRestore.MouseLeaveImage = MyResourceDLL.GetImage("button")

        Me.btnImportFormiPhone.MouseDownImage = MyResourceDLL.GetImage("button_d")
        Me.btnImportFormiPhone.MouseHoverImage = MyResourceDLL.GetImage("button_h")
        Me.btnImportFormiPhone.MouseLeaveImage = MyResourceDLL.GetImage("button")

        ' Rebuilds the region right after ndGuiBackground changes; the auto-clear button images
        ' assigned afterwards do not affect the region.
        Me.Form_Resize(Me, New EventArgs)

        Me.btnAutoClear.MouseDownImage = MyResourceDLL.GetImage("button1_d")
        Me.btnAutoClear.MouseHoverImage = MyResourceDLL.GetImage("button1_h")
        Me.btnAutoClear.MouseLeaveImage = MyResourceDLL.GetImage("button1")
    End Sub
#End Region

#Region "加载TreeView和ListView"
    ''' <summary>
    ''' Searches only the direct children of objNode, with no recursion. A real folder node matches
    ''' when its Mask equals mask; a "read" or "unRead" node matches when mask is the Inbox's mask,
    ''' and a "send" node when it is the SentItems mask. For example, asking the favourites node for
    ''' the SentItems mask returns the "send" child. Returns Nothing when no child matches.
    ''' </summary>
    Private Function FindNodeByMask(ByVal mask As SMSFolderMask, ByVal objNode As TreeNode) As TreeNode
        Dim nd As TreeNode
        For Each nd In objNode.Nodes
            If nd.Tag IsNot Nothing Then
                Dim folder As SMSFolderItem
                ' Tag type is checked by its runtime type name, the same convention used
                ' throughout this form to tell real folders from string-tagged virtual nodes.
                If nd.Tag.GetType().Name = "SMSFolderItem" Then
                    folder = CType(nd.Tag, SMSFolderItem)
                    If folder.Mask = mask Then
                        Return nd
                    End If
                End If

                If nd.Tag.GetType.Name = "String" Then
                    If nd.Tag = "read" OrElse nd.Tag = "unRead" Then
                        folder = smsManager.GetFolder(SMSFolderMask.Inbox)
                        If folder.Mask = mask Then
                            Return nd
                        End If
                    End If

                    If nd.Tag = "send" Then
                        folder = smsManager.GetFolder(SMSFolderMask.SentItems)
                        If folder.Mask = mask Then
                            Return nd
                        End If
                    End If
                End If

            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Depth-first search of the whole subtree below objNode for the node whose folder ID bytes
    ''' equal folderID, checking each child before its descendants, so the first match in tree order
    ''' wins. Real folder nodes compare their own ID; string-tagged nodes compare SentItems when
    ''' they or their parent are tagged "send", and the Inbox otherwise, so category children of
    ''' "read" and "unRead" resolve to the Inbox.
    ''' </summary>
    Private Function FindNodeByFolderID(ByVal folderID As Byte(), ByVal objNode As TreeNode) As TreeNode
        Dim nd As TreeNode
        For Each nd In objNode.Nodes
            If nd.Tag IsNot Nothing Then
                Dim folder As SMSFolderItem
                If nd.Tag.GetType.Name = "SMSFolderItem" Then
                    folder = CType(nd.Tag, SMSFolderItem)
                    If ByteArrayEquals(folder.ID, folderID) Then
                        Return nd
                    End If
                End If

                If nd.Tag.GetType.Name = "String" Then

                    ' nd.Parent is never Nothing here because only children of objNode are
                    ' visited.
                    If nd.Tag = "send" OrElse nd.Parent.Tag = "send" Then
                        folder = smsManager.GetFolder(SMSFolderMask.SentItems)
                        If ByteArrayEquals(folder.ID, folderID) Then
                            Return nd
                        End If
                    Else
                        folder = smsManager.GetFolder(SMSFolderMask.Inbox)
                        If ByteArrayEquals(folder.ID, folderID) Then
                            Return nd
                        End If
                    End If
                End If

            End If

            ' Recursion runs for every child whatever its tag, so folders nested at any depth
            ' below the starting node are reached.
            Dim tmp = FindNodeByFolderID(folderID, nd)
            If tmp IsNot Nothing Then
                Return tmp
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds f as a child node keyed and labelled by its name, with closed and open folder icons,
    ''' then recurses so the node hierarchy mirrors f.SubFolderList at every depth. The
    ''' SMSFolderItem in Tag is what the rest of the form uses to recognise a real folder.
    ''' </summary>
    Protected Sub LoadSubTree(ByVal objNode As TreeNode, ByVal f As SMSFolderItem)
        Dim fold As TreeNode = objNode.Nodes.Add(f.Name, f.Name)
        fold.ImageKey = "FolderClose"
        fold.SelectedImageKey = "FolderOpen"
        fold.Tag = f

        For Each sf As SMSFolderItem In f.SubFolderList
            LoadSubTree(fold, sf)
        Next

    End Sub

    '加载树
    Protected Sub LoadTree()
        ' Rebuilds the tree from scratch in a fixed shape: the root device node; a management
        ' branch holding the device folders; and a favourites branch holding the unread, sent and
        ' read views, each with one child per contact category. Other methods rely on this shape,
        ' such as ParentNode.Nodes(0) being the management branch.
        tvwTree.Nodes.Clear()
        Dim strDeviceFullName As String = MyResource.GetString("SMS.Columns.1")
        ParentNode = New TreeNode(strDeviceFullName)

        ParentNode.Nodes.Clear()
        ' Assigning an Integer to the String Name property gives the key "0".
        ParentNode.Name = 0
        tvwTree.Nodes.Add(ParentNode)
        ' The root is selected first so a selection always exists, even when the device reports no
        ' Inbox; an Inbox folder found below replaces it.
        tvwTree.SelectedNode = ParentNode

        Dim nodeReadSMS As TreeNode, nodeSendSMS As TreeNode, nodeManagerSMS As TreeNode, nodeUnReadSMS As TreeNode
        nodeManagerSMS = New TreeNode(Resource.GetInstance.GetString("SMS.TreeNode.SMSManagerment"))
        ' Added first so it is ParentNode.Nodes(0), the branch MoveSMSByList and
        ' AddSms2SendSMSForm search for real folders.
        ParentNode.Nodes.Add(nodeManagerSMS)

        Dim nodeSMS As TreeNode = New TreeNode(Resource.GetInstance.GetString("Common.Form.Favorite"))
        ParentNode.Nodes.Add(nodeSMS)

        nodeUnReadSMS = New TreeNode(Resource.GetInstance.GetString("SMS.TreeNode.UnreadSMS"))
        nodeSMS.Nodes.Add(nodeUnReadSMS)
        ' The tag strings "unRead", "send" and "read" are the keys every other method compares to
        ' map a virtual view onto the Inbox or SentItems.
        nodeUnReadSMS.Tag = "unRead"
        ' Category children get the category name as Tag; LoadList later passes that tag and the
        ' parent's tag to GetSmsByContactType.
        Me.AddNodeByType(nodeUnReadSMS)

        nodeSendSMS = New TreeNode(Resource.GetInstance.GetString("SMS.TreeNode.SendHistory"))
        nodeSMS.Nodes.Add(nodeSendSMS)
        nodeSendSMS.Tag = "send"
        Me.AddNodeByType(nodeSendSMS)
        nodeReadSMS = New TreeNode(Resource.GetInstance.GetString("SMS.TreeNode.ReadHistory")) ' "已读短信"
        nodeSMS.Nodes.Add(nodeReadSMS)
        nodeReadSMS.Tag = "read"
        Me.AddNodeByType(nodeReadSMS)

        ' Top-level device folders get icons chosen by mask, while nested folders added by
        ' LoadSubTree always get the generic folder icons.
        For Each folder As SMSFolderItem In smsManager.SMSFolderList
            Dim objNode As TreeNode = nodeManagerSMS.Nodes.Add(folder.Name, folder.Name)
            objNode.ImageKey = GetImageNameIDByType(folder.Mask)
            objNode.SelectedImageKey = GetImageNameIDByType(folder.Mask)
            objNode.Tag = folder
            For Each subFolder As SMSFolderItem In folder.SubFolderList
                LoadSubTree(objNode, subFolder)
            Next

            ' If more than one top-level folder has the Inbox mask, the last one enumerated
            ' becomes the initial selection.
            If folder.Mask = SMSFolderMask.Inbox Then
                tvwTree.SelectedNode = objNode
            ElseIf folder.Mask = SMSFolderMask.Wastebasket Then
                ' Captures the wastebasket's real name for the DelSMS confirmation text.
                WASTEBASKET_NAME = folder.Name
            End If
        Next

        ' Only the favourites branch is expanded; the management branch stays collapsed until the
        ' user opens it.
        nodeSMS.Expand()
    End Sub

    ''' <summary>
    ''' Maps a standard folder mask to an image key from the tree's image list; every other mask,
    ''' including None, gets the generic closed-folder key.
    ''' </summary>
    Private Function GetImageNameIDByType(ByVal mask As SMSFolderMask) As String
        Select Case mask
            Case SMSFolderMask.Inbox
                Return "BoxReceive.png"
            Case SMSFolderMask.Outbox
                Return "BoxSend.png"
            Case SMSFolderMask.SentItems
                Return "EmailSend.png"
            Case SMSFolderMask.Wastebasket
                Return "EmailDeleted.png"
            Case SMSFolderMask.Temporary
                Return "smsTemp.png"
            Case Else
                Return "FolderClose"
        End Select
    End Function

    'Add list records
    Private Sub SetCountLabel()
        ' The header shows the selected node's full tree path followed by the localized count text
        ' in parentheses, built from the current number of list rows; with no selected node it
        ' falls back to a fixed caption.
        If Not Me.tvwTree.SelectedNode Is Nothing Then
            Me.Label.Text = Me.tvwTree.SelectedNode.FullPath & " (" & String.Format(MyResource.GetString("SMS.Label.Count"), Me.lvwList.Items.Count.ToString) & ")"
        Else
            Me.Label.Text = MyResource.GetString("Contact.Label.Text")
        End If
    End Sub

    ''' <summary>
    ''' An empty search accepts every message. Otherwise the text must occur, case-sensitively under
    ''' the current culture, in any address, the contact name or the body. For example, searching
    ''' "55" accepts a message whose address contains "55" even if its name and body do not.
    ''' </summary>
    Private Function SearchFilter(ByVal Search As String, ByVal smsData As SMSItem) As Boolean
        If Search.Length > 0 Then
            For Each addr As String In smsData.PhoneAddress
                If addr.IndexOf(Search) <> -1 Then
                    Return True
                End If
            Next

            If smsData.PhoneName.IndexOf(Search) <> -1 Then
                Return True
            End If

            If smsData.MessageBody.IndexOf(Search) <> -1 Then
                Return True
            End If
        Else
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds one row per message that passes the search: contact name, a city looked up from the
    ''' first address, the body and a short timestamp. The SMSItem is kept in Tag, which deletes,
    ''' moves, replies and flag changes all read back.
    ''' </summary>
    Private Sub AddListItem(ByVal Search As String, ByVal smsData As SMSItem)
        If SearchFilter(Search, smsData) = False Then
            Return
        End If

        ' The contact name serves as both key and text, so several rows can share a key; the code
        ' reaches messages only through Tag, never through the key.
        Dim li As ListViewItem = Me.lvwList.Items.Add(smsData.PhoneName, smsData.PhoneName, 0)
        Dim loc As String = String.Empty

        If smsData.PhoneAddress.Count > 0 Then
            Dim addr As String = smsData.PhoneAddress(0)

            ' Only the first address is looked up, so a multi-recipient message shows the first
            ' recipient's city; with no addresses the city column stays empty.
            loc = WindowsComputer.CallerLocation.Instance.GetLocationInfo(addr).City
        End If

        li.SubItems.Add(loc)
        ' Unread messages are shown bold; SetRead and SetReadSMS switch the font when the flag
        ' changes on the device.
        If Not smsData.IsRead Then '未读则加粗
            li.Font = New System.Drawing.Font(li.Font, FontStyle.Bold)
        End If

        ' Two-digit year for the compact list column; the detail pane in LoadLabel shows the
        ' four-digit year.
        Dim timeStr As String = smsData.DateTime.ToString("yy-MM-dd HH:mm")
        li.SubItems.Add(smsData.MessageBody)
        li.SubItems.Add(timeStr)
        li.Tag = smsData

        ' The count label is refreshed after every added row, so it counts up while a folder
        ' loads.
        Me.SetCountLabel()
    End Sub


    ''' <summary>
    ''' Search overload: appends matching rows without clearing the list, since its caller clears it
    ''' first. It covers real folders and the virtual read, unread and sent views, and the root node
    ''' (level 0) adds nothing. Afterwards the rows are sorted newest first.
    ''' </summary>
    Private Sub LoadList(ByVal Search As String)
        If Me.tvwTree.SelectedNode.Level <> 0 AndAlso Me.tvwTree.SelectedNode.Tag IsNot Nothing Then
            If Me.tvwTree.SelectedNode.Tag.GetType.Name = "SMSFolderItem" Then
                Dim fold As SMSFolderItem = Me.tvwTree.SelectedNode.Tag
                If Not fold Is Nothing Then
                    For Each smsData As SMSItem In fold.SMSList
                        Me.AddListItem(Search, smsData)
                    Next
                End If
            End If

            If Me.tvwTree.SelectedNode.Tag.GetType.Name = "String" Then
                ' Parent is never Nothing here because the enclosing check excluded the level-0
                ' root.
                If Me.tvwTree.SelectedNode.Tag = "read" OrElse Me.tvwTree.SelectedNode.Tag = "unRead" OrElse Me.tvwTree.SelectedNode.Parent.Tag = "read" OrElse Me.tvwTree.SelectedNode.Parent.Tag = "unRead" Then
                    Dim fold As SMSFolderItem = smsManager.GetFolder(SMSFolderMask.Inbox)

                    For Each smsData As SMSItem In fold.SMSList
                        If Me.tvwTree.SelectedNode.Tag = "read" AndAlso smsData.IsRead = True Then
                            Me.AddListItem(Search, smsData)
                        End If
                        If Me.tvwTree.SelectedNode.Tag = "unRead" AndAlso smsData.IsRead = False Then
                            Me.AddListItem(Search, smsData)
                        End If
                    Next
                End If

                If Me.tvwTree.SelectedNode.Tag = "send" OrElse Me.tvwTree.SelectedNode.Parent.Tag = "send" Then
                    Dim fold As SMSFolderItem = smsManager.GetFolder(SMSFolderMask.SentItems)
                    For Each smsData As SMSItem In fold.SMSList
                        Me.AddListItem(Search, smsData)
                    Next
                End If
            End If
        End If

        Me.SetCountLabel()
        ' Sorting by the time column descending orders the rows; removing the sorter on the next
        ' line leaves them in that order while stopping automatic re-sorting of rows added later.
        ' Because the sorter is always removed, the next call finds none and the descending order
        ' is not toggled.
        Me.ListViewSort(Me.SMSTime.Index, Me.lvwList, SortOrder.Descending)
        Me.ListViewSort(-1, Me.lvwList)
    End Sub

    ''' <summary>
    ''' Main loader on selection and refresh: clears rows and sorting, then resolves the backing
    ''' folder from the selected node — its own SMSFolderItem, SentItems for "send" and its
    ''' children, or the Inbox for any other string tag. The reply, forward and call links are left
    ''' disabled until a row is selected.
    ''' </summary>
    Public Sub LoadList(Optional ByVal bRefresh As Boolean = False)

        Me.lvwList.Items.Clear()
        Me.ListViewSort(-1, Me.lvwList)
        Me.SetCountLabel()

        If Me.tvwTree.SelectedNode.Level <> 0 Then
            If Me.tvwTree.SelectedNode.Tag IsNot Nothing Then
                Dim fold As SMSFolderItem
                If Me.tvwTree.SelectedNode.Tag.GetType.Name = "String" Then
                    If Me.tvwTree.SelectedNode.Tag = "send" OrElse Me.tvwTree.SelectedNode.Parent.Tag = "send" Then
                        fold = smsManager.GetFolder(SMSFolderMask.SentItems)
                    Else
                        fold = smsManager.GetFolder(SMSFolderMask.Inbox)
                    End If
                End If
                If Me.tvwTree.SelectedNode.Tag.GetType.Name = "SMSFolderItem" Then
                    fold = CType(Me.tvwTree.SelectedNode.Tag, SMSFolderItem)
                End If

                If bRefresh = True Then
                    ' Resetting SMSList is how this form refreshes a folder; the same reset is
                    ' applied to destination folders after moves and deletes, and the loop below
                    ' reads SMSList again.
                    fold.SMSList = Nothing
                End If
                If Not fold Is Nothing Then

                    ' Virtual views filter by read state, and "send" lists every sent message;
                    ' category children match none of these three tags here and are filled
                    ' afterwards by GetSmsByContactType.
                    For Each smsData As SMSItem In fold.SMSList
                        If Me.tvwTree.SelectedNode.Tag.GetType.Name = "String" Then
                            If Me.tvwTree.SelectedNode.Tag = "read" AndAlso smsData.IsRead = True Then
                                Me.AddListItem("", smsData)
                            End If
                            If Me.tvwTree.SelectedNode.Tag = "unRead" AndAlso smsData.IsRead = False Then
                                Me.AddListItem("", smsData)
                            End If
                            If Me.tvwTree.SelectedNode.Tag = "send" Then
                                Me.AddListItem("", smsData)
                            End If
                        End If
                        If Me.tvwTree.SelectedNode.Tag.GetType.Name = "SMSFolderItem" Then
                            Me.AddListItem("", smsData)
                        End If
                    Next

                    If Me.tvwTree.SelectedNode.Tag.GetType.Name = "String" Then
                        ' Runs only for leaf nodes that have a parent, and not on refresh; the
                        ' parent's tag tells GetSmsByContactType which folder and read state to
                        ' filter by.
                        If bRefresh = False AndAlso Not (Me.tvwTree.SelectedNode.Parent Is Nothing) AndAlso Me.tvwTree.SelectedNode.GetNodeCount(True) = 0 Then
                            Me.GetSmsByContactType(Me.tvwTree.SelectedNode.Tag, Me.tvwTree.SelectedNode.Parent.Tag)
                        End If
                    End If
                End If
            End If
        Else
            ' The root node has nothing to reload, so refresh is disabled for it.
            Me.btnRefresh.Enabled = False
        End If

        Me.llbTellTo.Enabled = False
        Me.llbReply.Enabled = False
        Me.llbSendTo.Enabled = False
    End Sub

    Protected Sub LoadLabel()
        ' Syncs the detail pane and actions with the first selected row. Calling is allowed only
        ' when the message has exactly one address; reply, forward and delete are allowed for any
        ' selection. With no selection every action is disabled and the three detail labels are
        ' emptied.
        If Me.lvwList.SelectedItems.Count > 0 Then
            Dim SMSData As SMSItem = CType(Me.lvwList.SelectedItems(0).Tag, SMSItem)
            If SMSData.PhoneAddress.Count = 1 Then
                Me.llbTellTo.Enabled = True
            Else
                Me.llbTellTo.Enabled = False
            End If

            Me.llbReply.Enabled = True
            Me.llbSendTo.Enabled = True
            Me.btnDelete.Enabled = True

            Dim objText As SMSItem = Me.lvwList.SelectedItems(0).Tag
            Me.lbContact.Text = objText.PhoneName
            Me.lbContent.Text = objText.MessageBody
            ' Full four-digit year here, unlike the compact list column.
            Me.lbTime.Text = objText.DateTime.ToString("yyyy-MM-dd HH:mm")
        Else
            Me.llbTellTo.Enabled = False
            Me.llbReply.Enabled = False
            Me.llbSendTo.Enabled = False
            Me.btnDelete.Enabled = False
            Me.lbContact.Text = String.Empty
            Me.lbContent.Text = String.Empty
            Me.lbTime.Text = String.Empty
        End If
    End Sub
#End Region

#Region "单击控件事件"
    Private Sub llbTellTo_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbTellTo.LinkClicked
        AddNum2DialForm()
    End Sub

    Private Sub llbReply_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbReply.LinkClicked
        AddSms2SendSMSForm()
    End Sub

    Private Sub llbSendTo_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbSendTo.LinkClicked
        SendToSMS()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RefreshSMS()
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        DelSMS()
    End Sub

    Private Sub btnNewSMS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewSMS.Click
        Dim frmSendSMS As New SendSMSForm
        frmSendSMS.Show()
    End Sub
    ''' <summary>
    ''' Drops the export menu just below the clicked control, 10 pixels from its left edge;
    ''' sender.Height is read late-bound.
    ''' </summary>
    Private Sub btnBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.mnuExport.Show(CType(sender, Control), New Point(10, sender.Height))
    End Sub

    Private Sub btnAutoClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAutoClear.Click
        ' The auto-clear dialog receives this form and the shared message store and is shown
        ' modally.
        Dim dlgAutoClear As New AutoClearSMSForm(Me, smsManager)
        dlgAutoClear.ShowDialog()
    End Sub

    ''' <summary>
    ''' Reloads the list and detail pane for the new node, then adjusts captions and refresh. For
    ''' drafts, which have the Temporary mask, the reply link reads as send. Refresh is first
    ''' enabled for any non-root node, then overridden for string-tagged nodes so that only the
    ''' three virtual views keep it, which leaves category children without refresh.
    ''' </summary>
    Private Sub tvwTree_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwTree.AfterSelect
        Me.LoadList()
        Me.LoadLabel()
        If Me.tvwTree.SelectedNode.Tag IsNot Nothing AndAlso Me.tvwTree.SelectedNode.Tag.GetType.Name = "SMSFolderItem" Then
            ' MASK is resolved late-bound; Visual Basic late binding ignores case, so it reaches
            ' the folder's Mask property.
            If CInt(Me.tvwTree.SelectedNode.Tag.MASK) = SMSFolderMask.Temporary Then
                Me.llbReply.Text = Resource.GetInstance.GetString("SMS.Label.Send")
            Else
                Me.llbReply.Text = Resource.GetInstance.GetString("SMS.Reply")
            End If
        End If

        If Me.tvwTree.SelectedNode.Level <> 0 Then
            Me.btnRefresh.Enabled = True
        Else
            Me.btnRefresh.Enabled = False
        End If

        If Me.tvwTree.SelectedNode.Tag IsNot Nothing AndAlso Me.tvwTree.SelectedNode.Tag.GetType.Name = "String" Then
            If Me.tvwTree.SelectedNode.Tag = "unRead" OrElse Me.tvwTree.SelectedNode.Tag = "read" OrElse Me.tvwTree.SelectedNode.Tag = "send" Then
                Me.btnRefresh.Enabled = True
            Else
                Me.btnRefresh.Enabled = False
            End If
        End If
    End Sub

    Private Sub lvwList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwList.SelectedIndexChanged
        '处理find定位时,选中行瞬时消失问题
        Dim lst As ListView = CType(sender, ListView)

        ' A non-empty selection cancels any pending clear and updates the pane at once. For
        ' exactly one unread row, TimerFlags is armed with that row in its Tag; the row is marked
        ' read only if it is still selected when the timer ticks, so briefly passing over rows
        ' does not mark them.
        If lst.SelectedItems.Count > 0 Then
            bClear = False
            Me.LoadLabel()
            Me.TimerFlags.Stop()
            If Me.lvwList.SelectedItems.Count = 1 Then
                Dim SmsData As SMSItem = CType(Me.lvwList.SelectedItems(0).Tag, SMSItem)
                If SmsData.IsRead = False Then
                    Me.TimerFlags.Tag = Me.lvwList.SelectedItems(0)
                    Me.TimerFlags.Start()
                End If
            Else
                Me.TimerFlags.Stop()
            End If
        Else
            ' An empty selection is applied late: TimerCheck clears the pane after 10 ms unless a
            ' new selection has reset bClear to False by then.
            bClear = True
            Me.TimerCheck.Interval = 10
            Me.TimerCheck.Start()
        End If
    End Sub

    ''' <summary>
    ''' One-shot tick: clears the pane only if the selection is still empty, then stops itself so it
    ''' never repeats.
    ''' </summary>
    Private Sub TimerCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerCheck.Tick
        If bClear Then
            Me.LoadLabel()
        End If
        CType(sender, Timer).Stop()
    End Sub

    Private Sub SMSForm_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Fixed widths for contact (220), city (75) and time (120); content takes what remains
        ' minus 25. For example, a 900-pixel list gives 900 - 220 - 120 - 75 - 25 = 460 for
        ' content.
        Me.Contact.Width = 220
        Me.Attach.Width = 75
        Me.SMSTime.Width = 120
        Me.Content.Width = Me.lvwList.Width - Me.Contact.Width - Me.SMSTime.Width - Me.Attach.Width - 25
        ' The region is also rebuilt by Form_Resize, which handles the same event.
        selmevio.ndWin32.BitmapRegion.CreateControlRegion(Me, Me.ndGuiBackground)
    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NdSearch.TextChangedByTimer
        ' Clears rows and reloads the current node through the search overload, then refreshes the
        ' pane because the previous selection no longer exists.
        Me.lvwList.Items.Clear()
        Me.LoadList(NdSearch.SearchText)
        Me.LoadLabel()
    End Sub
    Private Sub lvwlist_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwList.ColumnClick
        ' Repeated clicks on the same header flip the direction through ListViewSort; clicking a
        ' different header starts ascending.
        Me.ListViewSort(e.Column, CType(sender, ListView))
    End Sub

    ''' <summary>
    ''' Installs a ListViewItemComparer for Column, or removes sorting when Column is -1. If the
    ''' current sorter is on the same column, its order flips (ascending to descending, descending
    ''' to ascending, anything else to None) and objSortOrder is ignored; if it is on another
    ''' column, that header's image is cleared. Any exception, such as a column out of range, leaves
    ''' the list unsorted.
    ''' </summary>
    Private Sub ListViewSort(ByVal Column As Integer, ByVal objListView As ListView, Optional ByVal objSortOrder As SortOrder = SortOrder.Ascending)
        Dim objSorter As ListViewItemComparer = objListView.ListViewItemSorter
        If objSorter IsNot Nothing Then
            If Column = objSorter.Column Then
                Select Case objSorter.SortOrder
                    Case SortOrder.Ascending
                        objSortOrder = SortOrder.Descending
                    Case SortOrder.Descending
                        objSortOrder = SortOrder.Ascending
                    Case Else
                        objSortOrder = SortOrder.None
                End Select
            Else
                objListView.Columns(objSorter.Column).ImageIndex = -1
            End If
        End If

        Try
            If Column = -1 Then
                objListView.ListViewItemSorter = Nothing
            Else
                Dim objHead As ColumnHeader = objListView.Columns(Column)
                objListView.ListViewItemSorter = New ListViewItemComparer(Column, objSortOrder)
            End If
        Catch ex As Exception
            objListView.ListViewItemSorter = Nothing
        End Try
    End Sub

    Private Sub lvwList_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwList.MouseDoubleClick
        ' A left double-click marks the first selected row read, then opens the compose window for
        ' it with conversation history.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            SetRead(True, lvwList.SelectedItems.Item(0))
            AddSms2SendSMSForm()
        End If
    End Sub

    Private Sub lvwList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwList.KeyDown
        ' Ctrl+A selects every row by setting Selected on each item in turn.
        If e.Control = True AndAlso e.KeyCode = Keys.A Then
            For Each objItem As ListViewItem In Me.lvwList.Items
                objItem.Selected = True
            Next
        End If
    End Sub

    Private Sub lvwList_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvwList.KeyUp
        ' Delete moves the selection to the wastebasket, or deletes it outright when the current
        ' folder is already the wastebasket; Shift+Delete always deletes outright. Both ask for
        ' confirmation first.
        If e.KeyCode = Keys.Delete Then
            If e.Shift Then 'compellentDelete
                DelSMS(True)
            Else
                DelSMS()
            End If
        End If
    End Sub

    Private Sub lvwList_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwList.MouseUp
        ' Builds a fresh context menu on each right-click, enabling items by selection count: with
        ' none, only new and refresh; with one, everything except calling a multi-address message;
        ' with several, new, delete, move, read, unread and refresh.
        If e.Button <> Windows.Forms.MouseButtons.Right Then
            Return
        End If
        Dim addrString As String = String.Empty
        If lvwList.SelectedItems.Count > 0 Then
            Dim item As SMSItem = lvwList.SelectedItems(0).Tag
            If item.PhoneAddress.Count > 0 Then
                addrString = item.PhoneAddress(0)
            End If
        End If
        ' An address such as "Home <5551234>" is reduced to the text after "<" with trailing ">"
        ' trimmed, giving "5551234"; an address without "<" passes through unchanged. The result
        ' becomes every item's Tag and is used by the save action.
        Dim idx As Integer = addrString.IndexOf("<")
        Dim addr As String = addrString
        If idx <> -1 Then
            addr = addrString.Substring(idx + 1).Trim(">"c)
        End If
        Dim msr As New ContextMenuStrip()

        Dim snewStr As String = selmevio.ndWin32.Resource.GetInstance.GetString("ToolStripMenuItem.SMS.New")
        Dim sdelstr As String = selmevio.ndWin32.Resource.GetInstance.GetString("ToolStripMenuItem.SMS.Del")
        Dim smovestr As String = selmevio.ndWin32.Resource.GetInstance.GetString("SMS.Label.Mobile")
        Dim ssavestr As String = selmevio.ndWin32.Resource.GetInstance.GetString("SMS.Label.Tell")
        Dim replystr As String
        ' For drafts the reply item reads as send, matching the reply link caption set in
        ' AfterSelect.
        If Not Me.tvwTree.SelectedNode.Tag Is Nothing Then
            If Me.tvwTree.SelectedNode.Tag.GetType.Name = "SMSFolderItem" AndAlso Me.tvwTree.SelectedNode.Tag.MASK = SMSFolderMask.Temporary Then
                replystr = selmevio.ndWin32.Resource.GetInstance.GetString("SMS.Label.SendSms")
            Else
                replystr = selmevio.ndWin32.Resource.GetInstance.GetString("ToolStripMenuItem.SMS.Reply")
            End If
        End If
        Dim sendtostr As String = selmevio.ndWin32.Resource.GetInstance.GetString("ToolStripMenuItem.SMS.SendTo")
        Dim savestr As String = selmevio.ndWin32.Resource.GetInstance.GetString("SMS.Label.SaveContact")
        Dim refreshstr As String = selmevio.ndWin32.Resource.GetInstance.GetString("ToolStripMenuItem.SMS.Refresh")
        If lvwList.SelectedItems.Count = 0 Then
            AddMenuItem(msr, True, "new", addr, snewStr)
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, False, "del", addr, sdelstr)
            AddMenuItem(msr, False, "move", addr, smovestr)
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, False, "telto", addr, ssavestr)
            AddMenuItem(msr, False, "reply", addr, replystr)
            AddMenuItem(msr, False, "sendto", addr, sendtostr)
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, False, "save", addr, savestr)
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, False, "read", addr, Resource.GetInstance.GetString("SMS.Label.SetRead"))
            AddMenuItem(msr, False, "unread", addr, Resource.GetInstance.GetString("SMS.Label.SetUnread"))
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, True, "refresh", addr, refreshstr)
        ElseIf lvwList.SelectedItems.Count = 1 Then
            AddMenuItem(msr, True, "new", addr, snewStr)
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, True, "del", addr, sdelstr)
            AddMenuItem(msr, True, "move", addr, smovestr)
            msr.Items.Add(New ToolStripSeparator())
            Dim itm As SMSItem = lvwList.SelectedItems(0).Tag
            If itm.PhoneAddress.Count > 1 Then
                AddMenuItem(msr, False, "telto", addr, ssavestr)
            Else
                AddMenuItem(msr, True, "telto", addr, ssavestr)
            End If
            AddMenuItem(msr, True, "reply", addr, replystr)
            AddMenuItem(msr, True, "sendto", addr, sendtostr)
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, True, "save", addr, savestr)
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, True, "read", addr, Resource.GetInstance.GetString("SMS.Label.SetRead"))
            AddMenuItem(msr, True, "unread", addr, Resource.GetInstance.GetString("SMS.Label.SetUnread"))
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, True, "refresh", addr, refreshstr)
        ElseIf lvwList.SelectedItems.Count > 1 Then
            AddMenuItem(msr, True, "new", addr, snewStr)
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, True, "del", addr, sdelstr)
            AddMenuItem(msr, True, "move", addr, smovestr)
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, False, "telto", addr, ssavestr)
            AddMenuItem(msr, False, "reply", addr, replystr)
            AddMenuItem(msr, False, "sendto", addr, sendtostr)
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, False, "save", addr, savestr)
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, True, "read", addr, Resource.GetInstance.GetString("SMS.Label.SetRead"))
            AddMenuItem(msr, True, "unread", addr, Resource.GetInstance.GetString("SMS.Label.SetUnread"))
            msr.Items.Add(New ToolStripSeparator())
            AddMenuItem(msr, True, "refresh", addr, refreshstr)
        End If

        ' Shown at the cursor's screen position rather than attached to the list as its
        ' ContextMenuStrip.
        msr.Show(Control.MousePosition.X, Control.MousePosition.Y)

    End Sub

    Private Sub lvwList_ContextMenuStripChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub lvwList_ContextMenuChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvwList.ContextMenuChanged

    End Sub
    Private Sub ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag is never Nothing here because AddMenuItem always sets it, possibly to an empty
        ' string.
        Dim tmp As String = sender.Tag.ToString()
        Dim result As Object = Nothing
        ' Dispatches on the item Name assigned in AddMenuItem; only the save action uses the
        ' address carried in Tag.
        Select Case sender.Name.ToString().ToLower()
            Case "new"
                Me.CreateSMS()
            Case "telto"
                Me.AddNum2DialForm()
            Case "reply"
                Me.AddSms2SendSMSForm()
            Case "sendto"
                Me.SendToSMS()
            Case "save"
                Me.SaveToContact(tmp)
            Case "del"
                Me.DelSMS()
            Case "move"
                Me.MoveSMSByList()
            Case "refresh"
                Me.RefreshSMS()
            Case "read"
                Me.SetReadSMS(True)
            Case "unread"
                Me.SetReadSMS(False)
        End Select
    End Sub

    ''' <summary>
    ''' Runs on the export worker with its own SMS instance rather than smsManager. Every message
    ''' becomes one row holding folder name, a numeric folder ID, a level, flags, time, address,
    ''' body, display name and recipients. Top-level folders whose mask lies between Temporary and
    ''' Wastebasket use the mask as their ID; other top-level folders and all subfolders take
    ''' consecutive numbers starting at 100. Returns True after writing the file.
    ''' </summary>
    Private Function SaveSmsRecordToXML(ByVal fileName As String) As Boolean
        Dim smsReader As New SMS
        If Not smsReader Is Nothing Then
            Using dtSMS As New DataTable()
                dtSMS.TableName = "SMSRecord"
                dtSMS.Columns.Add("FolderName", Type.GetType("System.String"))
                dtSMS.Columns.Add("FolderID", Type.GetType("System.String"))
                dtSMS.Columns.Add("Level", Type.GetType("System.Int32"))
                dtSMS.Columns.Add("ReadFlag", Type.GetType("System.Int32"))
                dtSMS.Columns.Add("Time", Type.GetType("System.DateTime"))
                dtSMS.Columns.Add("Address", Type.GetType("System.String"))
                dtSMS.Columns.Add("Content", Type.GetType("System.String"))
                dtSMS.Columns.Add("DisplayName", Type.GetType("System.String"))
                dtSMS.Columns.Add("Recipient", Type.GetType("System.String"))

                Dim id As Integer = 100
                For Each fold As SMSFolderItem In smsReader.SMSFolderList
                    Dim smsId As Integer = 0
                    ' For example, a standard folder writes its mask value as its ID, while the
                    ' first other folder gets 100 and the next one 101.
                    If fold.Mask >= SMSFolderMask.Temporary AndAlso fold.Mask <= SMSFolderMask.Wastebasket Then
                        smsId = fold.Mask
                    Else
                        smsId = id
                        id += 1
                    End If

                    Me.WriteSMSInfo(fold, smsId, dtSMS, 0)
                    If fold.SubFolderList.Count > 0 Then
                        ' id is passed ByRef so numbering keeps increasing through nested
                        ' subfolders and carries back into this loop for the next top-level
                        ' folder.
                        Me.WriteSubFolderInfo(fold, smsId, id, dtSMS)
                    End If
                Next
                ' WriteSchema embeds the column types in the file, so LoadSms reads Time back as
                ' DateTime and Level and ReadFlag as integers.
                dtSMS.WriteXml(fileName, XmlWriteMode.WriteSchema)
            End Using
            Return True
        End If
    End Function

    ''' <summary>
    ''' Appends one row per message of ParentFolder. Columns are filled by position and must stay in
    ''' the order declared both here and in LoadSms. ReadFlag receives the whole Flags value.
    ''' </summary>
    Private Sub WriteSMSInfo(ByVal ParentFolder As SMSFolderItem, ByVal FolderID As Integer, ByVal dt As DataTable, ByVal level As Integer)
        Dim row As DataRow
        For Each msg As SMSItem In ParentFolder.SMSList
            row = dt.NewRow()
            row(0) = ParentFolder.Name
            row(1) = FolderID
            row(2) = level
            row(3) = msg.Flags
            row(4) = msg.DateTime
            row(5) = msg.SenderMailAddress
            row(6) = msg.MessageBody
            row(7) = msg.SenderName
            row(8) = msg.RecipientString
            dt.Rows.Add(row)
        Next
    End Sub

    ''' <summary>
    ''' Numbers subfolders depth-first: each folder takes the next id before its children do, so a
    ''' parent always has a smaller ID than its descendants. The value written as each row's level
    ''' is the parent's ID, which LoadSms uses as a key into smsFolderList to find the parent;
    ''' parent rows are written before child rows.
    ''' </summary>
    Private Sub WriteSubFolderInfo(ByVal ParentFolder As SMSFolderItem, ByVal ParentID As Integer, ByRef id As Integer, ByVal dtSMS As DataTable)
        For Each fold As SMSFolderItem In ParentFolder.SubFolderList
            Dim smsId As Integer = id
            id += 1
            Me.WriteSMSInfo(fold, smsId, dtSMS, ParentID)
            If fold.SubFolderList.Count > 0 Then
                Me.WriteSubFolderInfo(fold, smsId, id, dtSMS)
            End If
        Next
    End Sub

    Private Sub SaveToContact(ByVal strPhoneNumber As String)
        Dim obj As Object = Nothing

        ' Loads the contact editor form by class name from UILibrary.dll in the application
        ' folder, passing the number as the only element of the argument array, and shows it when
        ' loading returned an object.
        Dim assemblyFile As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "\UILibrary.dll"
        Dim nameClass As String = "ContactEditForm"
        Dim pVal(0) As Object
        pVal(0) = strPhoneNumber

        obj = LoadClass(assemblyFile, nameClass, pVal)

        If Not obj Is Nothing Then
            obj.Show()
        End If
    End Sub

    Private Sub CreateSMS()
        ' Opens an empty compose window with no recipient.
        ShowSendSMS.Reply("")
    End Sub

    Private Sub DelSMS(Optional ByVal compellentDelete As Boolean = False)
        ' Removes the selected messages from the folder behind the current node. Outside the
        ' wastebasket they are moved there after a move prompt; inside it, or when
        ' compellentDelete is set, they are deleted after a delete prompt. Only IDs the device
        ' returns as done are removed from the list and from the folder's cached SMSList, so
        ' messages it did not handle stay visible.
        If Me.lvwList.SelectedItems.Count > 0 Then
            Dim bDeleted As Boolean = False

            Dim msg As String = String.Format(selmevio.ndWin32.Resource.GetInstance.GetString("SMS.Message.MoveSms"), WASTEBASKET_NAME)

            Dim fold As SMSFolderItem

            If Me.tvwTree.SelectedNode.Tag.GetType.Name = "SMSFolderItem" Then
                fold = CType(Me.tvwTree.SelectedNode.Tag, SMSFolderItem)
            End If

            If Me.tvwTree.SelectedNode.Tag.GetType.Name = "String" Then
                If Me.tvwTree.SelectedNode.Tag = "send" OrElse Me.tvwTree.SelectedNode.Parent.Tag = "send" Then
                    fold = smsManager.GetFolder(SMSFolderMask.SentItems)
                Else
                    fold = smsManager.GetFolder(SMSFolderMask.Inbox)
                End If
            End If

            If fold.Mask = SMSFolderMask.Wastebasket Or compellentDelete Then
                msg = MyResource.GetString("SMS.Message.IsDeleteSelectSMS")
                bDeleted = True
            End If

            If MessageBox.Show(msg, MyResource.GetString("Message.Title.Info"), _
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                ' The selection is copied first because removing ListViewItems changes
                ' SelectedItems while it is being enumerated.
                Dim objItems As New List(Of ListViewItem)
                For Each objItem As ListViewItem In Me.lvwList.SelectedItems
                    objItems.Add(objItem)
                Next

                Me.Cursor = Cursors.WaitCursor

                ShowProgressBar()
                Me.NdLayoutContainer.ndInfoTitle = Resource.GetInstance.GetString("SMS.Label.Delete")
                Me.NdProgressBar.Maximum = objItems.Count
                Dim ListIDArray As New List(Of Byte())
                Dim folderID As Byte() = fold.ID
                ' Batch size for each device call. For example, 60 selected messages go as 25 and
                ' 25 inside the loop, then the remaining 10 in the flush after it, and the
                ' progress bar advances by each batch's count.
                Dim perCount As Integer = 25
                For index As Integer = 0 To objItems.Count - 1
                    Dim smsid As Byte() = objItems.Item(index).Tag.ID
                    ListIDArray.Add(smsid)

                    If ListIDArray.Count >= perCount Then
                        Dim doneIDs As List(Of Byte())
                        If bDeleted Or compellentDelete Then
                            doneIDs = WindowsMobile.SMS.Delete(folderID, ListIDArray)
                        Else
                            Dim ks As SMSFolderItem = smsManager.GetFolder(SMSFolderMask.Wastebasket)
                            doneIDs = WindowsMobile.SMS.Move(folderID, ks.ID, ListIDArray)
                            ' The wastebasket's cached list is reset after each move so it is read
                            ' again the next time it is viewed.
                            ks.SMSList = Nothing
                        End If
                        ' Each remaining row is compared by ID bytes against the returned IDs; a
                        ' match removes the row and drops the message from the source folder's
                        ' cache.
                        For Each objItem As ListViewItem In objItems
                            Dim smsdata As SMSItem = CType(objItem.Tag, SMSItem)
                            For Each sid As Byte() In doneIDs
                                If ByteArrayEquals(sid, smsdata.ID) Then
                                    objItem.Remove()
                                    fold.SMSList.Remove(smsdata)
                                    Exit For
                                End If
                            Next
                        Next
                        Me.NdProgressBar.Value += ListIDArray.Count
                        ' DoEvents lets the progress panel repaint between batches; while it is
                        ' visible, FormClosing refuses to close the window.
                        System.Windows.Forms.Application.DoEvents()
                        ListIDArray.Clear()
                    End If
                Next

                ' Flushes the final partial batch with the same delete-or-move logic.
                If ListIDArray.Count > 0 Then
                    Dim doneIDs As List(Of Byte())
                    If bDeleted Or compellentDelete Then
                        doneIDs = WindowsMobile.SMS.Delete(folderID, ListIDArray)
                    Else
                        Dim ks As SMSFolderItem = smsManager.GetFolder(SMSFolderMask.Wastebasket)
                        doneIDs = WindowsMobile.SMS.Move(folderID, ks.ID, ListIDArray)
                        ks.SMSList = Nothing
                    End If

                    For Each objItem As ListViewItem In objItems
                        Dim smsdata As SMSItem = CType(objItem.Tag, SMSItem)
                        For Each sid As Byte() In doneIDs
                            If ByteArrayEquals(sid, smsdata.ID) Then
                                objItem.Remove()
                                fold.SMSList.Remove(smsdata)
                                Exit For
                            End If
                        Next
                    Next
                    Me.NdProgressBar.Value += ListIDArray.Count
                    System.Windows.Forms.Application.DoEvents()
                    ListIDArray.Clear()
                End If

                Me.NdLayoutContainer.InfoPanelVisible = False
                Me.SetCountLabel()
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub

    Private Sub MoveSMSByList()
        ' Moves the selection into a folder chosen in SelectFolderForm, which receives the
        ' management branch's folder nodes. The source folder is resolved from the current node as
        ' in DelSMS. Batching, progress and row removal follow DelSMS with 25 messages per device
        ' call.
        If Me.lvwList.SelectedItems.Count > 0 Then
            Dim dlg As New SelectFolderForm(Me.tvwTree.Nodes.Item(0).Nodes.Item(0).Nodes, Me.ImageList2)

            Dim fold As SMSFolderItem
            If Me.tvwTree.SelectedNode.Tag.GetType.Name = "String" Then
                If Me.tvwTree.SelectedNode.Tag = "send" OrElse Me.tvwTree.SelectedNode.Parent.Tag = "send" Then
                    fold = smsManager.GetFolder(SMSFolderMask.SentItems)
                Else
                    fold = smsManager.GetFolder(SMSFolderMask.Inbox)
                End If
            End If
            If Me.tvwTree.SelectedNode.Tag.GetType.Name = "SMSFolderItem" Then
                fold = CType(Me.tvwTree.SelectedNode.Tag, SMSFolderItem)
            End If
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

                If dlg.SelectFolderID Is fold.ID Then
                    Return
                End If
                Me.Cursor = Cursors.WaitCursor
                Dim objItems As New List(Of ListViewItem)

                For Each objItem As ListViewItem In Me.lvwList.SelectedItems
                    objItems.Add(objItem)
                Next

                ShowProgressBar()
                Me.NdLayoutContainer.ndInfoTitle = Resource.GetInstance.GetString("SMS.Label.Move")
                Me.NdProgressBar.Maximum = objItems.Count
                Dim idArray As New List(Of Byte())
                Dim folderID As Byte() = fold.ID
                Dim perCount As Integer = 25
                For index As Integer = 0 To objItems.Count - 1
                    Dim smsid As Byte() = objItems.Item(index).Tag.ID
                    idArray.Add(smsid)

                    If idArray.Count >= perCount Then
                        ' The destination folder is looked up on every batch by searching the
                        ' management branch for the chosen ID; its cached list is reset after each
                        ' move so it is read again.
                        Dim dst As SMSFolderItem = Me.FindNodeByFolderID(dlg.SelectFolderID, Me.ParentNode.Nodes.Item(0)).Tag
                        Dim doneIDs As List(Of Byte()) = WindowsMobile.SMS.Move(folderID, dst.ID, idArray)
                        dst.SMSList = Nothing
                        For Each objItem As ListViewItem In objItems
                            Dim smsdata As SMSItem = CType(objItem.Tag, SMSItem)
                            For Each sid As Byte() In doneIDs
                                If ByteArrayEquals(sid, smsdata.ID) Then
                                    objItem.Remove()
                                    fold.SMSList.Remove(smsdata)
                                    Exit For
                                End If
                            Next
                        Next
                        Me.NdProgressBar.Value += idArray.Count
                        System.Windows.Forms.Application.DoEvents()
                        idArray.Clear()
                    End If
                Next

                If idArray.Count > 0 Then
                    Dim dst As SMSFolderItem = Me.FindNodeByFolderID(dlg.SelectFolderID, Me.ParentNode.Nodes.Item(0)).Tag
                    Dim doneIDs As List(Of Byte()) = WindowsMobile.SMS.Move(folderID, dst.ID, idArray)
                    dst.SMSList = Nothing
                    For Each objItem As ListViewItem In objItems
                        Dim smsdata As SMSItem = CType(objItem.Tag, SMSItem)
                        For Each sid As Byte() In doneIDs
                            If ByteArrayEquals(sid, smsdata.ID) Then
                                objItem.Remove()
                                fold.SMSList.Remove(smsdata)
                                Exit For
                            End If
                        Next
                    Next

                    Me.NdProgressBar.Value += idArray.Count
                    System.Windows.Forms.Application.DoEvents()
                    idArray.Clear()
                End If

                Me.NdLayoutContainer.InfoPanelVisible = False
                Me.SetCountLabel()
                Me.Cursor = Cursors.Default
            End If

            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub SendToSMS()
        ' Forwards only the body of the first selected message to a new send window through
        ' ShowSendSMS.SendTo.
        If Me.lvwList.SelectedItems.Count > 0 Then
            Dim SMSData As SMSItem = CType(Me.lvwList.SelectedItems(0).Tag, SMSItem)
            ShowSendSMS.SendTo(SMSData.MessageBody)
        End If
    End Sub

    Private Sub AddMenuItem(ByRef menuList As ContextMenuStrip, ByVal enabled As Boolean, ByVal name As String, ByVal tag As String, ByVal text As String)
        ' Name drives dispatch in ToolStripMenuItem_Click, so it must match one of that handler's
        ' Case labels; Tag carries the extracted address.
        Dim menu As ToolStripMenuItem = New ToolStripMenuItem()
        menu.Name = name
        menu.Tag = tag
        menu.Text = text
        menu.Enabled = enabled
        AddHandler menu.Click, AddressOf ToolStripMenuItem_Click
        menuList.Items.Add(menu)
    End Sub

    Private Sub AddNum2DialForm()
        ' Puts the first address of the first selected message into the dial form. A dial form is
        ' created from UILibrary.dll first to learn its Name; if an open form already has that
        ' name, the open one is activated and reused, and otherwise the new one is shown.
        ' TelNumber is set late-bound in both cases.
        Dim SmsData As SMSItem = CType(Me.lvwList.SelectedItems(0).Tag, SMSItem)

        Dim toStr As String = String.Empty
        If SmsData.PhoneAddress.Count > 0 Then
            toStr = SmsData.PhoneAddress(0)
        End If
        Dim obj As Object = Nothing

        obj = LoadClass(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "\UILibrary.dll", "DialForm", New Object() {})

        For Each frm As Windows.Forms.Form In Application.OpenForms
            If obj IsNot Nothing AndAlso frm.Name = obj.Name Then
                obj = frm
                obj.Activate()
                obj.TelNumber = toStr
                Exit Sub
            End If
        Next

        If Not obj Is Nothing Then
            obj.Show()
            obj.TelNumber = toStr
        End If
    End Sub


    Private Sub AddSms2SendSMSForm()
        ' Opens a compose window for the first selected message. Drafts are reopened for editing
        ' with their message ID and folder ID. Otherwise an open send window already addressed to
        ' this sender is activated and flashed instead of opening another. A new window gets all
        ' addresses and, for Inbox, SentItems and virtual views, the conversation history; any
        ' other folder adds only this message.
        Dim fold As SMSFolderItem
        If Me.tvwTree.SelectedNode.Tag.GetType.Name = "SMSFolderItem" Then
            fold = CType(Me.tvwTree.SelectedNode.Tag, SMSFolderItem)
        End If

        Dim SmsData As SMSItem = CType(Me.lvwList.SelectedItems(0).Tag, SMSItem)

        ' Drafts are identified by the Temporary mask; the type-name test comes first because fold
        ' is only assigned for real folder nodes.
        If Me.tvwTree.SelectedNode.Tag.GetType.Name = "SMSFolderItem" AndAlso fold.Mask = SMSFolderMask.Temporary Then
            Dim frmSendSMS As New SendSMSForm
            Dim draftsItemID As Byte()
            draftsItemID = SmsData.ID
            frmSendSMS.DraftsSMSID = draftsItemID
            frmSendSMS.DraftsFolderID = Me.tvwTree.SelectedNode.Tag.ID

            For Each strNumber As String In SmsData.PhoneAddress
                frmSendSMS.AddNumber(strNumber)
            Next
            frmSendSMS.txt_SMS.Text = SmsData.MessageBody
            frmSendSMS.Show()
            Exit Sub
        End If

        ' Open send windows are recognised by Name; a window counts as a match only if one of its
        ' numbers equals this message's MailAddress after both pass through SMS.GeneralNumber.
        For Each frm As Form In Application.OpenForms
            If frm.Name = "SendSMSForm" Then
                Dim frmSendSMS As SendSMSForm = CType(frm, SendSMSForm)
                Dim arrNo As List(Of String) = frmSendSMS.GetNumberArray
                For Each strNumber As String In arrNo
                    Dim strNewNum As String = WindowsMobile.SMS.GeneralNumber(strNumber)
                    Dim strOldNum As String = WindowsMobile.SMS.GeneralNumber(SmsData.MailAddress)
                    If strOldNum = strNewNum Then
                        frmSendSMS.Activate()
                        frmSendSMS.FlashWindow()
                        Return
                    End If
                Next
            End If
        Next

        Dim dlg As New SendSMSForm
        For Each strNumber As String In SmsData.PhoneAddress
            dlg.AddNumber(strNumber)
        Next
        If Me.tvwTree.SelectedNode.Tag.GetType.Name = "SMSFolderItem" AndAlso (fold.Mask = SMSFolderMask.Inbox Or fold.Mask = SMSFolderMask.SentItems) Then

        ElseIf Me.tvwTree.SelectedNode.Tag.GetType.Name = "String" Then
            '无处理
        Else
            dlg.AddSmshistory(SmsData)
            dlg.Show()
            Exit Sub
        End If

        ' History is collected from every top-level Inbox and SentItems folder for messages
        ' sharing any of this message's addresses, keyed by timestamp so the sorted list yields
        ' the oldest first.
        Dim smsSortedList As New SortedList(Of String, SMSItem)
        Dim strAddrList As New List(Of String)
        For Each strNumber As String In SmsData.PhoneAddress
            strAddrList.Add(WindowsMobile.SMS.GeneralNumber(strNumber))
        Next
        Dim folderNode As TreeNode
        For Each folderNode In ParentNode.Nodes.Item(0).Nodes
            fold = CType(folderNode.Tag, SMSFolderItem)
            If fold IsNot Nothing AndAlso (fold.Mask = SMSFolderMask.Inbox OrElse fold.Mask = SMSFolderMask.SentItems) Then
                For Each SmsText As SMSItem In fold.SMSList
                    For Each strNumber As String In SmsText.PhoneAddress
                        Dim strTmp As String = WindowsMobile.SMS.GeneralNumber(strNumber)

                        If strAddrList.Contains(strTmp) Then
                            Dim dttime As String = SmsText.DateTime.ToString("yyyyMMddHHmmss")
                            Dim newtime As String = dttime
                            Dim i As Integer = 0
                            ' A second message in the same second as key T gets key T&"0", and a
                            ' third T&"1"; both sort after T in the order they were found.
                            While smsSortedList.ContainsKey(newtime)
                                newtime = dttime & i.ToString
                                i += 1
                            End While
                            smsSortedList.Add(newtime, SmsText)
                            ' Exit For stops after the first matching address so each message is
                            ' added to the history only once.
                            Exit For
                        End If
                    Next
                Next
            End If
        Next
        For Each objPair As KeyValuePair(Of String, SMSItem) In smsSortedList
            dlg.AddSmshistory(objPair.Value)
        Next

        dlg.Show()
    End Sub

    Private Sub RefreshSMS()
        ' Reloads the current node with bRefresh set so the folder's cached list is reset, then
        ' resyncs the detail pane because the selection is gone.
        Me.Cursor = Cursors.WaitCursor
        LoadList(True)
        LoadLabel()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub SetReadSMS(ByVal bIsRead As Boolean)
        ' Sets the read state of all selected messages in one device call. Only messages whose
        ' state differs are sent; rows are then updated just for the IDs SMS.SetFlags returns,
        ' dropping bold when marked read and adding it when marked unread.
        If Me.lvwList.SelectedItems.Count <= 0 Then
            Return
        End If

        Dim objItems As New List(Of ListViewItem)
        For Each objItem As ListViewItem In Me.lvwList.SelectedItems
            objItems.Add(objItem)
        Next

        Dim fold As SMSFolderItem
        If Me.tvwTree.SelectedNode.Tag.GetType.Name = "String" Then
            If Me.tvwTree.SelectedNode.Tag = "send" OrElse Me.tvwTree.SelectedNode.Parent.Tag = "send" Then
                fold = smsManager.GetFolder(SMSFolderMask.SentItems)
            Else
                fold = smsManager.GetFolder(SMSFolderMask.Inbox)
            End If
        End If
        If Me.tvwTree.SelectedNode.Tag.GetType.Name = "SMSFolderItem" Then
            fold = CType(Me.tvwTree.SelectedNode.Tag, SMSFolderItem)
        End If

        Dim listIDs As New List(Of Byte())
        Dim folderID As Byte() = fold.ID
        For Each li As ListViewItem In objItems
            Dim item As SMSItem = CType(li.Tag, SMSItem)
            If bIsRead <> item.IsRead Then
                listIDs.Add(item.ID)
            End If
        Next
        Dim updateIDs As List(Of Byte()) = WindowsMobile.SMS.SetFlags(folderID, listIDs, bIsRead)

        For Each li As ListViewItem In objItems
            Dim item As SMSItem = CType(li.Tag, SMSItem)
            For Each id As Byte() In updateIDs
                ' Returned IDs are matched by their first four bytes read as an Int32, not by the
                ' full byte comparison that deletes and moves use.
                If BitConverter.ToInt32(id, 0) = BitConverter.ToInt32(item.ID, 0) Then
                    DirectCast(li.Tag, SMSItem).IsRead = bIsRead
                    If bIsRead Then
                        li.Font = New System.Drawing.Font(li.Font, FontStyle.Regular)
                    Else
                        li.Font = New System.Drawing.Font(li.Font, FontStyle.Bold)
                    End If
                    Exit For
                End If
            Next
        Next

    End Sub

#End Region

#Region "定时事件"

    Private Sub TimerFlags_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerFlags.Tick
        ' Fires for the row armed in SelectedIndexChanged; the row is marked read only if it is
        ' still selected, and the timer stops so it fires once per arming.
        Dim lvi As ListViewItem = CType(sender.Tag, ListViewItem)
        If lvi.Selected Then
            SetRead(True, lvi)
        End If
        sender.Stop()
    End Sub

    Private Sub SetRead(ByVal bIsRead As Boolean, ByVal objItem As ListViewItem)
        ' Marks a still-selected row read on the device using its folder ID and message ID. On
        ' success it drops the bold font and updates the cached SMSItem; rows whose state already
        ' equals bIsRead are skipped.
        If objItem.Selected Then
            Dim item As SMSItem = CType(objItem.Tag, SMSItem)
            If item.IsRead <> bIsRead Then
                If WindowsMobile.SMS.SetFlags(item.FolderID, item.ID, True) Then
                    objItem.Font = New System.Drawing.Font(objItem.Font, FontStyle.Regular)
                    item.IsRead = True
                End If
            End If
        End If
    End Sub

#End Region

#Region "显示隐藏执行进度条"
    Private Sub ShowProgressBar()
        ' Resets the shared panel to a default title and zero progress, then shows it; callers set
        ' their own title and Maximum afterwards. FormClosing blocks closing while this panel is
        ' visible, and each caller hides it when its work completes.
        Me.NdLayoutContainer.ndInfoTitle = Resource.GetInstance.GetString("SMS.Label.Title")
        Me.labelProcess.Text = String.Empty
        Me.NdProgressBar.Value = 0
        Me.NdLayoutContainer.InfoPanelVisible = True
        System.Windows.Forms.Application.DoEvents()
    End Sub
#End Region

#Region "窗体关闭时或窗体Resize"
    Private Sub SMSForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is refused while the info panel shows a running delete, move, import or export.
        If Me.NdLayoutContainer.InfoPanelVisible = True Then
            System.Windows.Forms.MessageBox.Show(Resource.GetInstance.GetString("SMS.Message.CannotCloseForm"), Resource.GetInstance.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
            e.Cancel = True
        End If
    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Rebuilds the window's shaped region from the background bitmap after every resize.
        BitmapRegion.CreateControlRegion(Me, Me.ndGuiBackground)
    End Sub
#End Region

#Region "XML文件操作及数据加载函数"
    Public Shared Function Deserialize(Of T)(ByVal file As String) As T
        ' Reads a single object of type T from a file with binary serialization. It returns T's
        ' default value when the file cannot be opened or read, or when its content is not a T,
        ' because every exception is swallowed.
        Dim result As T = Nothing
        Try
            Dim formatter As Runtime.Serialization.IFormatter = New _
                Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            Using streamIn As Stream = New FileStream(file, FileMode.Open, _
                FileAccess.Read, FileShare.Read)
                result = DirectCast(formatter.Deserialize(streamIn), T)
            End Using
        Catch
        End Try

        Return result
    End Function

    Private Sub AddNodeByType(ByVal ownerNode As System.Windows.Forms.TreeNode)
        ' Adds one child per contact category from the contact cache, with the category name as
        ' both text and Tag; LoadList treats these string-tagged leaves as category filters.
        For Each strType As String In WindowsComputer.ContactCache.Instance.Categories
            Dim newNode As TreeNode = New TreeNode(strType)
            newNode.Tag = strType
            ownerNode.Nodes.Add(newNode)
        Next
    End Sub

    Private Sub GetSmsByContactType(ByVal contactType As String, ByVal parentTagValue As String)
        ' Lists messages exchanged with contacts in a category. The mobile, home and business
        ' numbers of every contact in that category, with categories compared case-insensitively,
        ' are formatted with PhoneNumberFormat and collected. Then, according to the parent view,
        ' read or unread Inbox messages are matched on their sender address, and sent messages on
        ' any recipient or on their single address. When the category yields no numbers nothing is
        ' listed.
        Dim phoneNumList As New List(Of String)
        Dim ci As WindowsMobile.ContactItem
        For Each kv As KeyValuePair(Of Integer, WindowsMobile.ContactItem) In WindowsComputer.ContactCache.Instance.Contacts
            ci = kv.Value
            If ArrayContain(ci.CategoriesList, contactType) Then
                If Not String.IsNullOrEmpty(PriviZo.SDK.Utility.Common2.PhoneNumberFormat(ci.MobileTelephoneNumber, True)) Then
                    phoneNumList.Add(PriviZo.SDK.Utility.Common2.PhoneNumberFormat(ci.MobileTelephoneNumber, True))
                End If
                If Not String.IsNullOrEmpty(PriviZo.SDK.Utility.Common2.PhoneNumberFormat(ci.HomeTelephoneNumber, True)) Then
                    phoneNumList.Add(PriviZo.SDK.Utility.Common2.PhoneNumberFormat(ci.HomeTelephoneNumber, True))
                End If
                If Not String.IsNullOrEmpty(ci.BusinessTelephoneNumber) Then
                    phoneNumList.Add(PriviZo.SDK.Utility.Common2.PhoneNumberFormat(ci.BusinessTelephoneNumber, True))
                End If
            End If

        Next

        Select Case parentTagValue
            Case "read"
                For Each item As SMSItem In smsManager.GetFolder(SMSFolderMask.Inbox).SMSList
                    If item.IsRead AndAlso phoneNumList.Count > 0 AndAlso phoneNumList.Contains(PriviZo.SDK.Utility.Common2.PhoneNumberFormat(item.SenderMailAddress, True)) Then
                        AddListItem("", item)
                    End If
                Next
            Case "unRead"
                For Each item As SMSItem In smsManager.GetFolder(SMSFolderMask.Inbox).SMSList
                    If Not item.IsRead AndAlso phoneNumList.Count > 0 AndAlso phoneNumList.Contains(PriviZo.SDK.Utility.Common2.PhoneNumberFormat(item.SenderMailAddress, True)) Then
                        AddListItem("", item)
                    End If
                Next
            Case "send"
                For Each item As SMSItem In smsManager.GetFolder(SMSFolderMask.SentItems).SMSList
                    If phoneNumList.Count > 0 Then
                        ' Messages with several recipients match if any recipient's formatted
                        ' number is collected; otherwise MailAddress is compared.
                        If item.RecipientList.Count > 1 Then
                            Dim recipient As WindowsMobile.SMSContact = New WindowsMobile.SMSContact
                            For Each recipient In item.RecipientList
                                If phoneNumList.Contains(PriviZo.SDK.Utility.Common2.PhoneNumberFormat(recipient.Number, True)) Then
                                    AddListItem("", item)
                                    Exit For
                                End If
                            Next
                        Else
                            If phoneNumList.Contains(PriviZo.SDK.Utility.Common2.PhoneNumberFormat(item.MailAddress, True)) Then
                                AddListItem("", item)
                            End If
                        End If
                    End If
                Next
        End Select

    End Sub
#End Region

#Region "ByteArrayEquals"
    Private Function ByteArrayEquals(ByVal b1 As Byte(), ByVal b2 As Byte()) As Boolean
        ' Compares element by element. Nothing on either side is never equal, even when both sides
        ' are Nothing, while two empty arrays are equal.
        If b1 Is Nothing OrElse b2 Is Nothing Then
            Return False
        End If
        If b1.Length <> b2.Length Then
            Return False
        End If
        Dim i As Integer
        For i = 0 To b1.Length - 1
            If b1(i) <> b2(i) Then
                Return False
            End If
        Next
        Return True
    End Function

    Private Function ArrayContain(ByVal strArray As List(Of String), ByVal str As String) As Boolean
        ' Case-insensitive membership test, lower-casing both sides with the current culture.
        Dim s1 As String
        For Each s1 In strArray
            If s1.ToLower = str.ToLower Then
                Return True
            End If
        Next

        Return False
    End Function
#End Region

#Region "数据导出(xml)"
    Private Sub mnuiToXml_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuiToXml.Click, btnBackup.Click
        ' Also handles the export button. Shows the panel with a marquee bar in place of the
        ' normal progress bar and runs the export on the background worker with the chosen path as
        ' its argument; the completion handler switches the bars back.
        Dim dlg As New SaveFileDialog
        dlg.Filter = MyResource.GetString("Contact.Backup.XMLFilter")
        dlg.FileName = "smsHistory.xml"
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.ShowProgressBar()
            Me.NdProgressBar.Visible = False
            Me.ExportProgressBar.Visible = True
            Me.NdLayoutContainer.ndInfoTitle = selmevio.ndWin32.Resource.GetInstance.GetString("SMS.Message.ExportExcel")
            Me.ExportProgressBar.Style = ProgressBarStyle.Marquee
            ExportBackgroundWorker.RunWorkerAsync(dlg.FileName)
        End If
    End Sub

    Private Sub ExportBackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ExportBackgroundWorker.DoWork
        ' Result stays Nothing when SaveSmsRecordToXML does not return True, and CBool(Nothing)
        ' gives False in the completion handler, so only a successful export shows the completion
        ' message.
        Dim fileName As String = e.Argument.ToString()
        Dim worker As System.ComponentModel.BackgroundWorker = TryCast(sender, System.ComponentModel.BackgroundWorker)
        Try
            If Me.SaveSmsRecordToXML(fileName) Then
                e.Result = True
            End If
        Catch ex As Exception
            e.Result = False
        End Try
    End Sub

    Private Sub ExportBackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles ExportBackgroundWorker.RunWorkerCompleted
        ' Runs on the UI thread after the worker finishes and hides the panel whatever the
        ' outcome, which lets the form close again.
        Me.ExportProgressBar.Visible = False
        Me.NdProgressBar.Visible = True
        Me.NdLayoutContainer.InfoPanelVisible = False
        If CBool(e.Result) Then
            Windows.Forms.MessageBox.Show(Me, selmevio.ndWin32.Resource.GetInstance().GetString("Backup.Completed"), selmevio.ndWin32.Resource.GetInstance().GetString("Restore.CompletedTitle"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
#End Region

#Region "数据导入"
    ''' <summary>
    ''' Export and import stay disabled for the whole restore. The order matters: the file is parsed
    ''' into smsFolderList, pushed to the phone, and then the current view is refreshed. Any
    ''' exception skips the remaining steps, closes the progress panel and is shown, and the
    ''' buttons are re-enabled either way.
    ''' </summary>
    Private Sub btnRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestore.Click
        Me.btnBackup.Enabled = False
        Me.btnRestore.Enabled = False
        Dim dlg As New OpenFileDialog
        dlg.Filter = MyResource.GetString("Contact.Backup.XMLFilter")

        Try

            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                '1.加载XML数据
                Me.LoadSms(dlg.FileName)

                '2.添加数据到手机
                Me.RestoreSMS()

                '3.更新TreeView到修改后的screen上
                Me.RefreshSMS()
            End If

        Catch ex As Exception
            Me.btnBackup.Enabled = True
            Me.btnRestore.Enabled = True
            ' Hides the progress panel that RestoreSMS may have left open, so the form can be
            ' closed after a failure.
            Me.NdLayoutContainer.InfoPanelVisible = False
            System.Windows.Forms.MessageBox.Show(ex.Message, Resource.GetInstance.GetString("Common.Message.Info"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Me.btnBackup.Enabled = True
        Me.btnRestore.Enabled = True
    End Sub

    ''' <summary>
    ''' Rebuilds smsFolderList from an exported file in two passes. The first pass creates one
    ''' folder per distinct FolderID, and the second files each row's message into its folder. The
    ''' schema is declared again here and must match the exported columns by name and type. A
    ''' missing file gives an empty list. Any read or parse error ends loading silently and keeps
    ''' whatever was built so far.
    ''' </summary>
    Private Sub LoadSms(ByVal filePath As String)
        If smsFolderList.Count > 0 Then
            smsFolderList.Clear()
        End If

        Using dtSms As New DataTable()
            dtSms.TableName = "SMSRecord"
            dtSms.Columns.Add("FolderName", Type.GetType("System.String"))
            dtSms.Columns.Add("FolderID", Type.GetType("System.String"))
            dtSms.Columns.Add("Level", Type.GetType("System.Int32"))
            dtSms.Columns.Add("ReadFlag", Type.GetType("System.Int32"))
            dtSms.Columns.Add("Time", Type.GetType("System.DateTime"))
            dtSms.Columns.Add("Address", Type.GetType("System.String"))
            dtSms.Columns.Add("Content", Type.GetType("System.String"))
            dtSms.Columns.Add("DisplayName", Type.GetType("System.String"))
            dtSms.Columns.Add("Recipient", Type.GetType("System.String"))

            Try

                If IO.File.Exists(filePath) Then
                    dtSms.ReadXml(filePath)
                End If

                For i As Integer = 0 To dtSms.Rows.Count - 1
                    Dim row As DataRow = dtSms.Rows(i)
                    Dim folderItem As New SMSFolderItem()
                    ' FolderID holds the exporter's numeric folder ID stored as text; CInt
                    ' converts it back into the key used for smsFolderList.
                    Dim folderID As Integer = CInt(row("FolderID"))
                    folderItem.Name = row("FolderName").ToString()

                    Dim level As Integer = CInt(row("Level"))
                    ' Level 0 marks a top-level folder: an ID in the Temporary to Wastebasket
                    ' range restores that mask, and any other ID becomes a plain folder. The path
                    ' wraps the name in doubled backslashes, so a folder named X gets \\X\\.
                    If level = 0 Then
                        If folderID >= SMSFolderMask.Temporary AndAlso folderID <= SMSFolderMask.Wastebasket Then
                            folderItem.Mask = folderID
                        Else
                            folderItem.Mask = SMSFolderMask.None
                        End If

                        folderItem.Path = "\\" & folderItem.Name & "\\"
                    Else
                        ' For subfolder rows the level holds the parent's ID. The child inherits
                        ' the parent's mask and extends its path, so parent \\A\\ and child B give
                        ' \\A\\B\\; a parent not yet registered falls back to a root path with no
                        ' mask.
                        If smsFolderList.ContainsKey(level) Then
                            Dim parentFolder As SMSFolderItem = smsFolderList.Item(level)
                            folderItem.Mask = parentFolder.Mask
                            folderItem.Path = parentFolder.Path & folderItem.Name & "\\"
                        Else
                            folderItem.Mask = SMSFolderMask.None
                            folderItem.Path = "\\" & folderItem.Name & "\\"
                        End If
                    End If

                    ' Every row builds a folder object, but only the first one seen for each
                    ' FolderID is kept.
                    If Not smsFolderList.ContainsKey(folderID) Then
                        smsFolderList.Add(folderID, folderItem)
                    End If
                Next

                '读取短信
                For Each smsRow As DataRow In dtSms.Rows
                    Dim item As New SMSItem()
                    item.Flags = CInt(smsRow("ReadFlag"))
                    ' Time is parsed back from its string form using the current culture.
                    item.DateTime = Date.Parse(smsRow("Time").ToString())
                    item.SenderMailAddress = smsRow("Address").ToString()
                    item.MessageBody = smsRow("Content").ToString()
                    item.FolderInfos.Name = smsRow("FolderName").ToString()
                    item.SenderName = smsRow("DisplayName").ToString()
                    item.RecipientString = smsRow("Recipient").ToString()

                    Dim folderID As Integer = CInt(smsRow("FolderID"))
                    If smsFolderList.ContainsKey(folderID) Then
                        ' For messages IsFromMe reports as sent, an empty sender address together
                        ' with a non-empty recipient string that lacks the >"; sequence adds bit
                        ' value 32 to Flags before the message is filed.
                        If item.IsFromMe Then
                            Dim str As String = smsRow("Recipient").ToString()
                            If item.SenderMailAddress.Length = 0 AndAlso str.Length > 0 AndAlso str.IndexOf(">"";") = -1 Then
                                item.Flags = item.Flags Or 32
                            End If
                        End If
                        smsFolderList.Item(folderID).SMSList.Add(item)
                    Else
                        '归临时文件夹
                        If smsFolderList.ContainsKey(SMSFolderMask.Temporary) Then
                            ' Rows whose FolderID has no folder go to the Temporary folder if the
                            ' import contains one and are dropped otherwise.
                            smsFolderList.Item(SMSFolderMask.Temporary).SMSList.Add(item)
                        End If
                    End If
                Next

            Catch ex As Exception

            End Try
        End Using
    End Sub

    Private Sub RestoreSMS()
        ' Pushes the imported folders to the phone. For each folder a payload starts with a
        ' Create_Folder header carrying mask and path; messages are appended with Create_Add and
        ' the payload is sent with Create_Send every 25 messages, after which a fresh payload with
        ' a new header begins. A folder with no messages still sends its header-only payload.
        Dim perCount As Integer = 25
        Dim total As Integer = 0
        Dim process As Integer = 0

        ShowProgressBar()
        Me.NdLayoutContainer.ndInfoTitle = selmevio.ndWin32.Resource.GetInstance().GetString("Common.Button.Restore")
        ' The progress maximum is the total message count across all imported folders.
        For Each kv As KeyValuePair(Of Integer, SMSFolderItem) In smsFolderList
            total += kv.Value.SMSList.Count
        Next
        Me.NdProgressBar.Maximum = total
        Me.NdProgressBar.Value = process

        For Each kv As KeyValuePair(Of Integer, SMSFolderItem) In smsFolderList
            Dim msgCnt As Integer = 0
            Dim bytesArrays As New ByteWriter()
            SMS.Create_Folder(kv.Value.Mask, kv.Value.Path, bytesArrays)

            For Each msg As SMSItem In kv.Value.SMSList
                SMS.Create_Add(msg, bytesArrays)
                msgCnt += 1
                If msgCnt >= perCount Then
                    SMS.Create_Send(bytesArrays)
                    bytesArrays = New ByteWriter()
                    SMS.Create_Folder(kv.Value.Mask, kv.Value.Path, bytesArrays)
                    msgCnt = 0
                    ' Full batches add 25 to the progress and the final partial batch adds its
                    ' remainder. For example, 60 messages advance the bar to 25, 50 and then 60.
                    process += 25
                    Me.NdProgressBar.Value = process
                    System.Windows.Forms.Application.DoEvents()
                End If
            Next

            ' Sends the leftover partial batch, or the header-only payload of an empty folder; a
            ' folder whose size is an exact multiple of 25 sends nothing more here.
            If kv.Value.SMSList.Count = 0 OrElse msgCnt > 0 Then
                SMS.Create_Send(bytesArrays)
                process += msgCnt
                Me.NdProgressBar.Value = process
                System.Windows.Forms.Application.DoEvents()
            End If
        Next

        ' Hides the panel once every folder has been sent, allowing the form to close and the
        ' refresh that follows to run.
        Me.NdLayoutContainer.InfoPanelVisible = False
    End Sub
#End Region

End Class
