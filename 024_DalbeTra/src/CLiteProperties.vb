' Holds the five drawing colors for video bands, inclusion, exclusion and selected regions of
' interest, and snap points, each starting from its field initializer. The copy constructor and
' Clone produce a new instance with the same colors.
Imports System.Drawing
Imports System.Windows.Forms

<Serializable()>
Public Class CLiteProperties
    Implements ICloneable

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Color is a structure, so each field is copied by value and the two instances stay
    ''' independent.
    ''' </summary>
    Public Sub New(ByVal obj As CLiteProperties)
        _colorVideoBands = obj._colorVideoBands
        _colorRoiInclusion = obj._colorRoiInclusion
        _colorRoiExclusion = obj._colorRoiExclusion
        _colorRoiSelected = obj._colorRoiSelected
        _colorSnapPoint = obj._colorSnapPoint
    End Sub

    Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
        Dim retval As New CLiteProperties(Me)

        Return retval
    End Function

    Public _colorVideoBands As Color = Color.Red

    Public _colorRoiInclusion As Color = Color.Green
    Public _colorRoiSelected As Color = Color.Blue             'default blue
    Public _colorRoiExclusion As Color = Color.Red


    Public _colorSnapPoint As Color = Color.Yellow

End Class
