' Lists the device's open windows or running processes and lets the user bring a window to the
' front, close a window, end a process or reload the list. The tree holds two child nodes whose
' names double as view tags: selecting a node, pressing Refresh or choosing the Refresh menu item
' passes that name to LoadList, which refills the list and stores each WindowItem or ProcessItem
' in its row's Tag. Show and Kill later read the selected row's Tag, so they depend on the
' selected tree node matching the kind of object stored. The buttons and the right-click menu both
' route to the same three private actions.
Imports System.Collections.Generic
Imports System.IO
Imports WindowsMobile
Imports selmevio.ndWin32

Public Class ProcessForm
    Inherits GuiBaseForm
    ''' <summary>
    ''' Node key for the window view; it is used as a tree node name, as the tag given to LoadList
    ''' and as the list Comparison checks.
    ''' </summary>
    Private cs_ViewWindow As String = "windows"
    ''' <summary>
    ''' Node key for the process view, used the same three ways as the window key.
    ''' </summary>
    Private cs_ViewProcess As String = "process"
    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.AddToControl(Me.btnExit)
    End Sub
    ''' <summary>
    ''' Builds the two list columns and the tree while a wait dialog is shown. The columns must
    ''' exist before SetInterface, which renames them by index 0 and 1.
    ''' </summary>
    Protected Overrides Sub InitControls()
        Dim waitForm As WaitForm = New WaitForm
        waitForm.ShowAndSetText(MyResource.GetString("Wait.Connect"))
        With Me.lvwList
            .Columns.Clear()
            .Columns.Add(MyResource.GetString("Process.Columns.1"))
            .Columns.Add(MyResource.GetString("Process.Columns.2"))
            ' Called only after the columns are added, because the sizing routine returns early
            ' when the list has no columns.
            Me.lvwList_SizeChanged(Nothing, Nothing)
        End With
        Me.ndtvwTree.Nodes.Add("ProcessInfo", MyResource.GetString("Process.Nodes"), 0, True)
        Me.ndtvwTree.Nodes("ProcessInfo").ChildNodes.Add(cs_ViewWindow, MyResource.GetString("Process.Nodes.1"), "task.png", False)
        Me.ndtvwTree.Nodes("ProcessInfo").ChildNodes.Add(cs_ViewProcess, MyResource.GetString("Process.Nodes.2"), "process.png", False)
        ' Makes the window view the default selection under the root node.
        Me.ndtvwTree.Nodes("ProcessInfo").ChildNodes.Item(cs_ViewWindow).Select()
        waitForm.Close()
    End Sub
    Protected Overrides Sub SetInterface()
        MyBase.SetInterface()

        Me.Text = MyResource.GetString("Process.Text")

        Me.btnExit.Text = MyResource.GetString("Common.Button.Delete")

        Me.lvwList.Columns.Item(0).Text = MyResource.GetString("Process.Columns.1")
        Me.lvwList.Columns.Item(1).Text = MyResource.GetString("Process.Columns.2")

        Me.btnRefresh.LabelText = MyResource.GetString("Common.Button.Refresh")
        Me.btnShow.LabelText = MyResource.GetString("Process.Button.Show")
        Me.btnKill.LabelText = MyResource.GetString("Process.Button.Kill")
        Me.btnExit.LabelText = MyResource.GetString("Common.Button.Close")

        ' Reapplies the window region once the texts and labels have changed.
        Form_Resize(Me, New EventArgs)
    End Sub
    Protected Overrides Sub SetSkinInterface()
        MyBase.SetSkinInterface()

        btnRefresh.MouseDownImage = MyResourceDLL.GetImage("button1_d")
        btnRefresh.MouseHoverImage = MyResourceDLL.GetImage("button1_h")
        btnRefresh.MouseLeaveImage = MyResourceDLL.GetImage("button1")

        btnShow.MouseDownImage = MyResourceDLL.GetImage("button1_d")
        btnShow.MouseHoverImage = MyResourceDLL.GetImage("button1_h")
        btnShow.MouseLeaveImage = MyResourceDLL.GetImage("button1")

        btnKill.MouseDownImage = MyResourceDLL.GetImage("button1_d")
        btnKill.MouseHoverImage = MyResourceDLL.GetImage("button1_h")
        btnKill.MouseLeaveImage = MyResourceDLL.GetImage("button1")

        btnExit.MouseDownImage = MyResourceDLL.GetImage("button_d")
        btnExit.MouseHoverImage = MyResourceDLL.GetImage("button_h")
        btnExit.MouseLeaveImage = MyResourceDLL.GetImage("button")

        ' The background set here is the image Form_Resize uses to shape the window region.
        ndGuiBackground = MyResourceDLL.GetImage("bgr_white")

        btn_minimize.MouseDownImage = MyPCSuite.MyResourceDLL.GetImage("minimize_d")
        btn_minimize.MouseHoverImage = MyPCSuite.MyResourceDLL.GetImage("minimize_h")
        btn_minimize.MouseLeaveImage = MyPCSuite.MyResourceDLL.GetImage("minimize")

        btn_maximize.MouseDownImage = MyPCSuite.MyResourceDLL.GetImage("maximize_d")
        btn_maximize.MouseHoverImage = MyPCSuite.MyResourceDLL.GetImage("maximize_h")
        btn_maximize.MouseLeaveImage = MyPCSuite.MyResourceDLL.GetImage("maximize")

        btn_close.MouseDownImage = MyPCSuite.MyResourceDLL.GetImage("close_d")
        btn_close.MouseHoverImage = MyPCSuite.MyResourceDLL.GetImage("close_h")
        btn_close.MouseLeaveImage = MyPCSuite.MyResourceDLL.GetImage("close")

        Form_Resize(Me, New EventArgs)
    End Sub
    ''' <summary>
    ''' Empties the list, drops any sort, then fills it for the given view tag. A tag other than the
    ''' two view keys leaves the list empty. Show and Kill are disabled at the end because clearing
    ''' the list also clears the selection.
    ''' </summary>
    Private Sub LoadList(ByVal viewTag As String)
        lvwList.Items.Clear()
        ' Passing -1 clears the sorter, so new rows keep the order in which the platform returns
        ' them.
        Me.ListViewSort(-1, lvwList)

        If viewTag = cs_ViewProcess Then
            btnRefresh.Enabled = True
            Dim item As ListViewItem
            For Each proc As ProcessItem In WindowsMobile.Process.ProcessList
                item = lvwList.Items.Add(proc.Name, 0)
                item.SubItems.Add(proc.Path)
                ' The row keeps its ProcessItem so KillWindow can read its PID later.
                item.Tag = proc
            Next
        ElseIf viewTag = cs_ViewWindow Then
            btnRefresh.Enabled = True
            Dim item As ListViewItem
            Dim window As WindowItem
            For Each window In WindowsMobile.Process.WindowsList
                item = lvwList.Items.Add(window.Name, 0)
                item.SubItems.Add(window.Path)
                ' The row keeps its WindowItem so ShowWindow and KillWindow can read its HWND
                ' later.
                item.Tag = window
            Next
        End If

        btnKill.Enabled = False
        btnShow.Enabled = False
    End Sub
    Private Sub lvwFiles_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwList.ColumnClick
    End Sub
    ''' <summary>
    ''' Picks the next sort state for a column and installs a comparer, or removes sorting when
    ''' Column is -1. Repeating the same column flips the order: Ascending becomes Descending,
    ''' Descending becomes Ascending, and any other state becomes None. A different column starts at
    ''' Ascending and clears the arrow image on the previously sorted column.
    ''' </summary>
    Private Sub ListViewSort(ByVal Column As Integer, ByVal objListView As ListView)

        Dim objComparer As ListViewItemComparer = CType(objListView.ListViewItemSorter, ListViewItemComparer)
        Dim Order As SortOrder = SortOrder.Ascending


        If Not objComparer Is Nothing Then
            If Column = objComparer.Column Then
                ' 确定当前排序状态
                Select Case objComparer.SortOrder
                    Case SortOrder.Ascending
                        Order = SortOrder.Descending
                    Case SortOrder.Descending
                        Order = SortOrder.Ascending
                    Case Else
                        Order = SortOrder.None
                End Select
            Else
                '设置图片的索引，不显示箭头
                objListView.Columns.Item(objComparer.Column).ImageIndex = -1
            End If
        End If

        ' Any failure while building the comparer, such as an index past the last column, leaves
        ' the list unsorted rather than raising the error.
        Try
            If (Column = -1) Then
                ' 设置 ListView 的 ListViewItemSorter，从而对 ListView 进行排序
                objListView.ListViewItemSorter = Nothing
            Else
                Dim Col As ColumnHeader = objListView.Columns.Item(Column)
                ' 设置 ListView 的 ListViewItemSorter，从而对 ListView 进行排序
                objListView.ListViewItemSorter = New ListViewItemComparer(Column, Order)
            End If
        Catch ex As Exception
            objListView.ListViewItemSorter = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a name is on the fixed list for the given view. The comparison ignores
    ''' case through ToLower, so "NK.EXE" matches "nk.exe". KillWindow asks for confirmation only
    ''' for names on these lists. Any view tag other than the two keys returns False.
    ''' </summary>
    Private Function Comparison(ByVal AppName As String, ByVal viewTag As String) As Boolean
        If viewTag = cs_ViewWindow Then
            Select Case AppName.ToLower
                Case "desktop"
                    Return True
                Case "activesync"
                    Return True
                Case "程序"
                    Return True
                Case "programs"
                    Return True
                Case "tray"
                    Return True
                Case Else
                    Return False
            End Select
        ElseIf viewTag = cs_ViewProcess Then
            Select Case AppName.ToLower
                Case "nk.exe"
                    Return True
                Case "filesys.exe"
                    Return True
                Case "device.exe"
                    Return True
                Case "services.exe"
                    Return True
                Case "gwes.exe"
                    Return True
                Case "shell32.exe"
                    Return True
                Case "repllog.exe"
                    Return True
                Case "rnaapp.exe"
                    Return True
                Case "rapiclnt.exe"
                    Return True
                Case "wmagent.exe"
                    Return True
                Case "connmgr.exe"
                    Return True
                Case "home.exe"
                    Return True
                Case Else
                    Return False
            End Select
        Else
            Return False
        End If
    End Function

    Private Sub btnRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        RefreshWindow()
    End Sub
    Private Sub btnKill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnKill.Click
        KillWindow()
    End Sub
    Private Sub btnShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnShow.Click
        ShowWindow()
    End Sub
    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Kill is offered for any selection, but Show only in the window view, because ShowWindow
    ''' casts the row's Tag to WindowItem.
    ''' </summary>
    Private Sub lvwList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvwList.SelectedIndexChanged
        If lvwList.SelectedItems.Count > 0 Then
            btnKill.Enabled = True
            If Me.ndtvwTree.SelectedNode.Name = cs_ViewWindow Then
                btnShow.Enabled = True
            Else
                btnShow.Enabled = False
            End If
        Else
            btnKill.Enabled = False
            btnShow.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Scales the two columns 1:3 to fill the list width, keeping 30 pixels free. For a width of
    ''' 630, w = (630 - 30) / 600 = 1.0, giving 150 and 450; for a width of 330, w = 0.5, giving 75
    ''' and 225. This handler and Form_Resize both handle Me.Resize, each rebuilding the region from
    ''' a different image.
    ''' </summary>
    Private Sub lvwList_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If lvwList.Columns.Count = 0 Then
            Return
        End If
        Dim w As Single = CSng((lvwList.Size.Width - 30) / 600.0)

        With lvwList
            .Columns.Item(0).Width = CInt(150 * w)
            .Columns.Item(1).Width = CInt(450 * w)
        End With

        BitmapRegion.CreateControlRegion(Me, Me.BackgroundImage)
    End Sub
    ''' <summary>
    ''' Creates one context-menu entry whose Name is the key that ToolStripMenuItem_Click dispatches
    ''' on. ByRef is not needed for adding items, because the strip is a reference type.
    ''' </summary>
    Private Sub AddMenuItem(ByRef menuList As ContextMenuStrip, ByVal enabled As Boolean, ByVal name As String, ByVal tag As String, ByVal text As String)
        Dim tmpMenu As New ToolStripMenuItem

        tmpMenu.Name = name
        tmpMenu.Tag = tag
        tmpMenu.Text = text
        tmpMenu.Enabled = enabled
        AddHandler tmpMenu.Click, AddressOf ToolStripMenuItem_Click
        menuList.Items.Add(tmpMenu)
    End Sub
    Private Sub lvwList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwList.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim info As String = String.Empty
            Dim filemenu As New ContextMenuStrip

            Dim menuCaptionShow As String = Resource.GetInstance.GetString("ToolStripMenuItem.Process.Show")
            Dim menuCaptionKill As String = Resource.GetInstance.GetString("ToolStripMenuItem.Process.Kill")
            Dim menuCaptionRefresh As String = Resource.GetInstance.GetString("ToolStripMenuItem.Process.Refresh")

            ' Show and Kill are enabled only for exactly one selected row, matching the single-row
            ' check in KillWindow. Refresh is always enabled.
            If lvwList.SelectedItems.Count = 1 Then
                If Me.ndtvwTree.SelectedNode.Name = cs_ViewWindow Then
                    AddMenuItem(filemenu, True, "show", info, menuCaptionShow)
                Else
                    AddMenuItem(filemenu, False, "show", info, menuCaptionShow)
                End If

                AddMenuItem(filemenu, True, "kill", info, menuCaptionKill)

                filemenu.Items.Add(New ToolStripSeparator)

                AddMenuItem(filemenu, True, "refresh", info, menuCaptionRefresh)
            Else
                AddMenuItem(filemenu, False, "show", info, menuCaptionShow)
                AddMenuItem(filemenu, False, "kill", info, menuCaptionKill)

                filemenu.Items.Add(New ToolStripSeparator)

                AddMenuItem(filemenu, True, "refresh", info, menuCaptionRefresh)
            End If

            ' The menu opens at the current screen cursor position, not at the row under the
            ' click.
            filemenu.Show(Windows.Forms.Control.MousePosition.X, Windows.Forms.Control.MousePosition.Y)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches by the lowercased Name of the clicked item. The late-bound sender.Name call works
    ''' only for senders that expose Name, such as the items AddMenuItem creates. Unknown names do
    ''' nothing.
    ''' </summary>
    Private Sub ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case sender.Name.ToString.ToLower
            Case "show"
                ShowWindow()
            Case "kill"
                KillWindow()
            Case "refresh"
                RefreshWindow()
        End Select
    End Sub

    ''' <summary>
    ''' Reloads whichever view the tree currently selects.
    ''' </summary>
    Private Sub RefreshWindow()
        Me.LoadList(Me.ndtvwTree.SelectedNode.Name)
    End Sub
    ''' <summary>
    ''' Uses the first selected row and assumes its Tag is a WindowItem. Only the window view stores
    ''' WindowItem objects.
    ''' </summary>
    Private Sub ShowWindow()
        If lvwList.SelectedItems.Count > 0 Then
            Dim hwnd As Integer = CType(lvwList.SelectedItems(0).Tag, WindowItem).HWND

            WindowsMobile.Process.ShowWindows(hwnd)
        End If
    End Sub
    ''' <summary>
    ''' Closes the selected window or ends the selected process, based on the selected tree node.
    ''' Names on the Comparison list need an OK in the confirmation box first, and Cancel leaves
    ''' everything unchanged. A result of 0 removes the row; any other value is shown to the user as
    ''' an error code.
    ''' </summary>
    Private Sub KillWindow()
        If lvwList.SelectedItems.Count = 1 Then
            Dim result As Integer = 0
            Dim item As ListViewItem = lvwList.SelectedItems(0)

            If Me.ndtvwTree.SelectedNode.Name = cs_ViewWindow Then
                Dim hwnd As Integer = CType(lvwList.SelectedItems(0).Tag, WindowItem).HWND

                If Me.Comparison(item.Text, cs_ViewWindow) Then
                    If Windows.Forms.DialogResult.OK <> MessageBox.Show(MyResource.GetString("Process.Kill.Tip"), MyResource.GetString("Process.Kill.ImportantTitle"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question) Then
                        Exit Sub
                    Else
                        result = WindowsMobile.Process.CloseWindows(hwnd)
                    End If
                Else
                    result = WindowsMobile.Process.CloseWindows(hwnd)
                End If
            ElseIf Me.ndtvwTree.SelectedNode.Name = cs_ViewProcess Then
                Dim pid As Integer = CType(lvwList.SelectedItems(0).Tag, ProcessItem).PID

                If Me.Comparison(item.Text, cs_ViewProcess) Then
                    If Windows.Forms.DialogResult.OK <> MessageBox.Show(MyResource.GetString("Process.Kill.Tip"), MyResource.GetString("Process.Kill.ImportantTitle"), MessageBoxButtons.OKCancel, MessageBoxIcon.Question) Then
                        Exit Sub
                    Else
                        result = WindowsMobile.Process.CloseProcess(pid)
                    End If
                Else
                    result = WindowsMobile.Process.CloseProcess(pid)
                End If
            End If

            If result = 0 Then
                item.Remove()
            Else
                Dim msg As String = MyResource.GetString("Process.Error.Code") & result.ToString
                MessageBox.Show(msg, MyResource.GetString("Process.Kill.Title"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each tree selection reloads the list for the node's name, so view switches always show fresh
    ''' data.
    ''' </summary>
    Private Sub ndtvwTree_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As PriviZo.Windows.Controls.ndTreeView_SelectedIndexChanged_EventArgs) Handles ndtvwTree.SelectedIndexChanged
        '读取数据
        Me.LoadList(Me.ndtvwTree.SelectedNode.Name)
    End Sub

    ''' <summary>
    ''' Reshapes the form's window region from the skin background whenever the form resizes.
    ''' </summary>
    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        BitmapRegion.CreateControlRegion(Me, Me.ndGuiBackground)
    End Sub
End Class
