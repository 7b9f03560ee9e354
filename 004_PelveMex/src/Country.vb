''' <summary>
''' Holds a country name with two code strings, and its ordering and equality look only at the name,
''' never at the codes. CompareTo lets a list of countries be sorted by name, and Clone returns a
''' new instance carrying the same three strings.
''' </summary>
Public Class Country
    Implements System.ICloneable, IComparable, IEquatable(Of Country)

    Private _name As String
    Private _code_2d As String
    Private _code_3d As String

    Public Sub New()
    End Sub

    Public Sub New(country_name As String, code_2d As String, code_3d As String)
        _name = country_name
        _code_2d = code_2d
        _code_3d = code_3d
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New Country(_name, _code_2d, _code_3d)
    End Function

    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        ' Casting obj means a non-Country argument throws. The comparison is the culture-aware
        ' String.CompareTo.
        Return _name.CompareTo(CType(obj, Country)._name)
    End Function

    Public Overloads Function Equals(other As Country) As Boolean Implements IEquatable(Of Country).Equals
        ' String.Equals is ordinal and case-sensitive, so "spain" and "Spain" count as different
        ' countries.
        Return _name.Equals(other._name)
    End Function

    Public Property Name As String
        Get
            Return _name
        End Get

        Set(value As String)
            _name = value
        End Set
    End Property

    Public Property CodeDigits2 As String
        Get
            Return _code_2d
        End Get

        Set(value As String)
            _code_2d = value
        End Set
    End Property

    Public Property CodeDigits3 As String
        Get
            Return _code_3d
        End Get

        Set(value As String)
            _code_3d = value
        End Set
    End Property
End Class
