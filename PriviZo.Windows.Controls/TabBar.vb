' TabBar draws a strip of page tabs for a TabPanel and places left, right and close buttons at its
' right edge. CalculateTabSize measures each page's text into WidthText and sets whether the arrow
' buttons are shown and enabled. OnPaint lays out tabs from those widths, starting at
' m_nOffsetTab, and stores each tab's rectangle in page.Border. OnMouseMove and OnMouseDown
' hit-test those stored rectangles from the same offset. The constructor calls InitializeComponent
' before InitControls, and InitControls reads button images from imageList by index.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Friend Class TabBar
	''' <summary>
	''' A 16x16 picture box with a hand cursor, used as the base of the three strip buttons.
	''' </summary>
	Public Class PBButton
		Inherits PictureBox

		Public Sub New()
			Size = New Size(16, 16)
			Me.Cursor = System.Windows.Forms.Cursors.Hand
		End Sub
	End Class

	Public Class PBLeftTab
		Inherits PBButton

		Public Sub New()
		End Sub

		Private m_EnableImage As Image = Nothing
		Public Property EnableImage() As Image
			Get
				Return m_EnableImage
			End Get
			Set(ByVal value As Image)
				' Image is set only when none is shown yet, so the first image assigned is visible
				' before Enabled ever changes.
				m_EnableImage = value
				If Image Is Nothing Then
					Image = value
				End If
			End Set
		End Property

		Private m_DisableImage As Image = Nothing
		Public Property DisableImage() As Image
			Get
				Return m_DisableImage
			End Get
			Set(ByVal value As Image)
				m_DisableImage = value
			End Set
		End Property

		Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
			MyBase.OnEnabledChanged(e)
			' IIf returns Object, so the chosen image is converted back to Image on assignment.
			Image = IIf(Enabled, EnableImage, DisableImage)
		End Sub
	End Class

	Public Class PBRightTab
		Inherits PBButton

		Public Sub New()
		End Sub

		Private m_EnableImage As Image = Nothing
		Public Property EnableImage() As Image
			Get
				Return m_EnableImage
			End Get
			Set(ByVal value As Image)
				m_EnableImage = value
				If Image Is Nothing Then
					Image = value
				End If
			End Set
		End Property

		Private m_DisableImage As Image = Nothing
		Public Property DisableImage() As Image
			Get
				Return m_DisableImage
			End Get
			Set(ByVal value As Image)
				m_DisableImage = value
			End Set
		End Property

		Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
			MyBase.OnEnabledChanged(e)

			If Enabled Then
				Image = EnableImage
			Else
				Image = DisableImage
			End If
		End Sub
	End Class

	Public Class PBCloseTab
		Inherits PBButton

	End Class

	Private m_TabPanel As TabPanel = Nothing

	Public Sub New(ByVal dockTab As TabPanel)
		' Double buffering plus ResizeRedraw makes the whole strip repaint without flicker
		' whenever the control is resized.
		Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer Or ControlStyles.ResizeRedraw, True)

		m_TabPanel = dockTab
		InitializeComponent()
		InitControls()

		' The bold font draws the selected tab; the regular font draws the other tabs and is the
		' only one used for measuring widths.
		m_FontActive = New Font("Arial", 9, FontStyle.Bold)
		m_FontNormal = New Font("Arial", 9, FontStyle.Regular)
		Me.toolTip.SetToolTip(m_pbRight, "右移")
		Me.toolTip.SetToolTip(m_pbLeft, "左移")
		Me.toolTip.SetToolTip(m_pbClose, "关闭")
	End Sub

	Private m_FontNormal As Font = Nothing
	Private m_FontActive As Font = Nothing

	Private ReadOnly Property Pages() As TabPanelPageCollection
		Get
			Return m_TabPanel.Pages
		End Get
	End Property

	Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
		MyBase.OnSizeChanged(e)
		' Recalculating on resize keeps the arrow buttons' visibility and enabled state in step
		' with the available width.
		If Pages Is Nothing = False Then
			CalculateTabSize()
		End If
	End Sub

	Private ColorBar As Color = Color.FromArgb(63, 82, 111)
	Private ColorPage As Color = Color.FromArgb(120, 135, 157)
	Private ColorPageActive As Color = Color.FromArgb(255, 255, 255)
	Private ColorPageText As Color = Color.FromArgb(255, 255, 255)
	Private ColorPageBorder As Color = Color.FromArgb(154, 166, 183)
	Private ColorPageTextActive As Color = Color.FromArgb(0, 0, 0)
	Private m_MaxPageWidth As Integer = 260
	Private ReadOnly WidthClose As Integer = 18
	''' <summary>
	''' Room for the close button plus both arrows, three slots of 18 pixels each.
	''' </summary>
	Private ReadOnly WidthButtonsAll As Integer = 54

	Public Property MaxPageWidth() As Integer
		Get
			Return m_MaxPageWidth

		End Get
		Set(ByVal value As Integer)
			' Layout is recalculated only when the value actually changes.
			If m_MaxPageWidth <> value Then
				m_MaxPageWidth = value
				CalculateTabSize()
			End If
		End Set
	End Property

	Public Property ShowCloseButton() As Boolean
		Get
			Return m_pbClose.Visible
		End Get
		Set(ByVal value As Boolean)
			m_pbClose.Visible = value
		End Set
	End Property

	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

		MyBase.OnPaint(e)
		Dim g As Graphics = e.Graphics
		Dim sf As New StringFormat()
		sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
		sf.Trimming = StringTrimming.EllipsisCharacter

		Dim x As Integer = 0
		Dim i As Integer
		Dim Height As Integer = Me.Height
		' Tabs may use the width left after the buttons. For example, a Width of 300 with the
		' arrows visible gives 246. The clip below stops tabs from painting under the buttons.
		Dim barWidth As Integer = Width - IIf(m_pbRight.Visible, WidthButtonsAll, WidthClose)

		g.Clip = New Region(New Rectangle(0, 0, barWidth, Height))

		For i = m_nOffsetTab To Pages.Count - 1
			Dim page As TabPanelPage = Pages(i)
			' Each tab starts 2 pixels right of x. Its width is WidthText, cut to the room left
			' minus 5 and never below 0. For example, with barWidth 246, x 200 and WidthText 80,
			' the width is 41.
			Dim rect As New Rectangle(x + 2, 4, Math.Min(page.WidthText, Math.Max(0, barWidth - x - 5)), Height)
			' Tabs past the bar edge get zero width, so their Border never matches a hit test.
			page.Border = rect

			If page.Selected Then
				Dim b As New SolidBrush(Me.ColorPageActive)
				g.FillRectangle(b, rect)
				b.Dispose()

				Dim p As New Pen(Me.ColorBar)
				g.DrawLine(p, rect.Left, rect.Top, rect.Left + 1, rect.Top - 1)
				p.Dispose()

				'画边框
				Dim penLight As New Pen(Color.FromArgb(50, 50, 50))
				g.DrawLine(penLight, rect.Right - 1, rect.Top, rect.Right, rect.Top + 1)
				g.DrawLine(penLight, rect.Right, rect.Top + 1, rect.Right, rect.Bottom)
				penLight.Dispose()

				Dim rText As New Rectangle(rect.Left + 3, rect.Top + 2, rect.Width - 2, rect.Height)
				Dim bText As New SolidBrush(ColorPageTextActive)
				g.DrawString(page.Text, m_FontActive, bText, rText, sf)
				bText.Dispose()
				' The text is measured without a width limit. If it is wider than the text
				' rectangle, it was trimmed with an ellipsis, and OnMouseMove then shows the full
				' text as a tooltip.
				Dim size As SizeF = g.MeasureString(page.Text, m_FontActive)
				If size.Width > rText.Width Then
					page.ShowToolTip = True
				Else
					page.ShowToolTip = False
				End If
			Else
				Dim b As New SolidBrush(Me.ColorPage)
				g.FillRectangle(b, rect)
				b.Dispose()

				Dim pBar As New Pen(ColorPageBorder)
				g.DrawLine(pBar, rect.Left - 1, rect.Top + 1, rect.Left - 1, rect.Bottom)
				g.DrawLine(pBar, rect.Left, rect.Top, rect.Right - 4, rect.Top)
				pBar.Dispose()

				'画边框
				Dim penLight As New Pen(Color.FromArgb(50, 50, 50))
				g.DrawLine(penLight, rect.Right - 1, rect.Top, rect.Right, rect.Top + 1)
				g.DrawLine(penLight, rect.Right, rect.Top + 1, rect.Right, rect.Bottom)
				penLight.Dispose()

				Dim rText As New Rectangle(rect.Left + 3, rect.Top + 2, rect.Width - 2, rect.Height)
				Dim bText As New SolidBrush(Me.ColorPageText)
				g.DrawString(page.Text, m_FontNormal, bText, rText, sf)
				bText.Dispose()
				Dim size As SizeF = g.MeasureString(page.Text, m_FontNormal)
				If size.Width > rText.Width Then
					page.ShowToolTip = True
				Else
					page.ShowToolTip = False
				End If

			End If

			' The step of WidthText + 8 must match the sum in CalculateTabSize, or the overflow
			' check and the drawn layout drift apart.
			x += page.WidthText + 8
		Next
		sf.Dispose()
	End Sub

	''' <summary>
	''' Holds the index of the tab under the pointer, or -1 for none. It keeps the tooltip from
	''' being reset on every move inside the same tab.
	''' </summary>
	Private m_nMouseInPage As Integer = -1
	Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseMove(e)

		' Every tab checked before a hit sets the Default cursor; a hit sets Hand and returns at
		' once.
		For i As Integer = m_nOffsetTab To Pages.Count - 1
			Dim page As TabPanelPage = Pages(i)
			If page.Border.Contains(e.X, e.Y) Then
				Me.Cursor = Cursors.Hand

				If i <> m_nMouseInPage Then
					If page.ShowToolTip Then
						toolTip.SetToolTip(Me, page.Text)
					Else
						toolTip.SetToolTip(Me, "")
					End If
					m_nMouseInPage = i
				End If
				Exit Sub
			Else
				Me.Cursor = Cursors.Default
			End If
		Next

		' No tab is under the pointer, so the tooltip text and tracked index are cleared.
		m_nMouseInPage = -1
		toolTip.SetToolTip(Me, "")
	End Sub

	Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
		MyBase.OnMouseLeave(e)

		' The reset makes re-entering the same tab set its tooltip again.
		m_nMouseInPage = -1
	End Sub

	Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseDown(e)
		For i As Integer = m_nOffsetTab To Pages.Count - 1
			Dim page As TabPanelPage = Pages(i)
			If page.Border.Contains(e.X, e.Y) Then
				' Selection goes through the owning panel rather than changing the pages directly.
				m_TabPanel.SelectIndex(i)
			End If
		Next
	End Sub

	''' <summary>
	''' The index of the first drawn tab; painting, hit tests and scrolling all start here.
	''' </summary>
	Private m_nOffsetTab As Integer = 0
	Private m_pbClose As PBCloseTab = Nothing
	Private m_pbLeft As PBLeftTab = Nothing
	Private m_pbRight As PBRightTab = Nothing

	Public Event MoveRightClicked As EventHandler
	Private Sub OnMoveRightClicked()
		RaiseEvent MoveRightClicked(Me, EventArgs.Empty)
	End Sub
	Public Event MoveLeftClicked As EventHandler
	Private Sub OnMoveLeftClicked()
		RaiseEvent MoveLeftClicked(Me, EventArgs.Empty)
	End Sub
	Public Event CloseClicked As EventHandler
	Private Sub OnCloseClicked()
		RaiseEvent CloseClicked(Me, EventArgs.Empty)
	End Sub
	Private Sub m_pbLeft_Click(ByVal sender As Object, ByVal e As EventArgs)
		' The strip scrolls first and then raises the event, so handlers see the new offset.
		MovePageLeft()
		OnMoveLeftClicked()
	End Sub
	Private Sub m_pbRight_Click(ByVal sender As Object, ByVal e As EventArgs)
		MovePageRight()
		OnMoveRightClicked()
	End Sub
	Private Sub m_pbClose_Click(ByVal sender As Object, ByVal e As EventArgs)
		' The selected page is closed only if one exists, but CloseClicked is raised either way.
		If m_TabPanel.SelectedPage IsNot Nothing Then
			m_TabPanel.ClosePage(m_TabPanel.SelectedPage)
		End If
		OnCloseClicked()
	End Sub

	Friend Sub CalculateTabSize()
		' This runs outside painting, so it creates its own Graphics and disposes it at the end.
		Dim g As Graphics = Me.CreateGraphics()
		Dim sf As New StringFormat()
		sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap

		For Each tabPage As TabPanelPage In Pages
			Dim size As SizeF = g.MeasureString(tabPage.Text, m_FontNormal, MaxPageWidth, sf)
			' WidthText is the measured width plus 8 padding, and OnPaint adds 8 more between
			' tabs. For example, text measuring 60.4 gives WidthText 68, so the tab takes 76
			' pixels.
			tabPage.WidthText = CInt(size.Width) + 8
		Next

		Dim totalWidth As Integer = 0
		For i As Integer = m_nOffsetTab To Pages.Count - 1
			totalWidth += Pages(i).WidthText + 8
		Next
		' The arrows appear when the tabs from the offset plus the close slot overflow, or when
		' the strip is scrolled so the user can scroll back. For example, with Width 300 and
		' totalWidth 260, 278 fits at offset 0, so the arrows stay hidden.
		If totalWidth + WidthClose > Me.Width OrElse m_nOffsetTab <> 0 Then
			m_pbLeft.Visible = True
			m_pbRight.Visible = True
			If m_nOffsetTab <> 0 Then
				m_pbLeft.Enabled = True
			Else
				m_pbLeft.Enabled = False
			End If

			' The right arrow is enabled only while the tabs still overflow beside all three
			' buttons. For example, totalWidth 290 plus 54 gives 344, which exceeds 300.
			If totalWidth + WidthButtonsAll > Me.Width Then
				m_pbRight.Enabled = True
			Else
				m_pbRight.Enabled = False
			End If
		Else
			m_pbLeft.Visible = False
			m_pbRight.Visible = False
		End If
		sf.Dispose()
		g.Dispose()
	End Sub

	Friend Sub MovePageRight()
		' The offset stops at Count-1 so one tab stays drawn. With no pages the test fails,
		' because 0 is not less than -1.
		If m_nOffsetTab < Pages.Count - 1 Then
			m_nOffsetTab += 1
		End If
		CalculateTabSize()
		Invalidate()
	End Sub

	Friend Sub MovePageLeft()
		' The offset never goes below 0.
		If m_nOffsetTab > 0 Then
			m_nOffsetTab -= 1
		End If
		CalculateTabSize()
		Invalidate()
	End Sub

	Private Sub InitControls()
		Height = 22
		BackColor = Me.ColorBar

		m_pbClose = New PBCloseTab()
		m_pbClose.Image = imageList.Images(0)
		' The buttons are placed right to left, 18 pixels apart, and anchored to the right so they
		' follow resizes.
		m_pbClose.Location = New Point(Right - WidthClose, 3)
		m_pbClose.Anchor = AnchorStyles.Top Or AnchorStyles.Right
		Controls.Add(m_pbClose)
		' Removing the handler before adding it keeps at most one subscription per button.
		RemoveHandler m_pbClose.Click, AddressOf m_pbClose_Click
		AddHandler m_pbClose.Click, AddressOf m_pbClose_Click

		m_pbRight = New PBRightTab()
		m_pbRight.EnableImage = imageList.Images(3)
		m_pbRight.DisableImage = imageList.Images(4)
		m_pbRight.Location = New Point(m_pbClose.Left - 18, 3)
		m_pbRight.Anchor = AnchorStyles.Top Or AnchorStyles.Right
		Controls.Add(m_pbRight)
		RemoveHandler m_pbRight.Click, AddressOf m_pbRight_Click
		AddHandler m_pbRight.Click, AddressOf m_pbRight_Click

		m_pbLeft = New PBLeftTab()
		m_pbLeft.EnableImage = imageList.Images(1)
		m_pbLeft.DisableImage = imageList.Images(2)
		m_pbLeft.Location = New Point(m_pbRight.Left - 18, 3)
		m_pbLeft.Anchor = AnchorStyles.Top Or AnchorStyles.Right
		Controls.Add(m_pbLeft)
		RemoveHandler m_pbLeft.Click, AddressOf m_pbLeft_Click
		AddHandler m_pbLeft.Click, AddressOf m_pbLeft_Click
	End Sub
End Class
