Imports PriviZo.Windows.Controls

Public Class LayoutTests
    <Fact>
    Public Sub SplitterDragResizesTheLeftColumnWithinItsLimits()
        Using layout As New ndLayoutContainer()
            ' A mouse move before any press leaves the default width of 200. A press at x 2
            ' followed by a move to x 42 widens the column by 40, to 240.
            layout.Size = New Size(700, 400)
            layout.Button1 = True
            layout.Button2 = True
            layout.Button4 = True
            Dim splitter As Control = Member(layout, "Spliter")
            Raise(splitter, "OnMouseMove", Mouse(40, 2))
            Assert.Equal(200, layout.Panel1Width)
            Raise(splitter, "OnMouseDown", Mouse(2, 2))
            Raise(splitter, "OnMouseMove", Mouse(42, 2))
            Assert.Equal(240, layout.Panel1Width)
            ' Button3 is hidden at start, so three 32-pixel buttons give 3 x 31 + 20.
            Raise(splitter, "OnMouseMove", Mouse(-900, 2))
            Assert.Equal(113, layout.Panel1Width)
            ' After the button is released, further moves no longer resize the column.
            Raise(splitter, "OnMouseUp", Mouse(-900, 2))
            Raise(splitter, "OnMouseMove", Mouse(100, 2))
            Assert.Equal(113, layout.Panel1Width)
        End Using
    End Sub

    <Fact>
    Public Sub ToolbarButtonsRaiseTheirEventsAndButton3TogglesTheInfoPane()
        Using layout As New ndLayoutContainer()
            Dim clicked As String = ""
            AddHandler layout.Button1_Click, Sub(s, e) clicked &= "1"
            AddHandler layout.Button4_Click, Sub(s, e) clicked &= "4"
            Dim shown As New List(Of Boolean)
            ' Hiding the pane through ndButton3 raises no InfoPanelVisibleChanged event, while
            ' setting InfoPanelVisible raises one. That is why shown holds a single True.
            AddHandler layout.InfoPanelVisibleChanged, Sub(s, e) shown.Add(e.Visible)
            Raise(Member(layout, "ndButton1"), "OnClick", EventArgs.Empty)
            Raise(Member(layout, "ndButton4"), "OnClick", EventArgs.Empty)
            Assert.Equal("14", clicked)
            ' Button3 starts off, yet the info pane is visible. The button has to be enabled
            ' before its click can hide the pane.
            Assert.False(layout.Button3)
            Assert.True(layout.InfoPanelVisible)
            layout.Button3 = True
            Raise(Member(layout, "ndButton3"), "OnClick", EventArgs.Empty)
            Assert.False(layout.InfoPanelVisible)
            layout.InfoPanelVisible = True
            Assert.True(layout.InfoPanelVisible)
            Assert.Equal(New Boolean() {True}, shown.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub PageInPanel2IsStretchedToFillIt()
        Using layout As New ndLayoutContainer()
            layout.Size = New Size(700, 400)
            Dim page As New Panel()
            layout.Panel2.Controls.Add(page)
            ' The page is resized only after it has been added, so the assertion proves that it
            ' follows Panel2's client size.
            layout.Size = New Size(800, 500)
            Assert.Equal(layout.Panel2.ClientRectangle.Size, page.Size)
        End Using
    End Sub

    <Fact>
    Public Sub TabPanelKeepsTheSelectionWhenPagesAreClosed()
        Using tabs As New TabPanel()
            Dim pages As New List(Of TabPanelPage)
            For Each title As String In New String() {"A", "B", "C"}
                pages.Add(New TabPanelPage(New Label() With {.Text = title}, title))
                tabs.Pages.Add(pages(pages.Count - 1))
            Next
            ' The first page added is selected. Closing a page before the selected one moves the
            ' index down but keeps the same page selected.
            Assert.Same(pages(0), tabs.SelectedPage)
            tabs.SelectedIndex = 1
            tabs.ClosePage(pages(0))
            Assert.Same(pages(1), tabs.SelectedPage)
            Assert.Equal(0, tabs.SelectedIndex)
            Dim closed As Control = pages(1).PageForm
            ' Closing the selected page disposes its PageForm and selects the following page.
            ' Closing the last remaining page leaves the index at -1.
            tabs.ClosePage(pages(1))
            Assert.True(closed.IsDisposed)
            Assert.Same(pages(2), tabs.SelectedPage)
            tabs.ClosePage(pages(2))
            Assert.Equal(-1, tabs.SelectedIndex)
        End Using
    End Sub
End Class
