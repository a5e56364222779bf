''' <summary>
''' Describes one page: its content object, a Form or other control typed as Object and so used
''' late-bound, its title, and state the owning TabPanel and tab bar read and write, namely the
''' selected flag, the tab's border rectangle, a tooltip flag and a measured text width. Setting
''' Text raises TitleChanged only when the value differs, and TabPanel answers that by recalculating
''' tab sizes. Close and Select forward to the owning TabPanel and do nothing while the page belongs
''' to none. The collection sets that link on Add and clears it on Remove. The two-argument
''' constructor rejects Nothing content, while the one-argument constructor accepts it.
''' </summary>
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
        If PageForm Is Nothing Then
            Throw New ArgumentNullException("Control")
        End If
        m_objCtrl = PageForm
        m_strTitle = text
    End Sub

    Public Sub New(ByVal PageForm As Object)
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
            If Not m_strTitle = Value Then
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
        Set(ByVal Value As Boolean)
            m_blnSelected = Value
        End Set
    End Property

    Friend Property Border() As Rectangle
        Get
            Return m_Border
        End Get
        Set(ByVal Value As Rectangle)
            m_Border = Value
        End Set
    End Property

    Friend Property TabPanel() As TabPanel
        Get
            Return m_TabPanel
        End Get
        Set(ByVal Value As TabPanel)
            m_TabPanel = Value
        End Set
    End Property

    Friend Property ShowToolTip() As Boolean
        Get
            Return m_blnShowToolTip
        End Get
        Set(ByVal Value As Boolean)
            m_blnShowToolTip = Value
        End Set
    End Property

    Private Sub OnTitleChanged()
        RaiseEvent TitleChanged(Me, New EventArgs())
    End Sub


End Class
