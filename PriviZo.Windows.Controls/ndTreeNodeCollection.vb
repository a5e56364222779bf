' Gives a node, or the root node held by ndTreeView, a collection API over its children list. The
' members declared here all read and write the owner's children rather than the CollectionBase
' storage. Every Add overload builds or takes a node and goes through AddInternal, which links the
' node to the owner, appends it, numbers it and asks the view to rebuild; Clear, Remove and
' RemoveAt also rebuild. Key lookups come in two kinds: IndexOfKey matches direct children
' exactly, while the string indexer searches the whole subtree ignoring case.
Imports PriviZo.Windows.Controls.Utility

<System.ComponentModel.ToolboxItem(False)> _
Public Class ndTreeNodeCollection
    Inherits CollectionBase

    Public Event CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

    Dim owner As ndTreeNode

    Friend Sub New(ByVal owner As ndTreeNode)
        Me.owner = owner
    End Sub

    Public Overridable Function Add(ByVal text As String) As ndTreeNode
        Dim node As New ndTreeNode(text)
        Me.Add(node)
        Return node
    End Function

    Public Overridable Function Add(ByVal text As String, _
      ByVal isGroupLabel As Boolean) As ndTreeNode
        Dim node As New ndTreeNode(text, isGroupLabel)
        Me.Add(node)
        Return node
    End Function

    Public Overridable Function Add(ByVal text As String, _
      ByVal imageIndex As Integer) As ndTreeNode
        Dim node As New ndTreeNode(text)
        ' ImageIndex is set before Add so the rebuild that AddInternal triggers already picks up
        ' the icon.
        node.ImageIndex = imageIndex
        Me.Add(node)
        Return node
    End Function

    Public Overridable Function Add(ByVal node As ndTreeNode) As Integer
        Return Me.AddInternal(node)
    End Function

    Public Overridable Function Add(ByVal key As String, ByVal text As String) As ndTreeNode
        Dim node As New ndTreeNode(key, text)
        Me.Add(node)
        Return node
    End Function

    Public Overridable Function Add(ByVal key As String, _
      ByVal text As String, ByVal isGroupLabel As Boolean) As ndTreeNode
        Dim node As New ndTreeNode(key, text, isGroupLabel)
        Me.Add(node)
        Return node
    End Function

    Public Overridable Function Add(ByVal key As String, _
      ByVal text As String, ByVal imageIndex As Integer) As ndTreeNode
        Dim node As New ndTreeNode(key, text)
        node.ImageIndex = imageIndex
        Me.Add(node)
        Return node
    End Function

    Public Overridable Function Add(ByVal key As String, _
      ByVal text As String, ByVal imageIndex As Integer, ByVal isGroupLabel As Boolean) As ndTreeNode
        Dim node As New ndTreeNode(key, text, isGroupLabel)
        node.ImageIndex = imageIndex
        Me.Add(node)
        Return node
    End Function

    Public Overridable Function Add(ByVal key As String, _
      ByVal text As String, ByVal imageKey As String) As ndTreeNode
        Dim node As New ndTreeNode(key, text)
        node.ImageKey = imageKey
        Me.Add(node)
        Return node
    End Function

    Public Overridable Function Add(ByVal key As String, _
      ByVal text As String, ByVal imageKey As String, ByVal isGroupLabel As Boolean) As ndTreeNode
        Dim node As New ndTreeNode(key, text, isGroupLabel)
        node.ImageKey = imageKey
        Me.Add(node)
        Return node
    End Function

    ''' <summary>
    ''' Throws on Nothing. A node already in some list is not taken out of it, and adding it again
    ''' appends a second reference. The view rebuilds before m_index is set, and the rebuild does
    ''' not read m_index.
    ''' </summary>
    Private Function AddInternal(ByVal node As ndTreeNode) As Integer
        If node Is Nothing Then
            Throw New ArgumentNullException("node")
        End If

        node.m_parent = Me.owner
        Me.owner.children.Add(node)
        If Me.owner.TreeView IsNot Nothing Then
            Me.owner.TreeView.RefreshUI()
        End If

        node.m_index = Me.owner.children.Count - 1
        Return node.m_index
    End Function

    Public Overridable Sub AddRange(ByVal nodes As ndTreeNode())
        If nodes Is Nothing Then
            Throw New ArgumentNullException("nodes")
        End If

        Dim n As ndTreeNode
        ' Each node triggers its own rebuild, so set SuspendRefreshUI on the view to get a single
        ' one. A Nothing element throws after the earlier nodes have been added.
        For Each n In nodes
            Me.AddInternal(n)
        Next
    End Sub

    Public Overridable Sub Clear()
        Me.owner.children.Clear()

        If Me.owner.TreeView IsNot Nothing Then
            Me.owner.TreeView.RefreshUI()
        End If
    End Sub

    Public Function Contains(ByVal node As ndTreeNode) As Boolean
        Return Me.owner.children.Contains(node)
    End Function

    Public Sub Remove(ByVal node As ndTreeNode)
        ' List.Remove ignores a node that is not present.
        Me.owner.children.Remove(node)

        If Me.owner.TreeView IsNot Nothing Then
            Me.owner.TreeView.RefreshUI()
        End If
    End Sub

    ''' <summary>
    ''' An out-of-range index makes List.RemoveAt throw. For example, removing index 1 from [a, b,
    ''' c] moves c to slot 1, and the loop sets its m_index to 1.
    ''' </summary>
    Public Overridable Sub RemoveAt(ByVal index As Integer)
        Me.owner.children.RemoveAt(index)

        Dim i As Integer
        For i = index To Me.owner.children.Count - 1
            CType(Me.owner.children(i), ndTreeNode).m_index = i
        Next i

        If Me.owner.TreeView IsNot Nothing Then
            Me.owner.TreeView.RefreshUI()
        End If
    End Sub

    Public Overridable Sub RemoveByKey(ByVal key As String)
        ' Only direct children are searched, with exact case. A missing key gives -1, which
        ' IsValidIndex rejects, so nothing is removed.
        Dim index As Integer = Me.IndexOfKey(key)
        If Me.IsValidIndex(index) Then
            Me.RemoveAt(index)
        End If
    End Sub

    ''' <summary>
    ''' A Nothing or empty key, or a miss, gives -1. The first direct child whose Name equals key
    ''' exactly wins.
    ''' </summary>
    Public Overridable Function IndexOfKey(ByVal key As String) As Integer
        ' Check for a valid key
        If Not String.IsNullOrEmpty(key) Then
            ' Search for the key in our collection
            Dim index As Integer
            For index = 0 To Count - 1
                If Me(index).Name = key Then
                    Return index
                End If
            Next index
        End If
        Return -1
    End Function

    Private Function IsValidIndex(ByVal index As Integer) As Boolean
        Return Not (index < 0 OrElse index >= Count)
    End Function

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Count() As Integer
        Get
            Return Me.owner.children.Count
        End Get
    End Property

    Public Overloads Function GetEnumerator() As System.Collections.IEnumerator
        ' ToArray copies the list, so adding or removing nodes during For Each does not change the
        ' walk.
        Return New ndArraySubsetEnumerator(Me.owner.children.ToArray, Me.owner.children.Count)
    End Function

    Default Public Overridable Overloads Property Item(ByVal index As Integer) As ndTreeNode
        Get
            Return CType(Me.owner.children(index), ndTreeNode)
        End Get
        Set(value As ndTreeNode)
            ' The slot is replaced only when it holds a node. The new node gets no m_parent, no
            ' m_index and no rebuild, and a bad index throws.
            If Me.owner.children(index) IsNot Nothing Then
                Me.owner.children(index) = CType(value, ndTreeNode)
            End If
        End Set
    End Property

    Default Public Overridable Overloads ReadOnly Property Item(ByVal key As String) As ndTreeNode
        Get
            ' Check the key
            If Not String.IsNullOrEmpty(key) Then
                ' Properly formed key. Let's search "manually" via this helper routine
                Return Me.GetItemByKey(Me.owner, key)
            End If
            ' No luck this time
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Searches depth-first, ignoring case, and descends into each child before trying the next
    ''' sibling. For example, with children [A, x] where A has its own child x, A's child is
    ''' returned.
    ''' </summary>
    Private Function GetItemByKey(ByVal owner As ndTreeNode, ByVal key As String) As ndTreeNode
        Dim result As ndTreeNode = Nothing ' No key found (yet) - Set default return value
        ' Walk thru all immediate children of owner
        For Each item As ndTreeNode In owner.children
            If (item.Name.ToLower() = key.ToLower()) Then
                ' Found it! Set return value and bail out
                result = item
                Exit For
            Else
                ' Recursive call, to verify whether any of the children (or their children, or ...) is a match
                result = GetItemByKey(item, key)

                If (result IsNot Nothing) Then
                    Exit For
                End If
            End If
        Next item
        Return result
    End Function

End Class
