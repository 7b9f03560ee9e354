Imports BeldeNix

''' <summary>
''' One plate result as the engine reports it and MsgPlate carries it. TimeStamp is in milliseconds
''' since year 1 (DateTime ticks \ 10000). Strings start empty, never Nothing, because the message
''' encoder and the callers read their lengths and values.
''' </summary>
Public Class AlprPlate
    Implements ICloneable

    Private _platePosition As Integer() = New Integer(3) {}
    Private _charConfidence As Single() = New Single() {}

    Public Sub New(ByVal time_stamp As Long)
        TimeStamp = time_stamp
    End Sub

    Public Property AlprId As Integer
    Public Property TimeStamp As Long
    Public Property PlateNumber As String = ""
    Public Property PlateCountry As String = ""
    Public Property PlateRegion As String = ""
    Public Property PlateCategory As String = ""
    Public Property VehicleMake As String = ""
    Public Property VehicleModel As String = ""
    Public Property VehicleColor As String = ""
    Public Property PlateCharactersColor As String = ""
    Public Property PlateBackgroundColor As String = ""
    Public Property RoiId As Integer
    Public Property NumCharacters As Integer
    Public Property MultiplateRate As Integer
    Public Property GlobalConfidence As Double
    Public Property AvgDigitsHeight As Double
    Public Property ProcessingTimeOCR As Double
    Public Property VehicleSpeed As Double
    Public Property VehicleDirection As TypeVehicleDirection = TypeVehicleDirection.UNKNOWN
    Public Property Signaled As Boolean
    Public Property ImageOcr As VxImage
    Public Property ImageEnvironment As VxImage

    ''' <summary>
    ''' Box {left, top, right, bottom}. Always four values: a shorter array, such as the runner's
    ''' one-element box for a signaled read without a plate, is copied and the rest left 0.
    ''' </summary>
    Public Property PlatePosition As Integer()
        Get
            Return _platePosition
        End Get
        Set(value As Integer())
            _platePosition = New Integer(3) {}
            Array.Copy(value, _platePosition, Math.Min(value.Length, 4))
        End Set
    End Property

    Public Sub SetCharacterConfidence(ByVal index As Integer, ByVal confidence As Single)
        If (index >= _charConfidence.Length) Then
            ReDim Preserve _charConfidence(index)
        End If
        _charConfidence(index) = confidence
    End Sub

    ''' <summary>
    ''' 0 for a character whose confidence was never set.
    ''' </summary>
    Public Function GetCharacterConfidence(ByVal index As Integer) As Single
        If (index < _charConfidence.Length) Then
            Return _charConfidence(index)
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Deep copy: the arrays and the images are copied too.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As AlprPlate = CType(MemberwiseClone(), AlprPlate)
        copy._platePosition = CType(_platePosition.Clone(), Integer())
        copy._charConfidence = CType(_charConfidence.Clone(), Single())
        If (ImageOcr IsNot Nothing) Then copy.ImageOcr = New VxImage(ImageOcr)
        If (ImageEnvironment IsNot Nothing) Then copy.ImageEnvironment = New VxImage(ImageEnvironment)
        Return copy
    End Function
End Class
