' Records that make up the reserved section of a plate result: hot-list entries, GPS position,
' speed, tagged strings and a wide-character plate number. Each class reads its record with parse,
' which moves a ByRef position through the shared raw buffer, so consecutive parse calls read
' consecutive records and must start at a record boundary. Fields are private, exposed through
' read-only Get properties, and Clone goes through a copy constructor that calls CopyToMe. Each
' parse makes a fresh AlprTypesParser, so no parser state carries over between records.
Imports System.Text

''' <summary>
''' Hot-list entry: which list matched and the text attached to it.
''' </summary>
Friend Class ReservedHotList
    Implements ICloneable
    Public Enum TypeHotList
        RESERVED_WHITE_LIST = 1
        RESERVED_BLACK_LIST = 2
    End Enum

    Private _typeList As TypeHotList = TypeHotList.RESERVED_WHITE_LIST
    Private _message As String = ""

    Public Sub New(ByVal typeList As TypeHotList)
        _typeList = typeList
    End Sub

    Public Sub New(ByVal data As ReservedHotList)
        CopyToMe(data)
    End Sub

    Public Overloads Function Clone() As Object Implements ICloneable.Clone
        Return New ReservedHotList(Me)
    End Function

    Public ReadOnly Property GetListType As TypeHotList
        Get
            Return _typeList
        End Get
    End Property

    Public ReadOnly Property GetMessage As String
        Get
            Return _message
        End Get
    End Property

    ''' <summary>
    ''' Reads an Int32 list type and then a string. The type is cast without checking, so values
    ''' other than 1 or 2 can appear.
    ''' </summary>
    Public Sub parse(ByVal msg_alpr_raw As Byte(), ByRef pos_pointer As Integer)
        Dim alprTypesParser As New AlprTypesParser()
        _typeList = CType(alprTypesParser.ExtractInt32(msg_alpr_raw, pos_pointer), TypeHotList)
        _message = alprTypesParser.ExtractString(msg_alpr_raw, pos_pointer)
    End Sub

    Private Sub CopyToMe(ByVal obj As ReservedHotList)
        _typeList = obj._typeList
        _message = obj._message
    End Sub
End Class

Friend Class ReservedGps
    Implements ICloneable

    Private _latitude_decimal As Double = 0
    ''' <summary>
    ''' Hemisphere fields default to 1 until parse reads them.
    ''' </summary>
    Private _latitude_hemisphere As Integer = 1
    Private _longitude_decimal As Double = 0
    Private _longitude_hemisphere As Integer = 1

    Public Sub New()
        ' no code required
    End Sub

    Public Sub New(ByVal data As ReservedGps)
        CopyToMe(data)
    End Sub

    Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
        Return New ReservedGps(Me)
    End Function

    Public ReadOnly Property GetLatitudeDec() As Double
        Get
            Return _latitude_decimal
        End Get
    End Property

    Public ReadOnly Property GetLatitudeHemisphere() As Integer
        Get
            Return _latitude_hemisphere
        End Get
    End Property

    Public ReadOnly Property GetLongitudeDec() As Double
        Get
            Return _longitude_decimal
        End Get
    End Property

    Public ReadOnly Property GetLongitudeHemisphere() As Integer
        Get
            Return _longitude_hemisphere
        End Get
    End Property

    ''' <summary>
    ''' Record layout is Double latitude, Int32 hemisphere, Double longitude, Int32 hemisphere;
    ''' changing this order shifts every later read.
    ''' </summary>
    Public Sub parse(ByVal msg_alpr_raw As Byte(), ByRef pos_pointer As Integer)
        Dim alprTypesParser As New AlprTypesParser()
        _latitude_decimal = alprTypesParser.ExtractDouble(msg_alpr_raw, pos_pointer)
        _latitude_hemisphere = alprTypesParser.ExtractInt32(msg_alpr_raw, pos_pointer)
        _longitude_decimal = alprTypesParser.ExtractDouble(msg_alpr_raw, pos_pointer)
        _longitude_hemisphere = alprTypesParser.ExtractInt32(msg_alpr_raw, pos_pointer)
    End Sub

    Private Sub CopyToMe(ByVal obj As ReservedGps)
        _latitude_decimal = obj._latitude_decimal
        _latitude_hemisphere = obj._latitude_hemisphere
        _longitude_decimal = obj._longitude_decimal
        _longitude_hemisphere = obj._longitude_hemisphere
    End Sub
End Class

Friend Class ReservedSpeed
    Implements ICloneable

    Private _speed As Double = 0

    Public Sub New()
        ' no code required
    End Sub

    Public Sub New(ByVal data As ReservedSpeed)
        CopyToMe(data)
    End Sub

    Public Overloads Function Clone() As Object Implements ICloneable.Clone
        Return New ReservedSpeed(Me)
    End Function

    Public ReadOnly Property GetValue() As Double
        Get
            Return _speed
        End Get
    End Property

    ''' <summary>
    ''' The record is a single Double.
    ''' </summary>
    Public Sub parse(ByVal msg_alpr_raw As Byte(), ByRef pos_pointer As Integer)
        Dim alprTypesParser As New AlprTypesParser()
        _speed = alprTypesParser.ExtractDouble(msg_alpr_raw, pos_pointer)
    End Sub

    Private Sub CopyToMe(ByVal obj As ReservedSpeed)
        _speed = obj._speed
    End Sub
End Class

Friend Class ReservedString
    Implements ICloneable

    Public Enum TypeStringCode
        RESERVED_COUNTRY_REGION = 1
        RESERVED_VEHICLE_COLOR = 2
        RESERVED_VEHICLE_MAKE = 3
        RESERVED_VEHICLE_MODEL = 4
        RESERVED_PLATE_CATEGORY = 5
    End Enum

    Private _typeString As TypeStringCode = TypeStringCode.RESERVED_COUNTRY_REGION
    Private _value As String = ""

    Public Sub New()
        ' no code required
    End Sub

    Public Sub New(ByVal data As ReservedString)
        CopyToMe(data)
    End Sub

    Public Overloads Function Clone() As Object Implements ICloneable.Clone
        Return New ReservedString(Me)
    End Function

    Public ReadOnly Property GetStringType As TypeStringCode
        Get
            Return _typeString
        End Get
    End Property

    Public ReadOnly Property GetValue As String
        Get
            Return _value
        End Get
    End Property

    ''' <summary>
    ''' Reads an Int32 code and then a string; the code is cast without a range check, so
    ''' MsgPlate.Decode only picks up codes 1 to 5.
    ''' </summary>
    Public Sub parse(ByVal msg_alpr_raw As Byte(), ByRef pos_pointer As Integer)
        Dim alprTypesParser As New AlprTypesParser()
        _typeString = CType(alprTypesParser.ExtractInt32(msg_alpr_raw, pos_pointer), TypeStringCode)
        _value = alprTypesParser.ExtractString(msg_alpr_raw, pos_pointer)
    End Sub

    Private Sub CopyToMe(ByVal obj As ReservedString)
        _typeString = obj._typeString
        _value = obj._value
    End Sub
End Class

''' <summary>
''' Plate number sent as UTF-16 or UTF-32 bytes, chosen by the ratio of the two header values.
''' </summary>
Friend Class ReservedPlateNumberWideChar
    Implements ICloneable

    Private _plateNumber As String = ""

    Public Sub New()
        ' no code required
    End Sub

    Public Sub New(ByVal data As ReservedPlateNumberWideChar)
        CopyToMe(data)
    End Sub

    Public Overloads Function Clone() As Object Implements ICloneable.Clone
        Return New ReservedPlateNumberWideChar(Me)
    End Function

    Public ReadOnly Property GetPlateNumber As String
        Get
            Return _plateNumber
        End Get
    End Property

    Public Sub parse(ByVal msg_alpr_raw As Byte(), ByRef pos_pointer As Integer)
        Dim alprTypesParser As New AlprTypesParser()
        ' The first header value is used as a divisor and the second as the byte count of the
        ' text.
        Dim _sizeOfChar As Integer = alprTypesParser.ExtractInt32(msg_alpr_raw, pos_pointer)
        Dim _length As Integer = alprTypesParser.ExtractInt32(msg_alpr_raw, pos_pointer)

        ' Rejects a negative length or a text that would run past the end of the buffer before
        ' anything is decoded.
        If (_length < 0 OrElse pos_pointer < 0 OrElse pos_pointer > msg_alpr_raw.Length OrElse _length > msg_alpr_raw.Length - pos_pointer) Then
            Throw New ArgumentOutOfRangeException("msg_alpr_raw")
        End If

        If (_sizeOfChar > 0) Then
            ' A ratio of 2 means UTF-16 and 4 means UTF-32; any other ratio, or a first value of 0
            ' or less, leaves the plate number unchanged.
            Select Case _length \ _sizeOfChar
                Case 2
                    _plateNumber = Encoding.Unicode.GetString(msg_alpr_raw, pos_pointer, _length)
                Case 4
                    _plateNumber = Encoding.UTF32.GetString(msg_alpr_raw, pos_pointer, _length)
            End Select
        End If

        ' The position moves past the text bytes even when they were not decoded, so the next
        ' record stays aligned.
        pos_pointer += _length
    End Sub

    Private Sub CopyToMe(ByVal obj As ReservedPlateNumberWideChar)
        _plateNumber = obj._plateNumber
    End Sub
End Class
