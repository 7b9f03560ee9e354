''' <summary>
''' Holds one set of analytics settings: switches for dangerous goods classification, vehicle speed
''' calculation and MMC, a fixed-length array of speed calibration values, a speed correction
''' factor, two MMC strings, and a vehicle direction filter kept as a three-bit mask. Clone goes
''' through the copy constructor, and Equals compares the same eight fields that constructor copies.
''' The shared Encode and Decode helpers convert between the mask and three Boolean flags.
''' </summary>
<Serializable()> _
Public Class AnalyticsDoc
    Implements ICloneable
    Implements IEquatable(Of AnalyticsDoc)

    Public Sub New()
        _enableDangerousGoods = False
        _unused1 = False
        _enableVehicleSpeedCalculation = False
        _speedCorrectionValue = 1.0
        _enableMMC = False
        _mmcLicenseCode = ""
        _mmcURL = ""

        'bit masks with the direction allowed to extract vehicles.
        For IParam = 0 To AnalyticsDoc.ISPEED_CALIBRATION_PARAMS - 1
            ' Zeroes every calibration slot. The loop uses the same shared count that sized the
            ' array in the field initializer, which has already run before this body.
            _speedCalibrationValues(IParam) = 0.0
        Next
        ' The default filter lets every direction through: 4 + 2 + 1 = 7, so all three bits are
        ' set.
        _filterByVehicleDirection = AnalyticsDoc.EncodeVehicleDirection(True, True, True)


    End Sub

    Public Sub New(ByVal obj As AnalyticsDoc)
        _enableDangerousGoods = obj._enableDangerousGoods
        _enableVehicleSpeedCalculation = obj._enableVehicleSpeedCalculation

        ' Copies the values into this instance's own array instead of taking the source's
        ' reference, so editing a clone's calibration values leaves the source untouched. Both
        ' arrays must hold at least ISPEED_CALIBRATION_PARAMS elements.
        Array.Copy(obj._speedCalibrationValues, _speedCalibrationValues, AnalyticsDoc.ISPEED_CALIBRATION_PARAMS)
        _speedCorrectionValue = obj._speedCorrectionValue
        _enableMMC = obj._enableMMC
        _mmcLicenseCode = obj._mmcLicenseCode
        _filterByVehicleDirection = obj._filterByVehicleDirection
        _mmcURL = obj._mmcURL
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New AnalyticsDoc(Me)
    End Function

    Public Overloads Function Equals(ByVal other As AnalyticsDoc) As Boolean Implements System.IEquatable(Of AnalyticsDoc).Equals
        ' Returns False at the first field that differs and True only when all eight compared
        ' fields match. other must not be Nothing, because the first member access on it would
        ' throw NullReferenceException.
        With other
            If _enableDangerousGoods <> .EnableDangerousGoods Then
                Return False
            End If

            If _enableVehicleSpeedCalculation <> ._enableVehicleSpeedCalculation Then
                Return False
            End If

            ' SequenceEqual compares element by element, so separate arrays holding equal values,
            ' as after Clone, count as equal.
            If Not _speedCalibrationValues.SequenceEqual(._speedCalibrationValues) Then
                Return False
            End If

            If _speedCorrectionValue <> ._speedCorrectionValue Then
                Return False
            End If

            If _enableMMC <> ._enableMMC Then
                Return False
            End If

            ' VB string comparison treats Nothing and an empty string as equal here.
            If _mmcLicenseCode <> ._mmcLicenseCode Then
                Return False
            End If

            If _filterByVehicleDirection <> ._filterByVehicleDirection Then
                Return False
            End If

            If _mmcURL <> ._mmcURL Then
                Return False
            End If


        End With
        Return True
    End Function

    'dangerous goods classification
    Private _enableDangerousGoods As Boolean

    Private _unused1 As Boolean

    'Determines if the vehicle speed shall be calculated.
    Private _enableVehicleSpeedCalculation As Boolean

    'Array of internal values for the inner algorithms. They are calculated and stored by the algorithm itself,
    'not by the end users.
    Private _speedCalibrationValues(ISPEED_CALIBRATION_PARAMS - 1) As Double
    Private _speedCorrectionValue As Double = 1.0

    Private _enableMMC As Boolean

    Private _mmcLicenseCode As String
    Private _mmcURL As String

    'Bit mask that reflects the option selected by the user:
    'Use this to implement filters according to the analysed vehicle direction
    Private _filterByVehicleDirection As Integer

    ''' <summary>
    ''' Sets the length of each calibration array when an instance's fields are initialised: 30
    ''' gives indices 0 to 29. Being Shared, it belongs to the type and is not stored with
    ''' serialized instances.
    ''' </summary>
    <NonSerialized()> _
    Public Shared ISPEED_CALIBRATION_PARAMS As Integer = 30


    Public Property EnableDangerousGoods As Boolean
        Get
            Return _enableDangerousGoods
        End Get
        Set(ByVal value As Boolean)
            _enableDangerousGoods = value
        End Set
    End Property

    Public Property EnableVehicleSpeedCalculation() As Boolean
        Get
            Return _enableVehicleSpeedCalculation
        End Get
        Set(ByVal Value As Boolean)
            _enableVehicleSpeedCalculation = Value
        End Set
    End Property

    Public Property SpeedCalibrationValues() As Double()
        Get
            ' Hands out the internal array itself, so callers who write to its elements change
            ' this document directly.
            Return _speedCalibrationValues
        End Get
        Set(ByVal Value As Double())
            ' Nothing is ignored. Only the first Math.Min(input length, array length) elements are
            ' copied: a 10-element input overwrites indices 0 to 9 and keeps the rest, and a
            ' 40-element input fills all 30 and drops its last 10.
            If Value IsNot Nothing Then
                System.Array.Copy(Value, _speedCalibrationValues, Math.Min(Value.Length, _speedCalibrationValues.Length))
            End If
        End Set
    End Property

    Public Property SpeedCorrectionValue() As Double
        Get
            Return _speedCorrectionValue
        End Get
        Set(ByVal Value As Double)
            _speedCorrectionValue = Value
        End Set
    End Property

    Public Property FilterByVehicleDirection() As Integer
        Get
            Return _filterByVehicleDirection
        End Get
        Set(ByVal Value As Integer)
            ' Stores the raw mask without checking it. Build values with EncodeVehicleDirection
            ' and read them back with DecodeVehicleDirection.
            _filterByVehicleDirection = Value
        End Set
    End Property
    ''' <summary>
    ''' Bit 2 (value 4) means moving away, bit 1 (value 2) approaching and bit 0 (value 1) unknown.
    ''' Because the bits are distinct, the sum equals a bitwise Or: (True, False, True) gives 4 + 0
    ''' + 1 = 5.
    ''' </summary>
    Public Shared Function EncodeVehicleDirection(ByVal b_moving_away As Boolean,
                                           ByVal b_approaching As Boolean,
                                           ByVal b_unknown As Boolean) As Integer

        Dim i_ret As Integer = 0
        Dim i_moving_away As Integer = 0
        Dim i_approaching As Integer = 0
        Dim i_unknown As Integer = 0

        If b_moving_away Then
            i_moving_away = 1 << 2
        End If
        If b_approaching Then
            i_approaching = 1 << 1
        End If
        If b_unknown Then
            i_unknown = 1 << 0
        End If
        i_ret = i_moving_away + i_approaching + i_unknown
        Return i_ret
    End Function


    ''' <summary>
    ''' Reverses EncodeVehicleDirection: each flag is True when its bit is set, and higher bits are
    ''' ignored. For example, 5 gives moving away True, approaching False and unknown True, while 0
    ''' gives all False.
    ''' </summary>
    Public Shared Sub DecodeVehicleDirection(ByVal filter_code As Integer,
                                             ByRef b_moving_away As Boolean,
                                             ByRef b_approaching As Boolean,
                                             ByRef b_unknown As Boolean)
        b_moving_away = (filter_code And (1 << 2)) > 0
        b_approaching = (filter_code And (1 << 1)) > 0
        b_unknown = (filter_code And (1 << 0)) > 0
    End Sub
End Class
