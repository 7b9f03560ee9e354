''' <summary>
''' Pairs a list index with a count and orders by count, largest first: CompareTo returns -1 when
''' this value is greater, so Sort puts the highest count at position 0; equal counts compare as 0,
''' with no guaranteed order between them.
''' </summary>
Friend Class PairIndexValue
    Implements IComparable

    Private _index As Integer = 0
    Private _value As Integer = 0

    Public Sub New(ByVal index As Integer, ByVal value As Integer)

        _index = index
        _value = value

    End Sub

    Public ReadOnly Property GetValue As Integer
        Get
            Return _value
        End Get
    End Property

    Public ReadOnly Property GetIndex As Integer
        Get
            Return _index
        End Get
    End Property

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

        Dim otherPair As PairIndexValue = CType(obj, PairIndexValue)

        If _value < otherPair._value Then
            Return 1
        ElseIf _value > otherPair._value Then
            Return -1
        Else
            Return 0
        End If

    End Function

End Class
