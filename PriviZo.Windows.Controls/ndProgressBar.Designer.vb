Partial Public Class ndProgressBar
    Inherits System.Windows.Forms.Control

    Private components As System.ComponentModel.Container = Nothing     '// 控件列表

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Initializes the Control
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeComponent()

        Name = "ndProgressBar"
        Size = New System.Drawing.Size(264, 32)
        AddHandler Paint, AddressOf ProgressBar_Paint
    End Sub

End Class
