''' <summary>
''' A time entry box whose mask 90:00 takes an optional digit, a required digit, a colon and two
''' required digits; ValidatingType makes the text be parsed as a DateTime. When parsing fails, a
''' balloon tooltip shows TipTitle and TipPrompt at the left edge, half-way down, for 5000 ms, and
''' any key press hides it.
''' </summary>
Public Class TimeTextBox
    Inherits MaskedTextBox

    Dim tt As New ToolTip
    Dim m_tipTitle As String = String.Empty
    Dim m_tipPrompt As String = String.Empty

    Public Property TipTitle() As String
        Get
            Return m_tipTitle
        End Get
        Set(ByVal Value As String)
            m_tipTitle = Value
        End Set
    End Property
    Public Property TipPrompt() As String
        Get
            Return m_tipPrompt
        End Get
        Set(ByVal Value As String)
            m_tipPrompt = Value
        End Set
    End Property

    Sub New()
        MyBase.New()

        Mask = "90:00"
        ValidatingType = GetType(System.DateTime)
        tt.IsBalloon = True

        AddHandler TypeValidationCompleted, AddressOf TimeControls_TypeValidationCompleted
        AddHandler KeyDown, AddressOf TimeControls_KeyDown
    End Sub

    Private Sub TimeControls_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        tt.Hide(Me)
    End Sub

    Private Sub TimeControls_TypeValidationCompleted(ByVal sender As Object, ByVal e As TypeValidationEventArgs)
        If Not e.IsValidInput Then
            tt.ToolTipTitle = m_tipTitle
            tt.Show(m_tipPrompt, Me, 0, Me.ClientRectangle.Height / 2, 5000)
        End If
    End Sub

End Class
