Imports TorneRo

Namespace Global.ZalvinorVcnGrabber.VideoData

    ''' <summary>
    ''' A camera of a Huawei VCN video-management server. Its grabber, built on the VCN SDK, is not here,
    ''' so it gives none and such a source never opens.
    ''' </summary>
    Public Class VcnSourceData
        Inherits VideoSourceData

        Public Property CameraId As String
        Public Property IP As String
        Public Property Port As UInteger
        Public Property User As String
        Public Property Password As String

        Public Sub New()
            MyBase.New(EnumSourceType.VMS_VCN)
        End Sub

        Public Overrides ReadOnly Property VideoGrabber As IVideoGrabber
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property ID As String
            Get
                Return CameraId
            End Get
        End Property

        Public Overrides Function Clone() As Object
            Return MemberwiseClone()
        End Function

    End Class

End Namespace
