' Keeps the ordered list of pages for one TabPanel and is the entry point for adding and removing
' them. Add and Remove update the underlying ArrayList, set or clear each page's link to the
' panel, and call the panel back so it can parent, select or reselect pages and resize tabs.
' RemoveAt and Clear go through each page's Close instead, which asks the panel to remove the page
' from this list and then close or dispose its form. The IList members that take Object are
' private, so callers of the class see the typed overloads.
Imports System
Imports System.Collections

Public Class TabPanelPageCollection
    Implements IList
    Private m_List As ArrayList = Nothing
    Private m_Parent As TabPanel = Nothing

    Friend Sub New(ByVal parent As TabPanel)
        MyBase.New()
        m_List = New ArrayList
        m_Parent = parent
    End Sub

    Public Sub CopyTo(ByVal array As Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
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
        Return m_List.GetEnumerator()
    End Function
    Private Function Add(ByVal value As Object) As Integer Implements System.Collections.IList.Add
        Return 0
    End Function

    Private Function Contains(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
        Return False
    End Function

    Private Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
        Return 0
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
    Private Property Item(ByVal index As Integer) As Object Implements System.Collections.IList.Item
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property

    Private Sub Remove(ByVal value As Object) Implements System.Collections.IList.Remove

    End Sub

    Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
        Page(index).Close()
    End Sub
    Public Sub Clear() Implements System.Collections.IList.Clear
        ' Each pass closes page 0, and ClosePage shrinks the list, so the loop ends once every
        ' page has been closed.
        While Count <> 0
            RemoveAt(0)
        End While
    End Sub
    Public Function Add(ByVal page As TabPanelPage) As Integer
        If page Is Nothing Then
            Throw New ArgumentNullException("page")
        End If
        If Not page.TabPanel Is Nothing Then
            Throw New Exception("Page is already exist in TabPanel.")
        End If
        ' The page joins the list before the panel callback, so the callback already finds it in
        ' Pages; the owner link is set only after the callback returns.
        Dim nRet As Integer = m_List.Add(page)
        m_Parent.OnTabPageAddedInternal(page)
        page.TabPanel = m_Parent
        Return nRet
    End Function

    Public Sub Remove(ByVal page As TabPanelPage)
        If page Is Nothing Then
            Throw New ArgumentNullException("page")
        End If
        ' The index is taken before removal because the panel needs the old position to adjust the
        ' selection.
        Dim nIndex As Integer = IndexOf(page)
        m_List.Remove(page)
        page.TabPanel = Nothing
        m_Parent.OnTabPageRemovedInternal(page, nIndex)
    End Sub

    Public Function Contains(ByVal page As TabPanelPage) As Boolean
        Return m_List.Contains(page)
    End Function
    Public Function IndexOf(ByVal page As TabPanelPage) As Integer
        Return m_List.IndexOf(page)
    End Function

    Default Public Property Page(ByVal index As Integer) As TabPanelPage
        Get
            ' An out-of-range index yields Nothing rather than an exception.
            Dim pg As TabPanelPage = Nothing
            Try
                pg = CType(m_List(index), TabPanelPage)
            Catch e As Exception
                pg = Nothing
            End Try
            Return pg
        End Get
        Set(ByVal Value As TabPanelPage)
            ' A slot is replaced only when it already holds a page; the old page is detached and
            ' the new one linked to this panel, without the panel's add or remove handling.
            If Not m_List.Item(index) Is Nothing Then
                CType(m_List.Item(index), TabPanelPage).TabPanel = Nothing
                m_List.Item(index) = Value
                If Not Value Is Nothing Then
                    Value.TabPanel = m_Parent
                End If
            End If
        End Set
    End Property
End Class
