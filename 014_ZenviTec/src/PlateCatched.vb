Imports SyriRen

''' <summary>
''' One reading in a multi-plate group: a copy of the plate with its Levenshtein distance to the
''' group's first reading and the time (GetTime, ms) it was added. Sorted by plate number.
''' </summary>
Friend Class PlateCatched
    Inherits AlprPlate
    Implements IComparable

    Public Property Distance As Integer
    Public Property NumOccurrences As Integer
    Public Property ProcTimeStamp As Long

    Public Sub New(ByVal plate As AlprPlate, ByVal distance As Integer)
        MyBase.New(plate.TimeStamp)
        AlprId = plate.AlprId
        PlateNumber = plate.PlateNumber
        PlateCountry = plate.PlateCountry
        PlateRegion = plate.PlateRegion
        PlateCategory = plate.PlateCategory
        VehicleMake = plate.VehicleMake
        VehicleModel = plate.VehicleModel
        VehicleColor = plate.VehicleColor
        PlateCharactersColor = plate.PlateCharactersColor
        PlateBackgroundColor = plate.PlateBackgroundColor
        RoiId = plate.RoiId
        NumCharacters = plate.NumCharacters
        MultiplateRate = plate.MultiplateRate
        GlobalConfidence = plate.GlobalConfidence
        AvgDigitsHeight = plate.AvgDigitsHeight
        ProcessingTimeOCR = plate.ProcessingTimeOCR
        VehicleSpeed = plate.VehicleSpeed
        VehicleDirection = plate.VehicleDirection
        Signaled = plate.Signaled
        ImageOcr = plate.ImageOcr
        ImageEnvironment = plate.ImageEnvironment
        PlatePosition = plate.PlatePosition
        For i As Integer = 0 To plate.NumCharacters - 1
            SetCharacterConfidence(i, plate.GetCharacterConfidence(i))
        Next
        Me.Distance = distance
        ProcTimeStamp = GetTime()
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Return String.CompareOrdinal(PlateNumber, CType(obj, PlateCatched).PlateNumber)
    End Function
End Class

''' <summary>
''' A multi-plate group: readings taken to be of one vehicle, in arrival order.
''' </summary>
Friend Class PlateCatchedList
    Inherits List(Of PlateCatched)

    Public Property MarkToDelete As Boolean
    Public Property EvalInitTime As Long
    Public Property EvalEndTime As Long
End Class
