Imports SyriRen

''' <summary>
''' The plates that one pass of the ALPR loop extracted from its multi-plate groups.
''' </summary>
Friend Class AlprFrame
    Private ReadOnly _plates As List(Of AlprPlate)

    Public Sub New(ByVal plates As List(Of AlprPlate))
        _plates = plates
    End Sub

    Public Function GetNumPlates() As Integer
        Return _plates.Count
    End Function

    Public Function GetPlates() As List(Of AlprPlate)
        Return _plates
    End Function
End Class
