Partial Class TabPanel
    Inherits Panel

    Private Sub InitializeComponent()
        BackColor = Color.White
    End Sub
End Class
