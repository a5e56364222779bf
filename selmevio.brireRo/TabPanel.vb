''' <summary>
''' Hosts a set of forms or controls as tabbed pages. A tab bar is docked at the top, and a white
''' host panel fills the area below it; only the selected page's form is visible there. Pages enter
''' and leave through the Pages collection, which calls back into OnTabPageAddedInternal and
''' OnTabPageRemovedInternal. Those methods parent the page's form, keep m_nIndexSelected in step
''' with the list, and have the tab bar recompute tab sizes and repaint. SelectIndex shows one page,
''' hides the rest and is the only place that raises SelectedPageChanged. Resizes of this control
''' are passed on to the host panel, which stretches every hosted page to fill it.
''' </summary>
Public Class TabPanel
    Private m_TabBar As TabBar = Nothing
    Private m_Pages As TabPanelPageCollection = Nothing
    ''' <summary>
    ''' Index into Pages of the shown page, or -1 when none is selected; adding the first page sets
    ''' it to 0.
    ''' </summary>
    Private m_nIndexSelected As Integer = -1
    Private m_HostPanel As HostPanel = Nothing
    Private m_blnShowClose As Boolean = True
    Private m_MaxPageWidth As Integer = 260
    Private m_SelectedPageChanged As EventHandler
    Public Event SelectedPageChanged As EventHandler
    Public Property ShowCloseButton() As Boolean
        Get
            ' Reads false when there is no tab bar, and the setter does nothing in that case.
            Return Not m_TabBar Is Nothing AndAlso m_TabBar.ShowCloseButton
        End Get
        Set(ByVal value As Boolean)
            If Not m_TabBar Is Nothing Then
                m_TabBar.ShowCloseButton = value
            End If
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        m_TabBar = New TabBar(Me)
        m_TabBar.Dock = DockStyle.Top
        Controls.Add(m_TabBar)
        m_HostPanel = New HostPanel
        Controls.Add(m_HostPanel)
        ' The host panel is not docked: it is placed under the tab bar and sized to the rest of
        ' the client area here and again in OnSizeChanged.
        m_HostPanel.Location = New Point(0, m_TabBar.Height)
        m_HostPanel.Size = New Size(ClientSize.Width, ClientSize.Height - m_TabBar.Height)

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
            ' Only a real change pushes the width to the tab bar and recomputes tab sizes.
            If m_MaxPageWidth <> Value Then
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
            ' Nothing is ignored; a page not in Pages throws, and a page that is in the list is
            ' selected through SelectedIndex.
            If Value Is Nothing Then Exit Property
            Dim nIndex As Integer = Pages.IndexOf(Value)
            If nIndex = -1 Then
                Throw New ArgumentException("SelectedPage")
            End If
            SelectedIndex = nIndex
        End Set
    End Property
    Public Property SelectedIndex() As Integer
        Get
            Return m_nIndexSelected
        End Get
        Set(ByVal value As Integer)
            ' Out-of-range values, including -1, are silently ignored, so the selection can only
            ' be cleared internally through SelectIndex(-1).
            If value < 0 OrElse value >= Pages.Count Then Exit Property
            SelectIndex(value)
        End Set
    End Property
    Friend Sub OnTabPageAddedInternal(ByVal page As TabPanelPage)
        ' AddPage runs first so the form is parented and hidden before the first page ever added
        ' is selected as index 0.
        AddPage(page)
        If m_nIndexSelected = -1 Then
            SelectIndex(0)
        End If
        m_TabBar.CalculateTabSize()
        m_TabBar.Invalidate()
    End Sub
    Friend Sub OnTabPageRemovedInternal(ByVal page As TabPanelPage, ByVal index As Integer)
        ' The list has already shrunk here. Removing the selected page at index 2 selects index 1;
        ' removing it at index 0 gives -1 and then 0, so the page that moved into slot 0 is
        ' selected. If no pages remain, SelectedIndex ignores the value and the check below clears
        ' the selection.
        If index = m_nIndexSelected Then
            index -= 1
            index = IIf(index <> -1, index, index + 1)
            If index <> -1 Then
                SelectedIndex = index
            ElseIf Pages.Count <> 0 Then
                SelectedIndex = 0
            End If
        ElseIf index < m_nIndexSelected Then
            ' A page removed before the selection shifts the selected page down one slot, so only
            ' the index is adjusted and nothing is reshown.
            m_nIndexSelected -= 1
        End If
        If Pages.Count = 0 Then
            SelectIndex(-1)
        End If
        m_TabBar.CalculateTabSize()
        m_TabBar.Invalidate()
    End Sub
    ''' <summary>
    ''' Also called with -1 to hide every page; the event is raised on each call, even when the
    ''' index has not changed.
    ''' </summary>
    Friend Sub SelectIndex(ByVal index As Integer)
        m_nIndexSelected = index
        For i As Integer = 0 To Pages.Count - 1
            Dim page As TabPanelPage = Pages(i)
            If i = index Then
                If TypeOf page.PageForm Is Form AndAlso page.PageForm.AutoScaleMode <> AutoScaleMode.None Then
                End If
                page.PageForm.Visible = True
                page.PageForm.Focus()
                page.Selected = True
            Else
                page.PageForm.Visible = False
                page.Selected = False
            End If
        Next
        ' Invalidate(True) repaints child controls as well, so the newly shown form is redrawn.
        Me.Invalidate(True)
        m_TabBar.Invalidate()
        RaiseEvent SelectedPageChanged(Me, New EventArgs)
    End Sub

    '增加窗口
    Private Sub AddPage(ByVal page As TabPanelPage)
        If Not page.PageForm Is Nothing Then
            page.PageForm.Visible = False
            If TypeOf page.PageForm Is Form Then
                ' A form must stop being top-level before it can be parented to the host panel;
                ' setting Parent also adds it to the panel's controls.
                page.PageForm.TopLevel = False
                page.PageForm.Parent = m_HostPanel
                page.PageForm.FormBorderStyle = FormBorderStyle.None
                page.PageForm.Dock = DockStyle.None
                page.PageForm.Location = New Point(0, 0)
                page.PageForm.Size = m_HostPanel.Size
            Else
                ' PageForm is Object, so this is a late-bound call; a control with no BorderStyle
                ' member throws, and that is swallowed.
                Try
                    page.PageForm.BorderStyle = BorderStyle.None
                Catch ex As Exception
                End Try
                page.PageForm.Dock = DockStyle.None
                page.PageForm.Location = New Point(0, 0)
                page.PageForm.Size = m_HostPanel.Size
                m_HostPanel.Controls.Add(page.PageForm)
            End If
            ' Removing before adding keeps a page that is added again from being subscribed twice.
            RemoveHandler page.TitleChanged, New EventHandler(AddressOf TitleChanged)
            AddHandler page.TitleChanged, New EventHandler(AddressOf TitleChanged)
        End If
    End Sub

    Protected Overridable Sub OnSelectedPageChanged()
        If Not m_SelectedPageChanged Is Nothing Then
            m_SelectedPageChanged.Invoke(Me, EventArgs.Empty)
        End If
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        ' Guards calls that arrive before the constructor has created the host panel.
        If Not m_HostPanel Is Nothing Then
            m_HostPanel.Location = New Point(0, m_TabBar.Height)
            m_HostPanel.Size = New Size(ClientSize.Width, ClientSize.Height - m_TabBar.Height)
        End If
    End Sub

    Public Sub ClosePage(ByVal page As TabPanelPage)
        If page Is Nothing OrElse Not Pages.Contains(page) Then Exit Sub
        ' Removal comes first so the selection moves to a neighbour before the form is closed or
        ' disposed.
        Pages.Remove(page)
        If TypeOf page.PageForm Is Form Then
            page.PageForm.Close()
        Else
            page.PageForm.Dispose()
        End If
    End Sub

    Private Sub TitleChanged(ByVal sender As Object, ByVal e As EventArgs)
        m_TabBar.CalculateTabSize()
    End Sub
    ''' <summary>
    ''' Fills the area under the tab bar; whenever it resizes, every hosted control is stretched to
    ''' the full panel size.
    ''' </summary>
    Public Class HostPanel
        Inherits Panel
        Public Sub New()
            MyBase.New()
            BackColor = Color.White
        End Sub
        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            For Each ctrl As Control In Controls
                ctrl.Size = Size
            Next
        End Sub
    End Class
End Class
