' Carries one optional VxImage. Encode writes it into five slots from begin_index through the base
' image helper, and Decode reads it back from offset 12 with ExtractImage.
Imports BeldeNix

Public Class MsgFrame : Inherits MsgBase

    ''' <summary>
    ''' Nothing is sent as an empty image and decoded back as Nothing.
    ''' </summary>
    Private _image As VxImage = Nothing
    Sub New(code As TypeNetMessage)
        MyBase.New(code)
    End Sub
    Sub New(code As TypeNetMessage, new_frame As VxImage)
        MyBase.New(code)
        _image = new_frame
    End Sub
    Public Property FrameImage() As VxImage
        Get
            Return _image
        End Get
        Set(value As VxImage)
            _image = value
        End Set
    End Property

    Protected Overrides Sub Decode(data_source() As Byte)
        ResetDecodeIndex()
        _image = ExtractImage(data_source, _decodeIndex)
    End Sub
    Protected Overrides Function Encode(ByRef aPk As Byte()(), begin_index As Integer) As Integer
        EncodeImage(_image, aPk, begin_index)
        Return begin_index + 1
    End Function


End Class
