' Keeps the ordered pages of one TabPanel in an ArrayList, where a page's list index is its tab
' position. The typed Add and Remove update the page's TabPanel link and notify the parent so the
' content is embedded and the selection follows. RemoveAt and Clear close pages instead of
' removing them directly. Page.Close goes through TabPanel.ClosePage, which calls Remove and then
' closes or disposes the content.
Imports System.Collections

Public Class TabPanelPageCollection
    Implements IList
    ''' <summary>
    ''' Holds TabPanelPage objects in tab order.
    ''' </summary>
    Private m_List As New ArrayList
    Private m_Parent As TabPanel = Nothing
    Friend Sub New(ByVal parent As TabPanel)
        MyBase.New()
        m_Parent = parent
    End Sub

    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        m_List.CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return m_List.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return m_List.IsSynchronized
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return m_List.SyncRoot
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return m_List.GetEnumerator
    End Function

    Private Function System_Collections_IList_Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
    End Function

    Private Function System_Collections_IList_Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
    End Function

    Private Function System_Collections_IList_IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
    End Sub

    Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IList.IsReadOnly
        Get
            Return False
        End Get
    End Property

    Private Property System_Collections_IList_Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)
        End Set
    End Property

    Private Sub System_Collections_IList_Remove(ByVal value As Object) Implements System.Collections.IList.Remove
    End Sub

    ''' <summary>
    ''' Closing routes through TabPanel.ClosePage, which removes the page and closes or disposes its
    ''' content; an out-of-range index yields Nothing from the indexer, so the Close call then
    ''' throws NullReferenceException.
    ''' </summary>
    Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
        Me(index).Close()
    End Sub

    ''' <summary>
    ''' Each RemoveAt shrinks the list and slides the next page to index 0, so the loop keeps
    ''' closing position 0 until Count reaches zero.
    ''' </summary>
    Public Sub Clear() Implements System.Collections.IList.Clear
        Do Until Count = 0
            RemoveAt(0)
        Loop
    End Sub

    ''' <summary>
    ''' Rejects Nothing and any page already linked to a panel. The page is appended before the
    ''' parent is notified, so the parent can select index 0 for a first page. The page's TabPanel
    ''' link is set after that notification. Returns the page's new index.
    ''' </summary>
    Public Function Add(ByVal page As TabPanelPage) As Integer
        If page Is Nothing Then Throw New ArgumentNullException("page")
        If Not (page.TabPanel Is Nothing) Then Throw New Exception("Page is already exist in TabPanel.")
        Dim ret As Integer = m_List.Add(page)
        m_Parent.OnTabPageAddedInternal(page)
        page.TabPanel = m_Parent
        Return ret
    End Function

    ''' <summary>
    ''' The index is captured before removal so the parent can tell whether the selected page, or
    ''' one before it, was removed; for a page not in the list it is -1 and ArrayList.Remove leaves
    ''' the list unchanged.
    ''' </summary>
    Public Sub Remove(ByVal page As TabPanelPage)
        If page Is Nothing Then Throw New ArgumentNullException("page")
        Dim index As Integer = IndexOf(page)
        m_List.Remove(page)
        page.TabPanel = Nothing
        m_Parent.OnTabPageRemovedInternal(page, index)
    End Sub

    Public Function Contains(ByVal page As TabPanelPage) As Boolean
        Return m_List.Contains(page)
    End Function

    Public Function IndexOf(ByVal page As TabPanelPage) As Integer
        Return m_List.IndexOf(page)
    End Function

    Default Public Property Page(ByVal index As Integer) As TabPanelPage
        Get
            ' An invalid index is caught and reported as Nothing rather than thrown.
            Dim ret As TabPanelPage = Nothing
            Try
                ret = CType(m_List(index), TabPanelPage)
            Catch ex As Exception
                ret = Nothing
            End Try
            Return ret
        End Get
        Set(ByVal Value As TabPanelPage)
            ' Unlike the getter, an index out of range throws here; the list entry is replaced
            ' and the TabPanel links of the old and new pages are updated.
            If m_List.Item(index) Is Nothing Then Return
            ' The parent is not notified here, so the new page's content is not placed in the host
            ' panel and the selected index stays the same.
            CType(m_List.Item(index), TabPanelPage).TabPanel = Nothing
            m_List.Item(index) = Value
            If Not (Value Is Nothing) Then Value.TabPanel = m_Parent
        End Set
    End Property

End Class
