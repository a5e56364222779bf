''' <summary>
''' Makes each tree node a control derived from ndRadioButton, shown as a button row on its
''' ndTreeView unless it is a group label. Nodes link upward through m_parent, which
''' ndTreeNodeCollection sets on add. The root built by ndTreeView is given m_treeView directly, and
''' other nodes find the view by climbing to that root and then cache it. Changing the group-label
''' flag rebuilds the whole view, while text, color and font changes copy text and color to the
''' control sharing the node's ndTag.
''' </summary>
<System.ComponentModel.ToolboxItem(False)> _
Public Class ndTreeNode
    Inherits ndRadioButton

    Friend m_treeView As ndTreeView
    Friend m_parent As ndTreeNode

    ''' <summary>
    ''' AddInternal sets this to the node's position in the parent's children list, and RemoveAt
    ''' renumbers the nodes after a removal.
    ''' </summary>
    Friend m_index As Integer = 0

    ''' <summary>
    ''' 子結點列表。
    ''' </summary>
    Public children As List(Of ndTreeNode)
    ''' <summary>
    ''' Edits made through this wrapper set m_parent and m_index, but changes made directly to
    ''' children do not.
    ''' </summary>
    Private m_ChildNodes As ndTreeNodeCollection


    Private m_IsGroupLabel As Boolean = False


    Public Sub New()
        Me.New("")
    End Sub

    Public Sub New(ByVal isGroupLabel As Boolean)
        Me.New("", isGroupLabel)
    End Sub

    Public Sub New(ByVal text As String)
        Me.New("", text)
    End Sub

    Public Sub New(ByVal text As String, ByVal isGroupLabel As Boolean)
        Me.New("", text, isGroupLabel)
    End Sub

    Public Sub New(ByVal key As String, ByVal text As String)
        Me.New(key, text, Color.FromArgb(80, 93, 109))
    End Sub

    Public Sub New(ByVal key As String, ByVal text As String, ByVal isGroupLabel As Boolean)
        Me.New(key, text, Color.FromArgb(80, 93, 109), isGroupLabel)
    End Sub

    Public Sub New(ByVal text As String, ByVal foreColor As Color)
        Me.New("", text, foreColor)
    End Sub

    Public Sub New(ByVal text As String, ByVal foreColor As Color, ByVal isGroupLabel As Boolean)
        Me.New("", text, foreColor, isGroupLabel)
    End Sub

    Public Sub New(ByVal key As String, ByVal text As String, ByVal foreColor As Color)
        Me.New(key, text, foreColor, False)
    End Sub

    ''' <summary>
    ''' Setting Text, ForeColor and IsGroupLabel here already runs the refresh paths, but with no
    ''' parent or view yet they do nothing.
    ''' </summary>
    Public Sub New(key As String, text As String, foreColor As Color, isGroupLabel As Boolean)
        Me.Name = key
        Me.Text = text
        Me.ForeColor = foreColor
        Me.Appearance = System.Windows.Forms.Appearance.Button
        Me.ForeColor_Checked = Color.White
        Me.ndImageChecked = My.Resources.RadioButton_Selected
        Me.ndSplit = "1,1,1,1"
        Me.ndIconImage = My.Resources.Icon_TreeNode
        Me.IsGroupLabel = isGroupLabel
        Me.children = New List(Of ndTreeNode)
        Me.m_ChildNodes = New ndTreeNodeCollection(Me)
    End Sub

    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property TreeView() As ndTreeView
        Get
            ' A Nothing result is not kept, so a node read before it is attached still finds the
            ' view later. Once found, the view stays cached.
            If Me.m_treeView Is Nothing Then
                Me.m_treeView = Me.FindTreeView()
            End If

            Return Me.m_treeView
        End Get
    End Property

    Public ReadOnly Property ChildNodes() As ndTreeNodeCollection
        Get
            Return Me.m_ChildNodes
        End Get
    End Property

    Public ReadOnly Property ParentNode() As ndTreeNode
        Get
            Return Me.m_parent
        End Get
    End Property

    Friend Function FindTreeView() As ndTreeView
        Dim n As ndTreeNode = Me

        ' Only the root is handed m_treeView by the view, so a subtree not hung under it returns
        ' Nothing.
        Do While n.m_parent IsNot Nothing
            n = n.m_parent
        Loop

        Return n.m_treeView
    End Function

    Public Property IsGroupLabel() As Boolean
        Get
            Return Me.m_IsGroupLabel
        End Get
        Set(ByVal value As Boolean)
            ' A group label is drawn as an ndLabel instead of the node itself, so changing the
            ' flag needs a full rebuild.
            Me.m_IsGroupLabel = value

            If Me.TreeView IsNot Nothing Then
                Me.TreeView.RefreshUI()
            End If

        End Set
    End Property

    Private Sub ndTreeNode_FontChanged(sender As Object, e As EventArgs) Handles MyBase.FontChanged
        Me.RefreshUI()
    End Sub

    Private Sub ndTreeNode_ForeColorChanged(sender As Object, e As EventArgs) Handles MyBase.ForeColorChanged
        Me.RefreshUI()
    End Sub

    Private Sub ndTreeNode_TextChanged(sender As Object, e As EventArgs) Handles MyBase.TextChanged
        Me.RefreshUI()
    End Sub

    Private Sub RefreshUI()
        If Me.TreeView IsNot Nothing Then
            Dim group As Control = Nothing
            ' The match is either the node itself or, for a group label, the ndLabel that
            ' ndTreeView.RefreshNode tagged with the same ndTag. Controls are read late-bound as
            ' Object.
            For Each obj As Object In Me.TreeView.Controls
                If obj.ndTag = Me.ndTag Then
                    group = obj
                    Exit For
                End If
            Next

            If group IsNot Nothing Then
                group.Text = Me.Text
                group.ForeColor = Me.ForeColor
            End If
        End If
    End Sub

    Public ReadOnly Property Index() As Integer
        Get
            Return Me.m_index
        End Get
    End Property
End Class
