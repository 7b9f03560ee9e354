''' <summary>
''' Frame request that carries an Int64 timestamp and a camera flag kept as an Int32 of 0 or 1.
''' Encode puts them in two consecutive slots and returns the slot after them. Decode reads them
''' back in the same order from offset 12.
''' </summary>
Public Class MsgGetFrame : Inherits MsgBase

    Private _timeStamp As Int64

    ''' <summary>
    ''' Any decoded value other than 1 reads as False in IsAlprCamera.
    ''' </summary>
    Private _is_alpr_camera As Integer
    ''' <summary>
    ''' Used by MsgBase.CreateMessageInstance; the fields stay zero until Decode fills them.
    ''' </summary>
    Sub New()
        MyBase.New(TypeNetMessage.MSGIN_REQ_FRAME)

    End Sub
    Sub New(time_stamp As Int64, alpr_camera As Boolean)
        MyBase.New(TypeNetMessage.MSGIN_REQ_FRAME)
        _timeStamp = time_stamp
        _is_alpr_camera = 0
        If (alpr_camera) Then
            _is_alpr_camera = 1
        End If
    End Sub
    Public ReadOnly Property GetTimeStamp() As Int64
        Get
            Return _timeStamp
        End Get
    End Property
    Public ReadOnly Property IsAlprCamera As Boolean
        Get
            If (_is_alpr_camera = 1) Then
                Return True
            End If
            Return False
        End Get
    End Property
    Protected Overrides Sub Decode(data_source() As Byte)
        ResetDecodeIndex()
        _timeStamp = _dataParser.ExtractInt64(data_source, _decodeIndex)

        _is_alpr_camera = _dataParser.ExtractInt32(data_source, _decodeIndex)

    End Sub
    Protected Overrides Function Encode(ByRef aPk As Byte()(), begin_index As Integer) As Integer
        Dim n As Integer = begin_index
        aPk(n) = _dataParser.TypeToByteArray(_timeStamp)
        n += 1
        aPk(n) = _dataParser.TypeToByteArray(_is_alpr_camera)
        n += 1
        Return n
    End Function
End Class
