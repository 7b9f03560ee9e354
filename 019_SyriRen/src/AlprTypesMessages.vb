' Message classes that carry a plate recognition result and a plain text message as byte chunks,
' plus a polygon helper for points. MsgPlate and MsgString override MsgBase's Decode, which reads
' fields from a byte buffer by advancing the shared _decodeIndex, and Encode, which puts one byte
' array per field into aPk from begin_index and returns the next free slot. MsgPlate's Encode and
' Decode walk the main fields in the same order: timestamp, plate text, country, ROI, global
' confidence, digit height, per-character confidences, OCR time, position, two images, direction,
' multiplate rate, trigger flag, then the reserved section. PointsList is a List of Point with a
' cached flat coordinate array, screen clamping and a point-in-polygon test.
Imports System.Drawing

Public Class MsgPlate
    Inherits MsgBase
    Private _plate As AlprPlate = Nothing
    ''' <summary>
    ''' Filled only by Decode, and only when the reserved section is present; the hot-list
    ''' properties below read from it, so they report nothing for a message built locally and only
    ''' encoded.
    ''' </summary>
    Private _alprReservedData As New AlprPlateReservedData

    ''' <summary>
    ''' Stores the result of plate.Clone() rather than the caller's reference, so Decode writes into
    ''' that stored object and not into the one passed in; a Nothing plate throws on the Clone call.
    ''' </summary>
    Public Sub New(ByVal instance_id As Integer, ByVal plate As AlprPlate)
        MyBase.New(TypeNetMessage.MSGOUT_PLATE_RESULT)
        Me._alprId = instance_id
        _plate = CType(plate.Clone(), AlprPlate)
    End Sub
    ''' <summary>
    ''' Returns the stored object itself, so changes made by the caller show up in a later Encode.
    ''' </summary>
    Public Function ToAlprPlate() As AlprPlate
        Return _plate
    End Function

    ''' <summary>
    ''' True when the reserved data decoded by Decode held a black-list hot-list entry.
    ''' </summary>
    Public ReadOnly Property IsInBlacklist() As Boolean
        Get
            Return (_alprReservedData.GetReservedHotList(ReservedHotList.TypeHotList.RESERVED_BLACK_LIST) IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Gives the hot-list text when the plate is black-listed, otherwise an empty string, so
    ''' callers need no Nothing check.
    ''' </summary>
    ReadOnly Property BlacklistMessage() As String
        Get
            If IsInBlacklist Then Return _alprReservedData.GetReservedHotList(ReservedHotList.TypeHotList.RESERVED_BLACK_LIST).GetMessage
            Return ""
        End Get
    End Property

    Public ReadOnly Property IsInWhitelist() As Boolean
        Get
            Return (_alprReservedData.GetReservedHotList(ReservedHotList.TypeHotList.RESERVED_WHITE_LIST) IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Same pattern as BlacklistMessage, using the white-list entry.
    ''' </summary>
    ReadOnly Property WhitelistMessage() As String
        Get
            If IsInWhitelist Then Return _alprReservedData.GetReservedHotList(ReservedHotList.TypeHotList.RESERVED_WHITE_LIST).GetMessage
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Reads the message body from the start of the buffer into the stored plate; each Extract call
    ''' moves _decodeIndex past what it read, so the statement order is the wire order.
    ''' </summary>
    Protected Overrides Sub Decode(ByVal data_source As Byte())
        ResetDecodeIndex()
        _plate.AlprId = Me._alprId
        _plate.TimeStamp = _dataParser.ExtractInt64(data_source, _decodeIndex)
        _plate.PlateNumber = _dataParser.ExtractString(data_source, _decodeIndex)
        _plate.PlateCountry = _dataParser.ExtractString(data_source, _decodeIndex)
        _plate.RoiId = _dataParser.ExtractInt32(data_source, _decodeIndex)
        _plate.GlobalConfidence = _dataParser.ExtractDouble(data_source, _decodeIndex)
        _plate.AvgDigitsHeight = _dataParser.ExtractDouble(data_source, _decodeIndex)

        ' The count comes from the narrow plate text read above, e.g. "ABC123" gives 6, so exactly
        ' six Single confidences are read next; a wide-char plate number applied later does not
        ' change this count.
        _plate.NumCharacters = _plate.PlateNumber.Length
        For i As Integer = 0 To _plate.NumCharacters - 1
            Dim conf As Single = _dataParser.ExtractSingle(data_source, _decodeIndex)
            _plate.SetCharacterConfidence(i, conf)
        Next

        _plate.ProcessingTimeOCR = _dataParser.ExtractDouble(data_source, _decodeIndex)

        'Get the Plate Location
        For i As Integer = 0 To 3
            ' Four Int32 values in a row fill PlatePosition(0) to PlatePosition(3).
            _plate.PlatePosition(i) = _dataParser.ExtractInt32(data_source, _decodeIndex)
        Next

        _plate.ImageOcr = ExtractImage(data_source, _decodeIndex)
        _plate.ImageEnvironment = ExtractImage(data_source, _decodeIndex)

        _plate.VehicleDirection = CType(_dataParser.ExtractInt32(data_source, _decodeIndex), TypeVehicleDirection)
        _plate.MultiplateRate = _dataParser.ExtractInt32(data_source, _decodeIndex)

        ' Extracting if exist a trigger input event when the plate is detected.
        _plate.Signaled = False
        ' Only the value 1 marks the plate as triggered; 0 or any other value leaves Signaled
        ' False.
        Dim has_signal As Integer = _dataParser.ExtractInt32(data_source, _decodeIndex)
        If (has_signal = 1) Then
            _plate.Signaled = True
        End If

        ' The reserved section is decoded only when this Int32 equals MSG_BEGIN_RESERVED_DATA;
        ' otherwise region, make, model, colour, category, speed and the hot lists stay as they
        ' were.
        Dim reserved_code As Integer = _dataParser.ExtractInt32(data_source, _decodeIndex)
        If (reserved_code = AlprPlateReservedData.MSG_BEGIN_RESERVED_DATA) Then
            _alprReservedData.Decode(data_source, _decodeIndex)

            'Set Strings
            For reserved_string_code As ReservedString.TypeStringCode = ReservedString.TypeStringCode.RESERVED_COUNTRY_REGION To ReservedString.TypeStringCode.RESERVED_PLATE_CATEGORY
                ' Walks codes 1 to 5 in turn and copies each string that the reserved data
                ' contained; codes that were absent leave the plate property untouched.
                Dim _value As ReservedString = _alprReservedData.GetStringCode(reserved_string_code)
                If (_value IsNot Nothing) Then
                    Dim value_str As String = _value.GetValue
                    Select Case reserved_string_code
                        Case ReservedString.TypeStringCode.RESERVED_COUNTRY_REGION
                            _plate.PlateRegion = value_str
                        Case ReservedString.TypeStringCode.RESERVED_VEHICLE_MODEL
                            _plate.VehicleModel = value_str
                        Case ReservedString.TypeStringCode.RESERVED_VEHICLE_MAKE
                            _plate.VehicleMake = value_str
                        Case ReservedString.TypeStringCode.RESERVED_VEHICLE_COLOR
                            _plate.VehicleColor = value_str
                        ' Within the 1 to 5 range, the only code left here is
                        ' RESERVED_PLATE_CATEGORY.
                        Case Else
                            _plate.PlateCategory = value_str
                    End Select
                End If
            Next


            'Speed
            Dim speed As ReservedSpeed = _alprReservedData.GetSpeed
            ' Speed is applied only when a speed record was decoded, so an earlier value survives
            ' otherwise.
            If (speed IsNot Nothing) Then
                _plate.VehicleSpeed = speed.GetValue
            End If

            'This is wide char
            Dim widePlateNumber As ReservedPlateNumberWideChar = _alprReservedData.GetReservedPlateNumberWideString
            ' When a wide-char record is present it replaces the narrow PlateNumber read at the
            ' start.
            If (widePlateNumber IsNot Nothing) Then
                _plate.PlateNumber = widePlateNumber.GetPlateNumber
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends one tagged string record as four chunks: a fixed Int32 tag, the string code, the
    ''' length and the string. Returns the next free slot, or begin_index unchanged when nothing was
    ''' written.
    ''' </summary>
    Private Function add_reserved_string(ByRef aPk As Byte()(), ByVal begin_index As Integer, ByVal string_code As ReservedString.TypeStringCode, ByVal string_value As String) As Integer
        Try
            ' Nothing or empty strings produce no record at all, so the reader simply never sees
            ' that code.
            If (string_value Is Nothing OrElse string_value.Length <= 0) Then
                Return begin_index
            End If
            Dim index As Integer = begin_index
            aPk(index) = _dataParser.TypeToByteArray(Convert.ToInt32(&H50000003), Nothing)
            index = index + 1
            aPk(index) = _dataParser.TypeToByteArray(Convert.ToInt32(string_code), Nothing)
            index = index + 1
            aPk(index) = _dataParser.TypeToByteArray(Convert.ToInt32(string_value.Length), Nothing)
            index = index + 1
            aPk(index) = _dataParser.TypeToByteArray(string_value, Nothing)
            index = index + 1
            Return index
        Catch ex As Exception
            ' On any failure the index rolls back, so the following writes reuse the slots that
            ' were partly filled here.
            Return begin_index
        End Try
    End Function

    ''' <summary>
    ''' Writes the plate in Decode's field order, one chunk per aPk slot. aPk must have room for
    ''' every chunk, including one per plate character and the image slots. The returned index is
    ''' the first unused slot.
    ''' </summary>
    Protected Overrides Function Encode(ByRef aPk As Byte()(), ByVal begin_index As Integer) As Integer
        Dim index As Integer = begin_index
        aPk(index) = _dataParser.TypeToByteArray(_plate.TimeStamp, Nothing)
        index = index + 1
        ' Strings are sent as an Int32 length chunk followed by a separate text chunk.
        aPk(index) = _dataParser.TypeToByteArray(Convert.ToInt32(_plate.PlateNumber.Length), Nothing)
        index = index + 1
        aPk(index) = _dataParser.TypeToByteArray(_plate.PlateNumber, Nothing)
        index = index + 1
        aPk(index) = _dataParser.TypeToByteArray(Convert.ToInt32(_plate.PlateCountry.Length), Nothing)
        index = index + 1
        aPk(index) = _dataParser.TypeToByteArray(_plate.PlateCountry, Nothing)
        index = index + 1
        aPk(index) = _dataParser.TypeToByteArray(_plate.RoiId, Nothing)
        index = index + 1
        aPk(index) = _dataParser.TypeToByteArray(_plate.GlobalConfidence, Nothing)
        index = index + 1
        aPk(index) = _dataParser.TypeToByteArray(_plate.AvgDigitsHeight, Nothing)
        index = index + 1

        'Send the Plate Characters confidence
        Dim i As Integer
        ' One confidence per character of the current PlateNumber, matching the count Decode
        ' derives from the text length.
        For i = 0 To _plate.PlateNumber.Length - 1
            aPk(index) = _dataParser.TypeToByteArray(_plate.GetCharacterConfidence(i), Nothing)
            index = index + 1
        Next

        aPk(index) = _dataParser.TypeToByteArray(_plate.ProcessingTimeOCR, Nothing)
        index = index + 1

        'Get the Plate Location
        For i = 0 To 3
            aPk(index) = _dataParser.TypeToByteArray(_plate.PlatePosition(i), Nothing)
            index = index + 1
        Next

        ' The index advance of 5 assumes EncodeImage fills exactly five slots; if it wrote a
        ' different number, later fields would overlap or leave gaps.
        EncodeImage(_plate.ImageOcr, aPk, index)
        index = index + 5

        EncodeImage(_plate.ImageEnvironment, aPk, index)
        index = index + 5

        aPk(index) = _dataParser.TypeToByteArray(CInt(_plate.VehicleDirection), Nothing)
        index = index + 1
        aPk(index) = _dataParser.TypeToByteArray(_plate.MultiplateRate, Nothing)
        index = index + 1

        ' Mirrors Decode, which treats only 1 as signaled.
        Dim trigger_has_signaled As Integer = 0
        If (_plate.Signaled = True) Then
            trigger_has_signaled = 1
        End If

        aPk(index) = _dataParser.TypeToByteArray(trigger_has_signaled, Nothing)
        index = index + 1

        ' Always opens the reserved section, so a decoder reading this message always takes the
        ' reserved branch.
        aPk(index) = _dataParser.TypeToByteArray(Convert.ToInt32(AlprPlateReservedData.MSG_BEGIN_RESERVED_DATA), Nothing)
        index = index + 1


        ' Each call moves index only when a record was written, so empty properties leave no slot
        ' behind.
        index = add_reserved_string(aPk, index, ReservedString.TypeStringCode.RESERVED_COUNTRY_REGION, _plate.PlateRegion)
        index = add_reserved_string(aPk, index, ReservedString.TypeStringCode.RESERVED_PLATE_CATEGORY, _plate.PlateCategory)
        index = add_reserved_string(aPk, index, ReservedString.TypeStringCode.RESERVED_VEHICLE_MAKE, _plate.VehicleMake)
        index = add_reserved_string(aPk, index, ReservedString.TypeStringCode.RESERVED_VEHICLE_MODEL, _plate.VehicleModel)
        index = add_reserved_string(aPk, index, ReservedString.TypeStringCode.RESERVED_VEHICLE_COLOR, _plate.VehicleColor)

        'Send the Speed
        aPk(index) = _dataParser.TypeToByteArray(Convert.ToInt32(&H50000005), Nothing)
        index = index + 1

        ' Speed is sent on every message, even when it is zero.
        aPk(index) = _dataParser.TypeToByteArray(Convert.ToDouble(_plate.VehicleSpeed), Nothing)
        index = index + 1

        'Send the Plate WideChar
        aPk(index) = _dataParser.TypeToByteArray(Convert.ToInt32(&H50000001), Nothing)
        index = index + 1
        ' Two Int32 values precede the UTF-16 text: the character count, then twice that count.
        ' ReservedPlateNumberWideChar.parse reads them in that order; for "ABC" it gets 3 and 6,
        ' computes 6 \ 3 = 2 and decodes the six bytes as UTF-16.
        aPk(index) = _dataParser.TypeToByteArray(Convert.ToInt32(_plate.PlateNumber.Length), Nothing)
        index = index + 1
        aPk(index) = _dataParser.TypeToByteArray(Convert.ToInt32(2 * _plate.PlateNumber.Length), Nothing)
        index = index + 1
        aPk(index) = _dataParser.TypeToByteArray(_plate.PlateNumber, System.Text.Encoding.Unicode)
        index = index + 1

        Return index
    End Function
End Class

''' <summary>
''' Message whose body is a single text value; the message code given to the constructor decides
''' what kind of message it is.
''' </summary>
Public Class MsgString
    Inherits MsgBase
    Private _msg As String = ""

    Public Sub New(ByVal code As TypeNetMessage)
        MyBase.New(code)
    End Sub

    Public Sub New(ByVal code As TypeNetMessage, ByVal info_msg As String)
        MyBase.New(code)
        _msg = info_msg
    End Sub

    Public Property InfoMessage() As String
        Get
            Return _msg
        End Get
        Set(ByVal value As String)
            _msg = value
        End Set
    End Property

    Protected Overrides Sub Decode(ByVal data_source As Byte())
        ResetDecodeIndex()
        _msg = _dataParser.ExtractString(data_source, _decodeIndex)
    End Sub

    ''' <summary>
    ''' Uses exactly two slots, the length and then the text, so the next free slot is begin_index +
    ''' 2.
    ''' </summary>
    Protected Overrides Function Encode(ByRef aPk As Byte()(), ByVal begin_index As Integer) As Integer
        aPk(begin_index) = _dataParser.TypeToByteArray(Convert.ToInt32(_msg.Length), Nothing)
        aPk(begin_index + 1) = _dataParser.TypeToByteArray(_msg, Nothing)
        Return begin_index + 2
    End Function
End Class

''' <summary>
''' Ordered polygon vertices with an Id, which starts at 1 and is copied by Clone.
''' </summary>
Public Class PointsList
    Inherits System.Collections.Generic.List(Of Point)
    Implements System.ICloneable

    ''' <summary>
    ''' Cache for GetArray; it stays Nothing until the first GetArray call.
    ''' </summary>
    Private _pointsArray As Integer() = Nothing
    Private _id As Integer = 1

    ''' <summary>
    ''' Copies the points and the Id but not the cached array, so the clone builds its own array on
    ''' demand.
    ''' </summary>
    Public Overloads Function Clone() As Object Implements ICloneable.Clone
        Dim clone_obj As New PointsList()

        For Each item As Point In Me
            clone_obj.Add(item)
        Next

        clone_obj._id = _id
        Return clone_obj
    End Function

    ''' <summary>
    ''' Builds the flat array once on the first call and keeps it. Points added or changed
    ''' afterwards are not reflected, so call this only after the list is complete.
    ''' </summary>
    Public Function GetArray() As Integer()

        If _pointsArray Is Nothing Then
            ' Two entries per point, X then Y: (1,2),(3,4) gives {1,2,3,4}, and an empty list
            ' gives an empty array.
            _pointsArray = New Integer(2 * Count - 1) {}
            Dim i As Integer
            For i = 0 To Count - 1
                _pointsArray((2 * i)) = Me(i).X
                _pointsArray((2 * i) + 1) = Me(i).Y
            Next
        End If

        Return _pointsArray
    End Function

    Public Sub AddPoint(ByVal x As Integer, ByVal y As Integer)
        Add(New Point(x, y))
    End Sub

    ''' <summary>
    ''' Shifts every point by -1 on both axes, then clamps it into 0..width-1 and 0..height-1. With
    ''' width 640, (641,0) becomes (640,-1) and then (639,0).
    ''' </summary>
    Public Sub NormalizeToScreen(ByVal img_width As Integer, ByVal img_height As Integer)
        For i As Integer = 0 To Count - 1
            Dim item As Point = Me(i)
            item.X = item.X - 1
            item.Y = item.Y - 1
            If (item.X < 0) Then item.X = 0
            If (item.Y < 0) Then item.Y = 0
            If (item.X >= img_width) Then item.X = img_width - 1
            If (item.Y >= img_height) Then item.Y = img_height - 1
            ' Point is a structure, so the edited copy must be stored back or the list keeps the
            ' old value.
            Me(i) = item
        Next
    End Sub

    ''' <summary>
    ''' Even-odd ray-casting test. A point exactly on a vertex counts as inside; otherwise each edge
    ''' crossed by a ray going right from (x,y) flips the result. An empty list returns False.
    ''' </summary>
    Public Function TestPointInside(ByVal x As Integer, ByVal y As Integer) As Boolean
        For i As Integer = 0 To Count - 1
            If (Me(i).X = x And Me(i).Y = y) Then
                Return True
            End If
        Next

        Dim c As Boolean = False
        ' j starts at the last vertex, so the first edge checked is the closing edge from the last
        ' point back to the first.
        Dim j As Integer = Count - 1
        For i As Integer = 0 To Count - 1
            Dim _points_i As Point = Me(i)
            If (i > 0) Then j = i - 1

            Dim _points_j As Point = Me(j)
            ' The edge from j to i is counted when y lies in its half-open Y span and x is left of
            ' the crossing point. Square (0,0),(10,0),(10,10),(0,10) with (5,5): only edge
            ' (10,0)-(10,10) crosses at x=10, so the result is True. VB's And does not
            ' short-circuit, so the division also runs for horizontal edges; '/' gives a Double
            ' there, so a zero divisor yields Infinity or NaN instead of an exception, and the
            ' false Y test still skips the flip.
            If ((((_points_i.Y <= y) And (y < _points_j.Y)) Or ((_points_j.Y <= y) And (y < _points_i.Y))) And (x < CDbl(((_points_j.X - _points_i.X) * (y - _points_i.Y)) / (_points_j.Y - _points_i.Y)) + _points_i.X)) Then
                c = Not c
            End If
        Next
        Return c
    End Function

    Public Property Id() As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            _id = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub
End Class
