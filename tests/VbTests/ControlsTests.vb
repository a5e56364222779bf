Imports PriviZo.Windows.Controls

Public Class ControlsTests
    Private Shared Function DarkPixels(ByVal control As Control) As Integer
        Dim count As Integer = 0
        Using image As New Bitmap(control.Width, control.Height)
            control.DrawToBitmap(image, New Rectangle(0, 0, control.Width, control.Height))
            For x As Integer = 0 To image.Width - 1
                For y As Integer = 0 To image.Height - 1
                    If image.GetPixel(x, y).GetBrightness() < 0.3 Then count += 1
                Next
            Next
        End Using
        Return count
    End Function

    <Fact>
    Public Sub LabelDrawsItsCaptionAndGreysItWhenDisabled()
        Using label As New ndLabel()
            label.ndAutoSize = False
            label.Size = New Size(120, 24)
            label.BackColor = Color.White
            label.ForeColor = Color.Black
            Assert.Equal(0, DarkPixels(label))
            label.Text = "Hello"
            Assert.True(DarkPixels(label) > 0)
            label.Enabled = False
            Assert.Equal(0, DarkPixels(label))
        End Using
    End Sub
End Class
