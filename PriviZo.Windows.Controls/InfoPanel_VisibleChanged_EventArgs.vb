''' <summary>
''' Event data holding one Boolean visibility flag that is fixed when the object is built; the
''' parameterless constructor passes False to the other constructor.
''' </summary>
Public Class InfoPanel_VisibleChanged_EventArgs
    Inherits System.EventArgs

    Private m_Visible As Boolean = False

    Public Sub New()
        Me.New(False)
    End Sub
    Public Sub New(ByVal visible As Boolean)

        m_Visible = visible
    End Sub

    Public ReadOnly Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
    End Property

End Class
