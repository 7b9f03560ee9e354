' Defines the binary framing that every network message shares, and the factory that maps a type
' tag to a message class. Encode lays a message out as byte slices: slot 0 a start marker, slot 1
' the type, slot 2 the id, slots from 3 the subclass payload, and slot 199 an end marker.
' ConvertMessageToBytesArray then joins the non-empty slots in order. Decode reverses this: it
' reads the type at offset 4, checks both markers, reads the id at offset 8 and lets the subclass
' read from offset 12.
Imports BeldeNix

Public MustInherit Class MsgBase
    ''' <summary>
    ''' pk gets MAX_TAGS + 1 slots, but only slots 0 to 199 are joined and slot 199 holds the end
    ''' marker, so a payload must fit in slots 3 to 198.
    ''' </summary>
    Private Const MAX_TAGS = 200
    Protected Const INDEX_DECODE_START = 12
    Protected _tagMsgType As TypeNetMessage
    Protected Shared _dataParser As AlprTypesParser = New AlprTypesParser()
    Protected _alprId As Integer
    Protected _decodeIndex As Integer = 0

    Public Property AlprId As Integer
        Set(value As Integer)
            _alprId = value
        End Set
        Get
            Return _alprId
        End Get
    End Property

    Public ReadOnly Property GetMessageType As TypeNetMessage
        Get
            Return _tagMsgType
        End Get
    End Property


    ''' <summary>
    ''' Compares the four bytes just before eom_position with the end marker. A header-only message
    ''' is 16 bytes, so eom_position 16 checks bytes 12 to 15; arrays of 4 bytes or fewer give
    ''' False.
    ''' </summary>
    Public Shared Function EndsWithTailHeader(data() As Byte, eom_position As Integer) As Boolean
        If (data Is Nothing) Then
            Return False
        End If
        If (data.Length <= 4) Then
            Return False
        End If
        Return Convert.ToInt32(_dataParser.BytesConverter(data, "System.Int32", eom_position - 4)) = 1123581321
    End Function

    Public Shared Function Encode(ByVal obj_source As MsgBase) As Byte()
        Dim pk(MAX_TAGS)() As Byte
        Dim i As Integer
        For i = 0 To MAX_TAGS
            pk(i) = Nothing
        Next

        If (obj_source Is Nothing) Then
            Throw New Exception("Encode(): obj_source = nothing")
        End If
        ' Header fields land at offsets 0, 4 and 8, where Decode reads them.
        pk(0) = _dataParser.TypeToByteArray(Convert.ToInt32(-889275714))
        pk(1) = _dataParser.TypeToByteArray(Convert.ToInt32(obj_source._tagMsgType))
        pk(2) = _dataParser.TypeToByteArray(Convert.ToInt32(obj_source._alprId))

        ' Must list the same type-to-class pairs as CreateMessageInstance; if obj_source's class
        ' doesn't match its tag, CType throws InvalidCastException. The index the subclass returns
        ' is not used here.
        Select Case obj_source._tagMsgType
            Case TypeNetMessage.MSGIN_PAUSE_ENGINE,
                 TypeNetMessage.MSGIN_STOP_ENGINE,
                TypeNetMessage.MSGOUT_EXITING_ENGINE,
                TypeNetMessage.MSGOUT_PLATE_NOT_FOUND, TypeNetMessage.MSGIN_RESUME_ENGINE, TypeNetMessage.MSGIN_SIGNAL,
                TypeNetMessage.MSGIN_RUNNER_STATUS,
                TypeNetMessage.MSG_GENERIC
                CType(obj_source, MsgCode).Encode(pk, 3)
            Case TypeNetMessage.MSGOUT_ERROR, TypeNetMessage.MSGOUT_MESSAGE,
                 TypeNetMessage.MSGIN_GET_VIDEO_ALPR_FPS, TypeNetMessage.MSGIN_GET_VIDEO_ENV_FPS
                CType(obj_source, MsgString).Encode(pk, 3)
            Case TypeNetMessage.MSGOUT_REQ_FRAME
                CType(obj_source, MsgFrame).Encode(pk, 3)
            Case TypeNetMessage.MSGOUT_PLATE_RESULT
                CType(obj_source, MsgPlate).Encode(pk, 3)
            Case TypeNetMessage.MSGIN_REQ_FRAME
                CType(obj_source, MsgGetFrame).Encode(pk, 3)
            Case Else
                Throw New Exception("Cannot encode. Message type not recognized")
        End Select

        ' Written after the payload so it always comes last; Decode looks for it at msg_len - 4.
        pk(199) = _dataParser.TypeToByteArray(Convert.ToInt32(1123581321))

        Dim res As Byte() = obj_source.ConvertMessageToBytesArray(pk)
        If (res Is Nothing) Then
            Throw New Exception("Internal error at ConvertMessageToBytesArray()")
        End If
        Return res
    End Function
    ''' <summary>
    ''' Never throws: any failure, including one inside a subclass Decode, comes back as a
    ''' MSGOUT_ERROR MsgString holding the reason, which by type alone looks like a received
    ''' MSGOUT_ERROR.
    ''' </summary>
    Public Shared Function Decode(data_source() As Byte, msg_len As Integer) As MsgBase
        Try
            If (data_source Is Nothing) Then
                Throw New Exception("Decode(): data_source = nothing")
            End If
            If (data_source.Length < INDEX_DECODE_START + 1) Then
                Throw New Exception("Bad message format received from ZalvinorALPR. Chunky data")
            End If
            ' The type is read before the markers are checked, so an unknown type is reported even
            ' when the markers are also wrong.
            Dim tag_message As TypeNetMessage = Convert.ToInt32(_dataParser.BytesConverter(data_source, "System.Int32", 4))
            Dim msg_obj As MsgBase = CreateMessageInstance(tag_message)
            If (msg_obj Is Nothing) Then
                Throw New Exception("Bad message format received from ZalvinorALPR Runner. Invalid 'message type': " & tag_message.ToString())
            End If

            If (_dataParser.ExtractInt32(data_source, 0) <> -889275714) Then
                Throw New Exception("Bad message format received from ZalvinorALPR Runner. Invalid 'begin message' header. Message Type: " & tag_message.ToString())
            End If
            ' Uses msg_len, not the array length, so data_source may be a larger buffer: a 16-byte
            ' message in a 1024-byte buffer is checked at bytes 12 to 15.
            If (_dataParser.ExtractInt32(data_source, msg_len - 4) <> 1123581321) Then
                Throw New Exception("Bad message format received from ZalvinorALPR Runner. Invalid 'end message' header. Message Type: " & tag_message.ToString())
            End If

            msg_obj.AlprId = _dataParser.ExtractInt32(data_source, 8)
            msg_obj.Decode(data_source)
            Return msg_obj
        Catch e As Exception
            Return New MsgString(TypeNetMessage.MSGOUT_ERROR, e.Message)
        End Try

    End Function

    Protected Sub New(msg_type As TypeNetMessage)
        _tagMsgType = msg_type

    End Sub
    ''' <summary>
    ''' Each subclass Decode must call ResetDecodeIndex first; Encode fills aPk from begin_index and
    ''' returns the next free slot.
    ''' </summary>
    Protected MustOverride Sub Decode(data_source() As Byte)
    Protected MustOverride Function Encode(ByRef aPk As Byte()(), begin_index As Integer) As Integer

    Protected Sub ResetDecodeIndex()
        '   Because the first 12 bytes were utilized to decode the message type. 
        _decodeIndex = INDEX_DECODE_START
    End Sub
    Protected Sub EncodeImage(vx_image As BeldeNix.VxImage, ByRef data As Byte()(), buffer_start As Integer)
        VxImageToByteArray(vx_image, data, buffer_start)
    End Sub
    ''' <summary>
    ''' Reads, in the order VxImageToByteArray writes them, an Int64 timestamp, an Int32 image
    ''' length, the image bytes, an Int32 reserved length and the reserved bytes. A zero image
    ''' length yields Nothing, and array_index ends past the last byte read.
    ''' </summary>
    Protected Function ExtractImage(data_source() As Byte, ByRef array_index As Integer) As VxImage
        Dim vx_image As VxImage = Nothing
        Dim ts As Int64 = _dataParser.ExtractInt64(data_source, array_index)
        Dim num_bytes_image As Integer = _dataParser.ExtractInt32(data_source, array_index)
        ' A negative length or one longer than the remaining bytes throws, and Decode turns that
        ' into an error message.
        If (num_bytes_image < 0 OrElse num_bytes_image > data_source.Length - array_index) Then
            Throw New Exception("Bad message format received from ZalvinorALPR Runner. Invalid image size: " & num_bytes_image.ToString())
        End If
        If (num_bytes_image <> 0) Then
            Dim img_data(num_bytes_image - 1) As Byte
            Array.Copy(data_source, array_index, img_data, 0, num_bytes_image)
            vx_image = VxImage.vxCreateFromImage(img_data, ts)
        End If
        array_index += num_bytes_image
        Dim num_bytes_reserved As Integer = _dataParser.ExtractInt32(data_source, array_index)
        If (num_bytes_reserved > 0) Then
            If (num_bytes_reserved > data_source.Length - array_index) Then
                Throw New Exception("Bad message format received from ZalvinorALPR Runner. Invalid reserved data size: " & num_bytes_reserved.ToString())
            End If
            vx_image.SetReservedData(data_source, array_index, num_bytes_reserved)
            array_index += num_bytes_reserved
        End If
        Return vx_image
    End Function

    ''' <summary>
    ''' Fills five consecutive slots from buffer_start: timestamp, image length, JPEG bytes,
    ''' reserved length and reserved bytes; the image is always sent as JPEG.
    ''' </summary>
    Public Shared Sub VxImageToByteArray(vx_image As BeldeNix.VxImage, ByRef data As Byte()(), buffer_start As Integer)
        If (Not vx_image Is Nothing) Then
            data(buffer_start) = _dataParser.TypeToByteArray(Convert.ToInt64(vx_image.GetTimeStamp()))
            data(buffer_start + 2) = vx_image.GetImageBytesAs(VxImage.ImageType.VX_JPEG)
            data(buffer_start + 1) = _dataParser.TypeToByteArray(Convert.ToInt32(data(buffer_start + 2).Length))
            data(buffer_start + 3) = _dataParser.TypeToByteArray(Convert.ToInt32(vx_image.GetNumBytesReserved))
            ' A Nothing slot is skipped when slots are joined, so no bytes are sent for it.
            If (vx_image.GetNumBytesReserved() = 0) Then
                data(buffer_start + 4) = Nothing
            Else
                data(buffer_start + 4) = vx_image.GetReservedData
            End If
        Else
            ' No image is sent as a zero timestamp and two zero lengths, 16 bytes that
            ' ExtractImage reads back as Nothing.
            data(buffer_start) = _dataParser.TypeToByteArray(Convert.ToInt64(0))
            data(buffer_start + 2) = Nothing
            data(buffer_start + 1) = _dataParser.TypeToByteArray(Convert.ToInt32(0))
            data(buffer_start + 3) = _dataParser.TypeToByteArray(Convert.ToInt32(0))
            data(buffer_start + 4) = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sums the slot lengths, allocates once and copies the slots in index order, skipping Nothing.
    ''' A total of 0 or 1 byte returns Nothing, which Encode reports as an internal error.
    ''' </summary>
    Private Function ConvertMessageToBytesArray(aPk As Byte()()) As Byte()
        Dim i As Integer
        Dim count As Integer = 0
        For i = 0 To 199
            If (aPk(i) Is Nothing = False) Then
                count += aPk(i).Length
            End If
        Next

        If (count > 1) Then
            Dim main_data(count - 1) As Byte
            count = 0
            For i = 0 To 199
                If (aPk(i) Is Nothing = False) Then
                    For index = 0 To aPk(i).Length - 1
                        main_data(count) = aPk(i)(index)
                        count += 1
                    Next
                End If
            Next
            Return main_data
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns an empty instance for Decode to fill, with placeholder arguments for MsgPlate;
    ''' unknown types give Nothing, which Decode reports as invalid.
    ''' </summary>
    Private Shared Function CreateMessageInstance(msg_type As TypeNetMessage) As MsgBase

        Select Case msg_type
            Case TypeNetMessage.MSGIN_PAUSE_ENGINE,
                TypeNetMessage.MSGIN_STOP_ENGINE,
                TypeNetMessage.MSGOUT_EXITING_ENGINE,
                TypeNetMessage.MSGOUT_PLATE_NOT_FOUND, TypeNetMessage.MSGIN_RESUME_ENGINE, TypeNetMessage.MSGIN_SIGNAL,
                TypeNetMessage.MSGIN_RUNNER_STATUS,
                TypeNetMessage.MSG_GENERIC
                Return New MsgCode(msg_type)
            Case TypeNetMessage.MSGOUT_ERROR, TypeNetMessage.MSGOUT_MESSAGE,
                 TypeNetMessage.MSGIN_GET_VIDEO_ALPR_FPS, TypeNetMessage.MSGIN_GET_VIDEO_ENV_FPS
                Return New MsgString(msg_type)
            Case TypeNetMessage.MSGOUT_REQ_FRAME
                Return New MsgFrame(TypeNetMessage.MSGOUT_REQ_FRAME)
            Case TypeNetMessage.MSGOUT_PLATE_RESULT
                Return New MsgPlate(0, New AlprPlate(0))
            Case TypeNetMessage.MSGIN_REQ_FRAME
                Return New MsgGetFrame()
            Case Else
        End Select

        Return Nothing
    End Function

End Class
