Partial Class TabPanel

    'Required by the Windows.Forms Form Designer
    Private Sub InitializeComponent()
        Me.BackColor = System.Drawing.Color.White
    End Sub

End Class
