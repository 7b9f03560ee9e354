Imports System.IO

'This class packets all incoming connections into a memory stream
Class MsgDispatchData
    Implements ICloneable

    ''' <summary>
    ''' With null my_data, _data stays Nothing and _len stays 0; otherwise my_data needs at least
    ''' msg_len bytes or Array.Copy throws.
    ''' </summary>
    Public Sub New(ByVal my_data() As Byte, ByVal msg_len As Integer)
        If my_data IsNot Nothing Then
            _len = msg_len
            ' The bound is an upper index, so msg_len 4 gives five bytes, the last left zero.
            _data = New [Byte](_len) {}
            Array.Copy(my_data, _data, _len)
        End If
    End Sub

    Public ReadOnly Property GetData() As Byte()
        Get
            Return _data
        End Get
    End Property

    Public ReadOnly Property GetDataLength() As Integer
        Get
            Return _len
        End Get
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        ' The constructor gives the clone its own copied array.
        Return New MsgDispatchData(_data, _len)
    End Function

    Private _data As Byte() = Nothing

    Private _len As Integer = 0
End Class
