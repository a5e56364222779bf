' Lays out a tree of ndTreeNode controls as a flat, scrolling column: nodes are hosted directly as
' child controls indented by depth, while group-label nodes are drawn as bold ndLabel rows. The
' tree hangs under a private root node whose m_treeView points back here, which is how nodes and
' ndTreeNodeCollection find the view and call RefreshUI after each change. RefreshUI clears and
' rebuilds every row from the root, and SuspendRefreshUI holds those rebuilds off until it is set
' back to False. Checking a node raises SelectedIndexChanged, and a handler that sets Cancel
' restores the previous selection, if any.
Imports PriviZo.Windows.Controls.Utility
Imports PriviZo.Windows.Controls.Converter

<System.Windows.Forms.Docking(System.Windows.Forms.DockingBehavior.Ask)> _
Public Class ndTreeView

    ''' <summary>
    ''' 子結點列表。
    ''' </summary>
    Friend children As List(Of ndTreeNode)
    Private m_root As ndTreeNode

    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As ndTreeView_SelectedIndexChanged_EventArgs)

    Public Sub New()
        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        Me.TabStop = True
        Me.Anchor = AnchorStyles.None
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.BackColor = Color.FromArgb(212, 221, 229)
        Me.AutoScroll = True

        ' The root is never added to Controls; only its descendants become rows, and its
        ' m_treeView lets them find this view.
        Me.m_root = New ndTreeNode
        Me.m_root.m_treeView = Me

        Me.children = New List(Of ndTreeNode)
        Me.m_Nodes = New ndTreeNodeCollection(Me.m_root)
    End Sub

    Private m_SuspendLayout As Boolean = False
    Public Property SuspendRefreshUI() As Boolean
        Get
            Return Me.m_SuspendLayout
        End Get
        Set(ByVal value As Boolean)
            ' While this is True, RefreshUI returns at once. Setting it back to False rebuilds
            ' once, so adding fifty nodes in between costs one rebuild instead of fifty.
            Me.m_SuspendLayout = value
            If value = False Then
                Me.RefreshUI()
            End If
        End Set
    End Property

    Private m_Nodes As ndTreeNodeCollection
    Public ReadOnly Property Nodes() As ndTreeNodeCollection
        Get
            Return Me.m_Nodes
        End Get
    End Property

    Private m_LastSelectedNode As ndTreeNode
    Public ReadOnly Property SelectedNode() As ndTreeNode
        Get
            Return Me.m_LastSelectedNode
        End Get
    End Property

    Private m_ImageList As ImageList = Nothing
    Public Overloads Property ImageList() As ImageList
        Get
            Return Me.m_ImageList
        End Get
        Set(ByVal value As ImageList)
            Me.m_ImageList = value
        End Set
    End Property
    ''' <summary>
    ''' 重新繪製 UI。
    ''' </summary>
    Public Sub RefreshUI()
        If Me.m_SuspendLayout Then
            Exit Sub
        End If

        Me.SuspendLayout()
        ' Every rebuild starts from empty. Nodes are re-added and group labels are created
        ' anew, so labels from the previous pass are disposed with their bold fonts.
        For i As Integer = Me.Controls.Count - 1 To 0 Step -1
            If TypeOf Me.Controls(i) Is ndLabel Then
                Dim font As Font = Me.Controls(i).Font
                Me.Controls(i).Dispose()
                font.Dispose()
            End If
        Next
        ' Nodes are removed but not disposed, since RefreshNode adds the same node objects back.
        Me.Controls.Clear()

        If Me.children IsNot Nothing Then
            RefreshNode(Me.m_root, 0, 0)
        End If

        ' 設定第一個符合條件的結點為已選擇
        For Each obj As Object In Me.Controls
            If Not TypeOf obj Is ndTreeNode OrElse obj.Checked = False Then
            Else
                Me.m_LastSelectedNode = obj
                Exit For
            End If
        Next

        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' 遞迴繪製 UI。
    ''' </summary>
    Private Function RefreshNode(node As Object, top As Integer, level As Integer) As Integer
        If Me.m_SuspendLayout Then
            Exit Function
        End If

        Dim n As ndTreeNode
        Dim icon As Image

        For Each n In node.children
            icon = Nothing
            If Me.ImageList IsNot Nothing Then
                ' An unknown ImageKey yields Nothing, so ImageIndex is tried next. An index past
                ' the end of the list throws and is caught, leaving no icon.
                icon = Me.ImageList.Images(n.ImageKey)
                If icon Is Nothing Then
                    If n.ImageIndex > -1 Then
                        Try
                            icon = Me.ImageList.Images(n.ImageIndex)
                        Catch ex As Exception
                            icon = Nothing
                        End Try
                    End If
                End If
            End If

            ' The GUID stays on the node across rebuilds and is copied to its label, which is how
            ' ndTreeNode.RefreshUI finds the row.
            If n.ndTag Is Nothing OrElse n.ndTag.Length = 0 Then
                n.ndTag = System.Guid.NewGuid.ToString
            End If
            If n.IsGroupLabel = False Then
                Me.Controls.Add(n)

                With n
                    .ndAutoSize = False
                    .Size = New Size(Me.ClientRectangle.Width, 20)
                    .Location = New System.Drawing.Point(0, top)
                    .PadLeft = 15 * level
                    .ndIconImage = icon
                    .ndIconImageAlign = Drawing.ContentAlignment.MiddleLeft
                End With
                ' Removing before adding leaves exactly one subscription, however many rebuilds
                ' run.
                RemoveHandler n.CheckedChanged, AddressOf TreeNode_CheckedChanged
                AddHandler n.CheckedChanged, AddressOf TreeNode_CheckedChanged

                top += 20
            Else
                Dim label As New ndLabel
                Me.Controls.Add(label)
                With label
                    .ndAutoSize = False

                    .Text = n.Text
                    .Name = n.Name
                    .ForeColor = n.ForeColor
                    .ndShadow = True

                    .Font = New Font(.Font, FontStyle.Bold)

                    .Size = New System.Drawing.Size(Me.ClientRectangle.Width, 25)
                    .Location = New System.Drawing.Point(0, top)

                    .TextAlign = Drawing.ContentAlignment.MiddleLeft
                    .ndIconImage = icon
                    .ndIconImageAlign = Drawing.ContentAlignment.MiddleLeft

                    .ndTag = n.ndTag
                End With
                top += 25
            End If

            top = RefreshNode(n, top, level + 1)
        Next

        Return top
    End Function

    Private Sub ndTreeView_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Dim ctrl As Control

        For Each ctrl In Me.Controls
            ' Only widths follow the view; positions and heights change on the next rebuild.
            ctrl.Width = Me.ClientRectangle.Width
        Next
    End Sub

    Private Sub TreeNode_CheckedChanged(sender As Object, e As EventArgs)
        ' Only a node that gains its check is a new selection: the current node losing its check,
        ' and the sender losing it again when a cancel re-checks the previous node, end here.
        If sender Is Me.m_LastSelectedNode OrElse Not CType(sender, ndTreeNode).Checked Then
            Exit Sub
        End If

        Dim args As New ndTreeView_SelectedIndexChanged_EventArgs(CType(sender, ndTreeNode))

        Dim last As ndTreeNode = Me.m_LastSelectedNode
        ' SelectedNode already returns the new node while SelectedIndexChanged handlers run.
        Me.m_LastSelectedNode = CType(sender, ndTreeNode)

        RaiseEvent SelectedIndexChanged(sender, args)

        ' SelectedNode is restored before last is re-checked, so the CheckedChanged this raises
        ' for last hits the first test and ends. With no previous selection, a cancel leaves
        ' SelectedNode Nothing while the sender stays checked.
        If args.Cancel AndAlso Me.m_LastSelectedNode IsNot Nothing Then
            Me.m_LastSelectedNode = last
            If Me.m_LastSelectedNode IsNot Nothing Then
                Me.m_LastSelectedNode.Checked = True
            End If
        Else
            Me.m_LastSelectedNode = CType(sender, ndTreeNode)
        End If
    End Sub

    Public WriteOnly Property Enabled() As Boolean
        Set(ByVal value As Boolean)
            For Each obj As Object In Me.Controls
                Try
                    ' The test reads (TypeName(obj) = "ndLabel") = False, so labels and hidden
                    ' rows are skipped. Errors from any control are swallowed.
                    If obj.Visible = True AndAlso TypeName(obj) = "ndLabel" = False Then
                        obj.Enabled = value
                    End If
                Catch ex As Exception
                End Try
            Next
        End Set
    End Property

End Class

Public Class ndTreeView_SelectedIndexChanged_EventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' No member changes this field, so Action is always ByMouse.
    ''' </summary>
    Private m_action As TreeViewAction = TreeViewAction.ByMouse
    Private m_node As ndTreeNode
    Public Sub New(ByVal Node As ndTreeNode)
        Me.m_node = Node
    End Sub

    Public ReadOnly Property Action() As TreeViewAction
        Get
            Return Me.m_action
        End Get
    End Property

    Public ReadOnly Property Node() As ndTreeNode
        Get
            Return Me.m_node
        End Get
    End Property

    Private m_cancel As Boolean = False
    ''' <summary>
    ''' TreeNode_CheckedChanged reads this after all handlers return, and True there restores the
    ''' previous selection.
    ''' </summary>
    Public Property Cancel() As Boolean
        Get
            Return Me.m_cancel
        End Get
        Set(ByVal value As Boolean)
            Me.m_cancel = value
        End Set
    End Property
End Class
