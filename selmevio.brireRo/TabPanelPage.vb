' Wraps one form or control as a page of a TabPanel, holding its title and the state the panel
' tracks for it: the owning panel, the selected flag and a border rectangle. Changing Text raises
' TitleChanged only when the title really differs, and the owning panel reacts by recomputing tab
' sizes. Close and Select forward to the owning panel and do nothing while the page belongs to
' none.
Imports System
Imports System.ComponentModel


Public Class TabPanelPage
    Private m_strTitle As String = ""
    Private m_objCtrl As Object = Nothing
    Private m_Border As New Rectangle
    Private m_blnSelected As Boolean = False
    Private m_blnShowToolTip As Boolean = False
    Private m_TabPanel As TabPanel = Nothing
    Friend WidthText As Integer = 0
    Public Event TitleChanged As EventHandler
    Public Sub New(ByVal PageForm As Object, ByVal text As String)
        MyBase.New()

        ' Nothing is rejected because the panel later shows, hides and parents this object.
        If PageForm Is Nothing Then
            Throw New ArgumentNullException("Control")
        End If
        m_objCtrl = PageForm
        m_strTitle = text
    End Sub
    Public Sub New(ByVal PageForm As Object)
        MyBase.New()

        m_objCtrl = PageForm
    End Sub

    Public ReadOnly Property PageForm() As Object
        Get
            Return m_objCtrl
        End Get
    End Property

    Public Property Text() As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal Value As String)
            If m_strTitle <> Value Then
                m_strTitle = Value
                OnTitleChanged()
            End If
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Public Sub Close()
        If Not TabPanel Is Nothing Then
            TabPanel.ClosePage(Me)
        End If
    End Sub
    Public Sub [Select]()
        If Not TabPanel Is Nothing Then
            TabPanel.SelectedPage = Me
        End If
    End Sub
    Friend Property Selected() As Boolean
        Get
            Return m_blnSelected
        End Get
        Set(ByVal value As Boolean)
            ' Written by TabPanel.SelectIndex, which sets it for the shown page and clears it for
            ' every other page.
            m_blnSelected = value
        End Set
    End Property
    Friend Property Border() As Rectangle
        Get
            Return m_Border
        End Get
        Set(ByVal value As Rectangle)
            m_Border = value
        End Set
    End Property
    Friend Property TabPanel() As TabPanel
        Get
            Return m_TabPanel
        End Get
        Set(ByVal value As TabPanel)
            ' Set by the collection's Add and cleared by its Remove; Add refuses a page whose
            ' value here is already non-Nothing.
            m_TabPanel = value
        End Set
    End Property
    Friend Property ShowToolTip() As Boolean
        Get
            Return m_blnShowToolTip
        End Get
        Set(ByVal value As Boolean)
            m_blnShowToolTip = value
        End Set
    End Property
    Private Sub OnTitleChanged()
        RaiseEvent TitleChanged(Me, New EventArgs)
    End Sub
End Class
