' A message of header and end marker only: Encode adds no slots, and Decode just resets the read
' cursor.
Imports BeldeNix

Public Class MsgCode : Inherits MsgBase

    Sub New(code As TypeNetMessage)
        MyBase.New(code)
    End Sub

    Protected Overrides Sub Decode(data_source() As Byte)
        ResetDecodeIndex()

    End Sub
    Protected Overrides Function Encode(ByRef aPk As Byte()(), begin_index As Integer) As Integer

        Return begin_index
    End Function
End Class
