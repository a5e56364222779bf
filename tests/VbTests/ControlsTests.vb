Imports System.Reflection
Imports PriviZo.Windows.Controls
Imports PriviZo.Windows.Controls.Utility

''' <summary>
''' Drives 005's controls as a user would: mouse and key events go through the controls' own
''' On* methods, and what they draw is read back from DrawToBitmap.
''' </summary>
Friend Module Ui
    ''' <summary>
    ''' Covers public and non-public instance members, so Member can reach private fields and Raise
    ''' can reach the protected On* methods of Control.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>A Friend WithEvents member (compiled as a property) or a private field.</summary>
    Function Member(ByVal owner As Object, ByVal name As String) As Object
        ' The search starts at the runtime type and climbs through BaseType, because DeclaredOnly
        ' asks each level only for its own members and a base class's private field is not visible
        ' from a derived type. At each level a property wins over a field, and the first level
        ' that has the name gives the value. After Object, BaseType is Nothing and the name counts
        ' as missing.
        Dim t As Type = owner.GetType()
        Do While t IsNot Nothing
            Dim p As PropertyInfo = t.GetProperty(name, Flags Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return p.GetValue(owner)
            Dim f As FieldInfo = t.GetField(name, Flags Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return f.GetValue(owner)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(name)
    End Function

    Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        ' The method is looked up on Control, not on the target's type. Invoking a virtual method
        ' still runs the override, so an ndButton's own OnMouseMove handles the event.
        GetType(Control).GetMethod(method, Flags).Invoke(target, New Object() {e})
    End Sub

    Function Mouse(ByVal x As Integer, ByVal y As Integer, Optional ByVal button As MouseButtons = MouseButtons.Left) As MouseEventArgs
        ' One click and a wheel delta of 0. Pass MouseButtons.None to get a plain move with no
        ' button held.
        Return New MouseEventArgs(button, 1, x, y, 0)
    End Function

    Function Solid(ByVal color As Color, Optional ByVal width As Integer = 10, Optional ByVal height As Integer = 10) As Bitmap
        ' Every pixel of the new bitmap gets the given colour, so any point read back from a
        ' control that stretches it shows exactly that colour.
        Dim image As New Bitmap(width, height)
        Using g As Graphics = Graphics.FromImage(image)
            g.Clear(color)
        End Using
        Return image
    End Function

    ''' <summary>10x10: a 3-pixel red frame round a blue centre.</summary>
    Function Framed() As Bitmap
        ' The blue square covers pixels 3 to 6 in both directions, which leaves exactly 3 red
        ' pixels on each side. That matches the "3,3,3,3" splits used below.
        Dim image As Bitmap = Solid(Color.Red)
        Using g As Graphics = Graphics.FromImage(image)
            g.FillRectangle(Brushes.Blue, 3, 3, 4, 4)
        End Using
        Return image
    End Function

    Function Pixel(ByVal control As Control, ByVal x As Integer, ByVal y As Integer) As Color
        ' The whole control is drawn each time, so x and y must lie inside its Width and Height,
        ' or GetPixel throws.
        Using image As New Bitmap(control.Width, control.Height)
            control.DrawToBitmap(image, New Rectangle(0, 0, control.Width, control.Height))
            Return image.GetPixel(x, y)
        End Using
    End Function

    Function DarkPixels(ByVal control As Control) As Integer
        Dim count As Integer = 0
        Using image As New Bitmap(control.Width, control.Height)
            control.DrawToBitmap(image, New Rectangle(0, 0, control.Width, control.Height))
            For x As Integer = 0 To image.Width - 1
                For y As Integer = 0 To image.Height - 1
                    ' Brightness is the HSL lightness: white is 1, black is 0, and pure red, blue
                    ' or lime are 0.5. Only dark ink such as black text is counted, not coloured
                    ' images.
                    If image.GetPixel(x, y).GetBrightness() < 0.3 Then count += 1
                Next
            Next
        End Using
        Return count
    End Function

    ''' <summary>Blue, allowing for the blend that scaling makes at a slice's edge.</summary>
    Sub Bluish(ByVal actual As Color)
        ' A pure slice would be (R 0, B 255). The thresholds leave room for the colour that
        ' filtering mixes in from the neighbouring red frame.
        Assert.True(actual.B > 200 AndAlso actual.R < 60, actual.ToString())
    End Sub

    Sub SameColor(ByVal expected As Color, ByVal actual As Color)
        ' The colours are compared as ARGB numbers because Color equality also compares names, and
        ' a named Color.Red read back as an unnamed colour would otherwise fail.
        Assert.Equal(expected.ToArgb(), actual.ToArgb())
    End Sub
End Module

Public Class ControlsTests
    <Fact>
    Public Sub LabelDrawsItsCaptionAndGreysItWhenDisabled()
        Using label As New ndLabel()
            label.ndAutoSize = False
            label.Size = New Size(120, 24)
            label.BackColor = Color.White
            label.ForeColor = Color.Black
            ' On a white background only drawn text can produce dark pixels, so the count tells
            ' whether the caption is painted. The disabled caption is expected to be grey, with a
            ' brightness of at least 0.3.
            Assert.Equal(0, DarkPixels(label))
            label.Text = "Hello"
            Assert.True(DarkPixels(label) > 0)
            label.Enabled = False
            Assert.Equal(0, DarkPixels(label))
        End Using
    End Sub

    <Fact>
    Public Sub ButtonKeepsItsSkinBordersAndSwapsImagesWithTheMouse()
        Using button As New ndButton()
            ' What the designers set, in their order.
            button.ndImageMouseLeave = Framed()
            button.ndImageMouseHover = Solid(Color.Lime)
            button.ndImageMouseDown = Solid(Color.Yellow)
            button.ndAutoSize = False
            button.ndSplit = "3,3,3,3"
            button.ndToolTip = ""
            button.ndImageMore = Nothing
            button.Size = New Size(60, 30)
            ' (1,1) and (58,28) each lie within 3 pixels of a corner of the 60x30 button, so they
            ' come from the red corner slices of the 10x10 image.
            SameColor(Color.Red, Pixel(button, 1, 1))
            ' Inside the 3-pixel border the centre slice starts, whatever the stretch.
            Bluish(Pixel(button, 15, 15))
            SameColor(Color.Red, Pixel(button, 58, 28))
            ' Moving with no button held is expected to show the hover image over the whole face.
            ' (30,15) is the button's centre.
            Raise(button, "OnMouseMove", Mouse(5, 5, MouseButtons.None))
            SameColor(Color.Lime, Pixel(button, 30, 15))
            Raise(button, "OnMouseDown", Mouse(5, 5))
            SameColor(Color.Yellow, Pixel(button, 30, 15))
            ' After the mouse leaves, the centre shows the framed image's blue slice again.
            Raise(button, "OnMouseLeave", EventArgs.Empty)
            Bluish(Pixel(button, 30, 15))
        End Using
    End Sub

    <Fact>
    Public Sub CheckButtonShowsItsHoverAndPressedImages()
        Using button As New ndCheckButton()
            button.Appearance = Appearance.Button
            button.ndImageUnChecked = Solid(Color.Red)
            button.ndImageUnCheckedMouseHover = Solid(Color.Lime)
            button.ndImageUnCheckedMouseDown = Solid(Color.Yellow)
            button.ndImageChecked = Solid(Color.Blue)
            button.ndAutoSize = False
            button.Size = New Size(40, 20)
            SameColor(Color.Red, Pixel(button, 20, 10))
            Raise(button, "OnMouseEnter", EventArgs.Empty)
            SameColor(Color.Lime, Pixel(button, 20, 10))
            Raise(button, "OnMouseDown", Mouse(5, 5))
            SameColor(Color.Yellow, Pixel(button, 20, 10))
            ' The mouse is released and moved away before the check, so the assertion sees the
            ' checked image rather than a hover or pressed one.
            Raise(button, "OnMouseUp", Mouse(5, 5))
            Raise(button, "OnMouseLeave", EventArgs.Empty)
            button.Checked = True
            SameColor(Color.Blue, Pixel(button, 20, 10))
        End Using
    End Sub

    <Fact>
    Public Sub CheckBoxDrawsTheImageOfItsState()
        Using box As New ndCheckBox()
            box.Appearance = Appearance.Button
            box.ndCheckedImage = Solid(Color.Lime)
            box.ndUnCheckImage = Solid(Color.Red)
            box.ndSplit = "2,2,2,2"
            box.Size = New Size(30, 20)
            SameColor(Color.Red, Pixel(box, 15, 10))
            box.Checked = True
            SameColor(Color.Lime, Pixel(box, 15, 10))
        End Using
    End Sub

    <Fact>
    Public Sub PanelDrawsItsBackgroundInNineSlices()
        Using panel As New ndPanel()
            panel.Size = New Size(60, 30)
            panel.ndBackgroundImage = Framed()
            panel.ndSplit = "3,3,3,3"
            ' In Split mode the corners keep their 3 pixels while the centre stretches. In Stretch
            ' mode the whole 10x10 image scales 6 times across and 3 times down, so (15,15) maps
            ' near source (2.5, 5), at the red frame's inner edge, and stays reddish.
            panel.SizeMode = ndPanel.ndSizeMode.Split
            SameColor(Color.Red, Pixel(panel, 1, 1))
            Bluish(Pixel(panel, 15, 15))
            panel.SizeMode = ndPanel.ndSizeMode.Stretch
            Assert.True(Pixel(panel, 15, 15).R > 100)
        End Using
    End Sub

    <Fact>
    Public Sub ProgressBarKeepsItsValueInRangeAndShowsThePercentage()
        Using bar As New ndProgressBar()
            bar.Size = New Size(200, 20)
            Dim changes As Integer = 0
            AddHandler bar.ValueChanged, Sub(s, e) changes += 1
            bar.Value = 40
            ' The test expects 150 to be refused: the value stays at 40, and only the first
            ' assignment raises ValueChanged.
            bar.Value = 150
            Assert.Equal(40L, bar.Value)
            Assert.Equal(1, changes)
            Assert.True(DarkPixels(bar) > 0)
        End Using
    End Sub

    <Fact>
    Public Sub TabSelectorUnchecksItsSiblings()
        Using host As New Panel()
            Dim first As New ndTabSelector() With {.Name = "first"}
            Dim second As New ndTabSelector() With {.Name = "second"}
            host.Controls.Add(first)
            host.Controls.Add(second)
            first.Checked = True
            ' Both selectors share a parent, so checking the second is expected to uncheck the
            ' first.
            second.Checked = True
            Assert.False(first.Checked)
            Assert.True(second.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub PictureItemLoadsAThumbnailAndChecksOnClick()
        Dim file As String = IO.Path.GetTempFileName()
        ' The saved PNG is 200x100, larger than the item's picture box, so the size check below
        ' shows that the image was scaled to a thumbnail.
        Using image As Bitmap = Solid(Color.Blue, 200, 100)
            image.Save(file, Imaging.ImageFormat.Png)
        End Using
        Using item As New ndPictureItem()
            item.ClickToCheck = True
            item.LoadImage(file)
            Dim picture As Control = Member(item, "picImage")
            Assert.Equal(picture.ClientSize, item.PictureImage.Size)
            Dim checks As Integer = 0
            AddHandler item.CheckedChanged, Sub(s, e) checks += 1
            ' With ClickToCheck set, a click on the inner picture box checks the item and raises
            ' CheckedChanged exactly once.
            Raise(picture, "OnClick", EventArgs.Empty)
            Assert.True(item.Checked)
            Assert.Equal(1, checks)
        End Using
        IO.File.Delete(file)
    End Sub
End Class
