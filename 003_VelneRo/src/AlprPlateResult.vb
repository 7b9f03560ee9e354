Public Class AlprPlateResult
    Implements ICloneable

    Enum TypeVehicleDirection
        UNKNOWN = 0
        GETTING_CLOSER = 1
        GETTING_FARTHER = 2
    End Enum

    'When a message with plate data arrives,
    'the Decode(..) method is called to deserialize it
    Public Sub New()
    End Sub

    Public Sub New(ByVal plate_info As AlprPlateResult)
        CopyToMe(plate_info)
    End Sub

    ''' <summary>
    ''' Makes a copy
    ''' </summary>
    ''' <returns></returns>
    Public Function Clone() As [Object] Implements ICloneable.Clone
        Return New AlprPlateResult(Me)
    End Function

    ''' <summary>
    ''' Gets the ID (type of ALPR) that generated this response
    ''' </summary>
    ''' <value>Id</value>
    Public ReadOnly Property AlprId() As Integer
        Get
            Return _alpr_id
        End Get
    End Property

    ''' <summary>
    ''' Get the timestamps of plate Id/OCR recognition
    ''' </summary>
    ' ReSharper disable once WrongPropertyKeywordCasing
    Public ReadOnly Property TimeStamp() As Long
        Get
            Return _timeStamp
        End Get
    End Property

    ''' <summary>
    ''' Gets the time spent on recognizing this plate (OCR)
    ''' </summary>
    Public ReadOnly Property ProcessingTimeOCR() As Double
        Get
            Return _procTimeOCR
        End Get
    End Property

    ''' <summary>
    ''' Gets the average character/digit height of the license plate
    ''' </summary>
    Public ReadOnly Property AvgDigitsHeight() As Double
        Get
            Return _avgDigitHeight
        End Get
    End Property

    ''' <summary>
    ''' Gets the position (bounding box) of the plate in the environment image
    ''' </summary>
    Public ReadOnly Property PlatePosition() As Integer()
        Get
            Return _platePosition
        End Get
    End Property

    ''' <summary>
    ''' Gets the global confidence of the entire plate (unsigned char[0..100])
    ''' </summary>
    Public ReadOnly Property GlobalConfidence() As Double
        Get
            Return _confidence
        End Get
    End Property

    'Gets the recognized plate number
    Public ReadOnly Property PlateNumber() As String
        Get
            Return _plateNumber
        End Get
    End Property

    ''' <summary>
    ''' Gets the number of characters detected from the license plate
    ''' </summary>
    ''' <value>Number of characters</value>
    Public ReadOnly Property NumCharacters() As Integer
        Get
            Return _numChars
        End Get
    End Property

    ''' <summary>
    ''' Get the number of possible multiple completions (usually 1)
    ''' </summary>
    ''' <value>Number of</value>
    Public ReadOnly Property MultiplateRate() As Integer
        Get
            Return _multiplateRate
        End Get
    End Property

    ''' <summary>
    ''' Get the confidence of the n-th character (0--> first, 1--> 2nd, ...)
    ''' Valid values are [0..100]
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns>Confidence</returns>
    Public Function GetCharacterConfidence(ByVal index As Integer) As Single
        If index >= _numChars OrElse index >= _perCharConfidence.Length Then
            Return -1.0F
        End If

        Return _perCharConfidence(index)
    End Function

    'Gets the time when the plate_number/global_confidence was performed
    'The plate_number was recognized looking at the image_ocr_jpg (image took at time image_ocr_timestamp)
    Public ReadOnly Property ImageOcrTimeStamp() As Long
        Get
            Return _imageOcrTimeStamp
        End Get
    End Property

    'Gets the jpeg image (grey scale) used to detect the global number
    'with the alpha-numeric characters [buffer may be NULL if image_ocr_len=0]
    Public ReadOnly Property ImageOcrJpeg() As Byte()
        Get
            Return _imageOcrJpeg
        End Get
    End Property

    'Gets the time when the larger picture (environment) containing the plate
    'has been caught
    Public ReadOnly Property ImageEnvironmentTimeStamp() As Long
        Get
            Return _imageEnvironmentTimeStamp
        End Get
    End Property

    'Gets the larger image (color scale) with wider environment
    'Usually it is jpg (take look at the image_magic value)
    'but this treatment is delegated to you: the software does not know how to get the
    'jpg secret signature 
    Public ReadOnly Property ImageEnvironmentJpg() As Byte()
        Get
            Return _imageEnvironmentJpeg
        End Get
    End Property


    Public ReadOnly Property PlateCountry() As String
        Get
            Return _countrySource
        End Get
    End Property

    Public ReadOnly Property VehicleDirection() As TypeVehicleDirection
        Get
            Return _vehicleDirection
        End Get
    End Property

    Public ReadOnly Property VehicleSpeed() As Double
        Get
            Return _vehicleSpeed
        End Get
    End Property

    Public ReadOnly Property Signaled() As Boolean
        Get
            Return _signaled
        End Get
    End Property

    'Get the region ID currently used by software for pre-selection ROI
    Public ReadOnly Property RoiId() As Integer
        Get
            Return _roi_id
        End Get
    End Property

    'Get the constant describing how to interpret data sent
    Public ReadOnly Property GetMessageType() As Integer
        Get
            Return _msgType
        End Get
    End Property

    'Says if this vehicle is on the black list
    Public ReadOnly Property IsInBlacklist() As Boolean
        Get
            Return _objReservedData.GetReservedHotList(ReservedHotList.TypeHotList.RESERVED_BLACK_LIST) IsNot Nothing
        End Get
    End Property

    'Get the message if this vehicle is on a black list
    Public ReadOnly Property BlacklistMessage() As String
        Get
            If IsInBlacklist Then
                Return _objReservedData.GetReservedHotList(ReservedHotList.TypeHotList.RESERVED_BLACK_LIST).
                     GetMessage
                ' ReSharper disable once RedundantIfElseBlock
            Else
                Return ""
            End If
        End Get
    End Property

    'Says if this vehicle is on the whitelist
    Public ReadOnly Property IsInWhitelist() As Boolean
        Get
            Return _objReservedData.GetReservedHotList(ReservedHotList.TypeHotList.RESERVED_WHITE_LIST) IsNot Nothing
        End Get
    End Property

    'Get the message if this vehicle is on a white list
    Public ReadOnly Property WhitelistMessage() As String
        Get
            If IsInWhitelist Then
                Return _objReservedData.GetReservedHotList(ReservedHotList.TypeHotList.RESERVED_WHITE_LIST).
                     GetMessage
                ' ReSharper disable once RedundantIfElseBlock
            Else
                Return ""
            End If
        End Get
    End Property

    'Get the country region for this scan/plate
    Public ReadOnly Property GetCountryRegion() As String
        Get
            Dim obj As ReservedString = _objReservedData.GetStringCode(ReservedString.TypeStringCode.
                      RESERVED_COUNTRY_REGION)
            If obj IsNot Nothing Then
                Return obj.GetValue
            End If

            Return ""
        End Get
    End Property

    'Get the plate category
    Public ReadOnly Property GetPlateCategory() As String
        Get
            Dim obj As ReservedString = _objReservedData.GetStringCode(ReservedString.TypeStringCode.
                      RESERVED_PLATE_CATEGORY)
            If obj IsNot Nothing Then
                Return obj.GetValue
            End If

            Return ""
        End Get
    End Property

    'Input: must be an alpr buffer serialized by the special zalvinor method
    'ZalvinorAlpr plate recognition services as server sends to clients
    Public Function Decode(ByVal msg_alpr_raw() As Byte, ByVal msg_len As Integer) As Boolean
        Dim start_buf As Integer = -1
        Dim alpr As AlprTypesParser = New AlprTypesParser()

        _msgType = 0

        If msg_alpr_raw Is Nothing OrElse msg_len < 12 OrElse msg_len > msg_alpr_raw.Length Then
            Return False
        End If

        'Check begin/end headers
        If alpr.ExtractInt32(msg_alpr_raw, 0) <> MSG_BEGIN_HEADER Then
            Return False
        End If

        If alpr.ExtractInt32(msg_alpr_raw, msg_len - 4) <> MSG_END_HEADER Then
            Return False
        End If

        'Check message type
        If alpr.ExtractInt32(msg_alpr_raw, 4) <> MSGOUT_PLATE_RESULT Then
            Return False
        End If

        _msgType = MSGOUT_PLATE_RESULT

        'I know where to begin to get data
        start_buf = 8

        'Now I can start to extract the senior/plate columns
        _alpr_id = alpr.ExtractInt32(msg_alpr_raw, start_buf)
        _timeStamp = alpr.ExtractInt64(msg_alpr_raw, start_buf)
        _plateNumber = alpr.ExtractString(msg_alpr_raw, start_buf)
        _countrySource = alpr.ExtractString(msg_alpr_raw, start_buf)
        _roi_id = alpr.ExtractInt32(msg_alpr_raw, start_buf)
        _confidence = alpr.ExtractDouble(msg_alpr_raw, start_buf)
        _avgDigitHeight = alpr.ExtractDouble(msg_alpr_raw, start_buf)

        _numChars = _plateNumber.Length
        ' ReSharper disable once ForCanBeConvertedToForeach
        For i As Integer = 0 To _numChars - 1
            Dim char_confidence As Single = alpr.ExtractSingle(msg_alpr_raw, start_buf)
            If i < _perCharConfidence.Length Then
                _perCharConfidence(i) = char_confidence
            End If
        Next

        _procTimeOCR = alpr.ExtractDouble(msg_alpr_raw, start_buf)

        For i As Integer = 0 To 3
            _platePosition(i) = alpr.ExtractInt32(msg_alpr_raw, start_buf)
        Next

        _imageOcrTimeStamp = alpr.ExtractInt64(msg_alpr_raw, start_buf)

        Dim size_image_ocr_jpg As Integer = alpr.ExtractInt32(msg_alpr_raw, start_buf)
        If size_image_ocr_jpg < 0 OrElse size_image_ocr_jpg > msg_len - start_buf Then
            Return False
        End If
        If size_image_ocr_jpg <> 0 Then
            _imageOcrJpeg = New [Byte](size_image_ocr_jpg - 1) {}
            Array.Copy(msg_alpr_raw, start_buf, _imageOcrJpeg, 0, size_image_ocr_jpg)
            start_buf += size_image_ocr_jpg
        Else
            _imageOcrJpeg = Nothing
        End If

        Dim unused_variables As Integer = alpr.ExtractInt32(msg_alpr_raw, start_buf)
        If unused_variables < 0 OrElse unused_variables > msg_len - start_buf Then
            Return False
        End If
        start_buf += unused_variables

        _imageEnvironmentTimeStamp = alpr.ExtractInt64(msg_alpr_raw, start_buf)

        size_image_ocr_jpg = alpr.ExtractInt32(msg_alpr_raw, start_buf)
        If size_image_ocr_jpg < 0 OrElse size_image_ocr_jpg > msg_len - start_buf Then
            Return False
        End If
        If size_image_ocr_jpg <> 0 Then
            _imageEnvironmentJpeg = New [Byte](size_image_ocr_jpg - 1) {}
            Array.Copy(msg_alpr_raw, start_buf, _imageEnvironmentJpeg, 0, size_image_ocr_jpg)
            start_buf += size_image_ocr_jpg
        Else
            _imageEnvironmentJpeg = Nothing
        End If

        unused_variables = alpr.ExtractInt32(msg_alpr_raw, start_buf)
        If unused_variables < 0 OrElse unused_variables > msg_len - start_buf Then
            Return False
        End If
        start_buf += unused_variables

        _vehicleDirection = CType(alpr.ExtractInt32(msg_alpr_raw, start_buf), TypeVehicleDirection)
        _multiplateRate = alpr.ExtractInt32(msg_alpr_raw, start_buf)

        _signaled = False
        If alpr.ExtractInt32(msg_alpr_raw, start_buf) = 1 Then
            _signaled = True
        End If

        'If the remaining data is not enough to identify a reserved data
        'we exit, this is a regularl message (actually, "old style msg")
        If alpr.ExtractInt32(msg_alpr_raw, start_buf) = AlprPlateReservedData.MSG_BEGIN_RESERVED_DATA Then
            _objReservedData.Decode(msg_alpr_raw, start_buf)

            'We preempt this value and we set alpr_plate_number with the recognized
            'wide character string
            If _objReservedData.GetReservedPlateNumberWideString() IsNot Nothing Then
                _plateNumber = _objReservedData.GetReservedPlateNumberWideString().GetPlateNumber
            End If

            If _objReservedData.GetSpeed() IsNot Nothing Then
                _vehicleSpeed = _objReservedData.GetSpeed().GetValue
            End If
        End If

        Return True
    End Function

    'Makes a copy of me
    Private Sub CopyToMe(ByVal src_plate As AlprPlateResult)
        Dim num_chars As Integer = 0

        _imageOcrTimeStamp = src_plate._imageOcrTimeStamp
        If src_plate._imageOcrJpeg IsNot Nothing Then
            _imageOcrJpeg = New [Byte](src_plate._imageOcrJpeg.Length - 1) {}
            Array.Copy(src_plate._imageOcrJpeg, _imageOcrJpeg, src_plate._imageOcrJpeg.Length)
        End If

        _imageEnvironmentTimeStamp = src_plate._imageEnvironmentTimeStamp
        If src_plate._imageEnvironmentJpeg IsNot Nothing Then
            _imageEnvironmentJpeg = New [Byte](src_plate._imageEnvironmentJpeg.Length - 1) {}
            Array.Copy(src_plate._imageEnvironmentJpeg, _imageEnvironmentJpeg, src_plate._imageEnvironmentJpeg.Length)
        End If

        _alpr_id = src_plate._alpr_id
        _timeStamp = src_plate._timeStamp
        _plateNumber = src_plate._plateNumber
        _confidence = src_plate._confidence
        _avgDigitHeight = src_plate._avgDigitHeight
        _numChars = src_plate._numChars
        _multiplateRate = src_plate._multiplateRate
        _countrySource = src_plate._countrySource
        _procTimeOCR = src_plate.ProcessingTimeOCR
        _vehicleDirection = src_plate._vehicleDirection
        _vehicleSpeed = src_plate._vehicleSpeed
        _signaled = src_plate._signaled
        _roi_id = src_plate._roi_id

        Array.Copy((DirectCast(src_plate._platePosition, [Array])), (DirectCast(_platePosition, [Array])),
            src_plate.
                _platePosition.Length)

        num_chars = Math.Min(MAX_PLATE_CHARS, src_plate._perCharConfidence.Length)
        Array.Copy((DirectCast(src_plate._perCharConfidence, [Array])), (DirectCast(_perCharConfidence, [Array])),
            num_chars
            )

        _objReservedData = CType(src_plate._objReservedData.Clone(), AlprPlateReservedData)
    End Sub

    'Variables/constants we use to speed-up (extract columns from the block with only one acces to extend the string)
    Private Shared MAX_PLATE_CHARS As Integer = 16

    Private Shared MSG_BEGIN_HEADER As Integer = &HCAFEBABE
    Private Shared MSG_END_HEADER As Integer = 1123581321
    Private Shared MSGOUT_PLATE_RESULT As Integer = &HBABE10

    'This class contains the data that ZALVINOR sends
    Private _msgType As Integer = 0

    'ID (int type) of the software which generated this result
    Private _alpr_id As Integer = 0

    'The global recognition confidence (sum of the char_confidence array/regulated)
    Private _confidence As Double = 0.0

    'Average digits height
    Private _avgDigitHeight As Double = 0.0

    'Array containing the drawn characters (grey areas level) where each index-element
    'is the confidence for a given drawn character
    Private _perCharConfidence As Single() = New Single(MAX_PLATE_CHARS) {}

    'Time spent to recognize these data
    Private _procTimeOCR As Double = 0.0

    'Array containing the bounding box position {left, top, right, bottom}
    Private _platePosition As Integer() = New Integer(4) {}

    Private _timeStamp As Long

    Private _countrySource As String = ""

    'Vehicle direction
    Private _vehicleDirection As TypeVehicleDirection = TypeVehicleDirection.UNKNOWN

    'Plate information
    Private _plateNumber As String = ""

    Private _numChars As Integer = 0
    Private _multiplateRate As Integer = 0

    'Images: OCR where recognition has been recognized
    Private _imageOcrJpeg As Byte() = Nothing

    Private _imageOcrTimeStamp As Long = 0

    'Images: environmen where this plate (vehicle) belongs to
    Private _imageEnvironmentJpeg As Byte() = Nothing

    Private _imageEnvironmentTimeStamp As Long = 0

    'Vehicle speed
    Private _vehicleSpeed As Double = 0.0

    'Activated from an external module (e.g. a pushbutton)
    Private _signaled As Boolean = False

    'ID of the ROI used
    Private _roi_id As Integer = 0

    'Manage reserved private data
    Private _objReservedData As AlprPlateReservedData = New AlprPlateReservedData()
End Class
