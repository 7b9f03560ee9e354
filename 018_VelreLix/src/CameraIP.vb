Imports SollaRix.VideoData

''' <summary>
''' The video source of an IP camera: its CameraIPData gives the grabber that reads the camera.
''' </summary>
Public Class CameraIP
    Inherits VideoSource

    Public Sub New(ByVal video_data As CameraIPData)
        MyBase.New(video_data)
    End Sub

End Class
