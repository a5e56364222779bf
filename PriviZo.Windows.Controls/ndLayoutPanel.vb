''' <summary>
''' ndLayoutContainer 的面板（Panel1、Panel2、Panel3、PanelStatus）
''' </summary>
Public Class ndLayoutPanel
    Inherits Panel

    Public Sub New()
        MyBase.New()
        Me.DoubleBuffered = True
        Me.ResizeRedraw = True
        ' Each panel fills its cell of the container's layout table.
        Me.Dock = DockStyle.Fill
    End Sub
End Class
