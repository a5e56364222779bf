Partial Class ndTabSelector

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'ndTabSelector
        '
        Me.Name = "ndTabSelector"
        Me.ResumeLayout(False)

    End Sub
End Class
