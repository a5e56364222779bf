Partial Class TabBar
	Inherits System.Windows.Forms.Panel

	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If m_FontActive IsNot Nothing Then
				m_FontActive.Dispose()
			End If
			If m_FontNormal IsNot Nothing Then
				m_FontNormal.Dispose()
			End If
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer
	Private toolTip As System.Windows.Forms.ToolTip
	Private WithEvents imageList As System.Windows.Forms.ImageList

	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabBar))
		Me.toolTip = New System.Windows.Forms.ToolTip(Me.components)
		Me.imageList = New System.Windows.Forms.ImageList(Me.components)
		Me.SuspendLayout()
		'
		'imageList
		'
		Me.imageList.ImageStream = CType(resources.GetObject("imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.imageList.TransparentColor = System.Drawing.Color.Magenta
		Me.imageList.Images.SetKeyName(0, "")
		Me.imageList.Images.SetKeyName(1, "")
		Me.imageList.Images.SetKeyName(2, "")
		Me.imageList.Images.SetKeyName(3, "")
		Me.imageList.Images.SetKeyName(4, "")
		Me.ResumeLayout(False)

	End Sub
End Class
