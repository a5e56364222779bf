''' <summary>
''' Walks the first count items of an array for For Each, holding the array by reference. Current is
''' Nothing before the first MoveNext and after Reset. MoveNext returns False once index count - 1
''' has been reached, leaving Current on the last item.
''' </summary>
Friend Class ndArraySubsetEnumerator
    Implements IEnumerator

    Private m_array() As Object
    Private m_current As Integer
    Private m_total As Integer

    Public Sub New(ByVal array() As Object, ByVal count As Integer)
        Me.m_array = array
        Me.m_total = count
        Me.m_current = -1
    End Sub

    Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
        If Me.m_current < (Me.m_total - 1) Then
            Me.m_current += 1
            Return True
        End If
        Return False
    End Function

    Public Sub Reset() Implements IEnumerator.Reset
        Me.m_current = -1
    End Sub

    Public ReadOnly Property Current() As Object Implements IEnumerator.Current
        Get
            If Me.m_current = -1 Then
                Return Nothing
            End If
            Return Me.m_array(Me.m_current)
        End Get
    End Property

End Class
