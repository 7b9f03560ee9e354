''' <summary>
''' Keeps its own copy of a message buffer together with the message length, and exposes both
''' read-only. Clone builds a new instance from the stored bytes and length, so every clone copies
''' the bytes again.
''' </summary>
Friend Class MsgDispatchData
    Implements ICloneable

    Private _data As Byte()
    Private _len As Integer

    Public Sub New(my_data As Byte(), msg_len As Integer)
        _data = Nothing
        _len = 0
        ' A Nothing buffer leaves GetData as Nothing and GetDataLength as 0, whatever msg_len
        ' says.
        If my_data IsNot Nothing Then
            _len = msg_len
            ' ReDim takes an upper bound, so the buffer holds _len + 1 bytes; use GetDataLength,
            ' not GetData.Length.
            ReDim _data(_len)
            Array.Copy(my_data, _data, _len)
        End If
    End Sub

    ReadOnly Property GetData As Byte()
        Get
            Return _data
        End Get
    End Property

    ReadOnly Property GetDataLength As Integer
        Get
            Return _len
        End Get
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Return New MsgDispatchData(_data, _len)
    End Function
End Class
