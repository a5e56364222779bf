' Hosts a set of pages under a tab strip: a TabBar docked at the top and a HostPanel filling the
' rest, where each page's content, a Form or another control, is shown one at a time. Pages enter
' and leave through the Pages collection. That collection calls OnTabPageAddedInternal and
' OnTabPageRemovedInternal so this class can embed the content, move the selection, and have the
' tab bar recompute tab sizes and repaint. The selection is the single index m_nIndexSelected,
' with -1 meaning none. SelectIndex applies it by showing the chosen content, hiding the rest and
' raising SelectedPageChanged.
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing

Public Class TabPanel
    Inherits Panel
    Private m_TabBar As TabBar = Nothing
    Private m_Pages As TabPanelPageCollection = Nothing
    ''' <summary>
    ''' Index into Pages of the selected page, or -1 when nothing is selected;
    ''' OnTabPageRemovedInternal keeps it in step with removals.
    ''' </summary>
    Private m_nIndexSelected As Integer = -1
    Private m_HostPanel As HostPanel = Nothing
    Private m_blnShowClose As Boolean = True
    ''' <summary>
    ''' Default maximum tab width, returned by MaxPageWidth until it is changed.
    ''' </summary>
    Private m_MaxPageWidth As Integer = 260
    Private m_SelectedPageChanged As EventHandler
    Public Event SelectedPageChanged As EventHandler
    Public Property ShowCloseButton() As Boolean
        Get
            ' Reads False when there is no tab bar.
            Return (Not (m_TabBar Is Nothing) AndAlso m_TabBar.ShowCloseButton)
        End Get
        Set(ByVal Value As Boolean)
            If Not (m_TabBar Is Nothing) Then
                m_TabBar.ShowCloseButton = Value
            End If
        End Set
    End Property
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        m_TabBar = New TabBar(Me)
        m_TabBar.Dock = DockStyle.Top
        Controls.Add(m_TabBar)

        m_HostPanel = New HostPanel
        Controls.Add(m_HostPanel)

        ' The host panel is positioned and sized by hand below the tab bar rather than docked;
        ' OnSizeChanged repeats this arithmetic on every resize.
        m_HostPanel.Location = New Point(0, m_TabBar.Height)
        m_HostPanel.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height - m_TabBar.Height)
        m_Pages = New TabPanelPageCollection(Me)
    End Sub

    Public ReadOnly Property Pages() As TabPanelPageCollection
        Get
            Return m_Pages
        End Get
    End Property

    Public Property MaxPageWidth() As Integer
        Get
            Return m_MaxPageWidth
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change is pushed to the tab bar, followed by a recalculation of tab
            ' sizes.
            If Not m_MaxPageWidth = Value Then
                m_MaxPageWidth = Value
                m_TabBar.MaxPageWidth = m_MaxPageWidth
                m_TabBar.CalculateTabSize()
            End If
        End Set
    End Property

    Public Property SelectedPage() As TabPanelPage
        Get
            If m_nIndexSelected = -1 Then Return Nothing
            Return Pages(m_nIndexSelected)
        End Get
        Set(ByVal Value As TabPanelPage)
            ' Nothing is ignored, while a page outside this panel's collection throws
            ' ArgumentException.
            If Value Is Nothing Then Return
            Dim index As Integer = Pages.IndexOf(Value)
            If index = -1 Then
                Throw New ArgumentException("SelectedPage")
            Else
                SelectedIndex = index
            End If
        End Set
    End Property
    Public Property SelectedIndex() As Integer
        Get
            Return m_nIndexSelected
        End Get
        Set(ByVal Value As Integer)
            ' Out-of-range values are ignored without an error; an in-range value reselects and
            ' raises SelectedPageChanged even when it equals the current index.
            If Value < 0 Then Return
            If Value >= Pages.Count Then Return
            SelectIndex(Value)
        End Set
    End Property

    Friend Sub OnTabPageAddedInternal(ByVal page As TabPanelPage)
        AddPage(page)
        ' The page is already in the list here, so the first page added to an empty panel becomes
        ' selected; later additions leave the selection alone.
        If m_nIndexSelected = -1 Then SelectIndex(0)
        m_TabBar.CalculateTabSize()
        m_TabBar.Invalidate()
    End Sub

    Friend Sub OnTabPageRemovedInternal(ByVal page As TabPanelPage, ByVal index As Integer)
        ' index is the removed page's former position, or -1 if the page was not in the list.
        If index = m_nIndexSelected Then
            ' Only the decrement matters, so the page just before the removed one gets selected:
            ' with A, B, C and B selected, removing B gives index 0 and selects A. Removing a
            ' selected first page gives -1, and the page that slid into position 0 is chosen if
            ' any remain.
            Math.Max(System.Threading.Interlocked.Decrement(index), index + 1)
            If index <> -1 Then
                Me.SelectedIndex = index
            ElseIf Pages.Count <> 0 Then
                Me.SelectedIndex = 0
            End If
        ElseIf index <> -1 AndAlso index < m_nIndexSelected Then
            m_nIndexSelected -= 1
        End If
        ' An empty panel ends with no selection, and SelectIndex(-1) still raises
        ' SelectedPageChanged.
        If Pages.Count = 0 Then
            SelectIndex(-1)
        End If
        m_TabBar.CalculateTabSize()
        m_TabBar.Invalidate()
    End Sub

    ''' <summary>
    ''' Applies any index without range checks; an index that matches no page hides every page's
    ''' content.
    ''' </summary>
    Friend Sub SelectIndex(ByVal index As Integer)
        m_nIndexSelected = index


        Dim i As Integer = 0
        Dim page As TabPanelPage
        While i < Pages.Count
            page = Pages(i)
            If i = index Then
                If Not (TypeOf page.PageForm Is Form) Then
                ElseIf page.PageForm.AutoScaleMode <> AutoScaleMode.None Then
                End If
                ' PageForm is typed Object, so Visible and Focus are resolved late-bound at run
                ' time.
                If page.PageForm IsNot Nothing Then
                    page.PageForm.Visible = True
                    page.PageForm.Focus()
                End If
                page.Selected = True
            Else
                If page.PageForm IsNot Nothing Then page.PageForm.Visible = False
                page.Selected = False
            End If
            ' Only the increment matters; it advances i by one.
            Math.Min(System.Threading.Interlocked.Increment(i), i - 1)
        End While
        Invalidate(True)
        m_TabBar.Invalidate()
        RaiseEvent SelectedPageChanged(Me, New EventArgs())
    End Sub

    Private Sub AddPage(ByVal page As TabPanelPage)
        ' Pages without content get no layout and no TitleChanged handler.
        If page.PageForm Is Nothing Then Return
        page.PageForm.Visible = False
        ' A Form must stop being top-level before it can be parented inside the host panel; it is
        ' then stripped of its border and laid over the panel's full area.
        If (TypeOf page.PageForm Is Form) Then
            page.PageForm.TopLevel = False
            page.PageForm.Parent = m_HostPanel
            page.PageForm.FormBorderStyle = FormBorderStyle.None
            page.PageForm.Dock = DockStyle.None
            page.PageForm.Location = New Point(0, 0)
            page.PageForm.Size = m_HostPanel.Size
        Else
            ' Not every control has a BorderStyle member, so this late-bound assignment is allowed
            ' to fail.
            Try
                page.PageForm.BorderStyle = BorderStyle.None
            Catch ex As Exception
            End Try
            page.PageForm.Dock = DockStyle.None
            page.PageForm.Location = New Point(0, 0)
            page.PageForm.Size = m_HostPanel.Size
            m_HostPanel.Controls.Add(page.PageForm)
        End If
        ' Removing before adding keeps a single TitleChanged subscription even if the same page is
        ' added again.
        RemoveHandler page.TitleChanged, AddressOf TitleChanged
        AddHandler page.TitleChanged, AddressOf TitleChanged
    End Sub

    Protected Overridable Sub OnSelectedPageChanged()
        If Not (m_SelectedPageChanged Is Nothing) Then
            m_SelectedPageChanged.Invoke(Me, EventArgs.Empty)
        End If
        RaiseEvent SelectedPageChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        ' Returns while the host panel does not exist yet, as during construction.
        If m_HostPanel Is Nothing Then Return
        m_HostPanel.Location = New Point(0, m_TabBar.Height)
        m_HostPanel.Size = New Size(Me.ClientSize.Width, Me.ClientSize.Height - m_TabBar.Height)
    End Sub

    Public Sub ClosePage(ByVal page As TabPanelPage)
        If page Is Nothing Then Return
        If Not Pages.Contains(page) Then Return
        ' Removing first lets the panel move the selection before the content goes away; a Form
        ' gets Close so its closing events run, and any other control is disposed.
        Pages.Remove(page)

        If TypeOf page.PageForm Is Form Then
            page.PageForm.Close()
        Else
            page.PageForm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' A new title can change a tab's width, so tab sizes are recomputed.
    ''' </summary>
    Private Sub TitleChanged(ByVal sender As Object, ByVal e As EventArgs)
        m_TabBar.CalculateTabSize()
    End Sub


    Public Class HostPanel
        Inherits Panel
        Public Sub New()
            Me.BackColor = System.Drawing.Color.White
        End Sub

        ''' <summary>
        ''' Page content is not docked, so each child is stretched to the panel's size here.
        ''' </summary>
        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            Dim ctrl As Control
            For Each ctrl In Controls
                ctrl.Size = Size
            Next
        End Sub
    End Class
End Class
