Imports System.IO
Imports System.Threading
Imports BeldeNix
Imports SollaRix.VideoData
Imports TorneRo
Imports VelreLix
Imports Xunit

Public Class VideoManagerTests

    ' Fetches frames as the runner does, until one comes.
    Private Shared Function NextFrame(manager As VideoManager, seconds As Integer) As VxImage
        Dim clock = Stopwatch.StartNew()
        While clock.Elapsed.TotalSeconds < seconds
            Dim image = manager.GetVideoSource.GetFrame()
            If image IsNot Nothing Then Return image
            Thread.Sleep(20)
        End While
        Return Nothing
    End Function

    Private Shared Function WriteConfig(ParamArray lines As String()) As String
        Dim cfg = Path.GetTempFileName()
        File.WriteAllLines(cfg, lines)
        Return cfg
    End Function

    <Fact>
    Public Sub IpCameraIsOnThenDisconnectedWhenItStopsAndReconnectsWhenItComesBack()
        Using camera As New FakeCamera(64, 48)
            Dim data = VideoManager.CreateVideoDataObject(EnumSourceType.CAMERA_AXIS, "", "", "127.0.0.1", 10, 640, 480,
                                                          camera.Port, "", "", EnumStreamProtocol.STREAM_MJPEG, 0, True)
            Dim manager As New VideoManager()
            Try
                Assert.Equal(VideoManager.tVideoStatus.VIDEO_ON, manager.InitializeVideoSubSystem(data))
                Dim image = NextFrame(manager, 10)
                Assert.Equal({64, 48}, {image.Width, image.Height})
                Assert.IsType(Of CameraIP)(manager.GetVideoSource)

                camera.Stopped = True
                Dim clock = Stopwatch.StartNew()
                While manager.GetStatus() = VideoManager.tVideoStatus.VIDEO_ON AndAlso clock.Elapsed.TotalSeconds < 10
                    manager.GetVideoSource.GetFrame()
                    Thread.Sleep(20)
                End While
                Assert.Equal(VideoManager.tVideoStatus.VIDEO_DISCONNECTED, manager.GetStatus())

                camera.Stopped = False
                Assert.NotNull(NextFrame(manager, 10))
                Assert.Equal(VideoManager.tVideoStatus.VIDEO_ON, manager.GetStatus())
            Finally
                manager.ShutdownVideoSubSystem()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub VideoFileOfARunnerConfigGivesFrames()
        Dim video = Path.Combine(Path.GetTempPath(), $"velrelix-{Guid.NewGuid():N}.mkv")
        Dim cfg = WriteConfig("BeginUserParameters", "VideoALPR:True", "VideoSource:VIDEO_FILE", "VideoFileName:" & video,
                              "VideoCameraId:", "CameraIP_Address:", "CameraIP_Fps:10", "CameraIP_Width:0", "CameraIP_Height:0",
                              "CameraIP_PortNumber:80", "CameraIP_User:", "CameraIP_Password:", "CameraIp_StreamProtocol:MJPEG",
                              "CameraIp_CodecChannel:0", "EndUserParameters")
        Try
            Using ffmpeg = Process.Start("ffmpeg", $"-v error -f lavfi -i testsrc=s=40x30:r=10:d=3 -c:v ffv1 {video}")
                ffmpeg.WaitForExit()
            End Using
            Dim err As String = Nothing
            Dim sources = VideoManager.CreateVideoDataObject(cfg, err)
            Dim manager As New VideoManager()
            Try
                Assert.Equal(VideoManager.tVideoStatus.VIDEO_ON, manager.InitializeVideoSubSystem(sources(0), False))
                Dim image = NextFrame(manager, 10)
                Assert.Equal({40, 30}, {image.Width, image.Height})
            Finally
                manager.ShutdownVideoSubSystem()
            End Try
        Finally
            File.Delete(video)
            File.Delete(cfg)
        End Try
    End Sub

    <Fact>
    Public Sub RunnerConfigOfVersion30GivesOneSourcePerValue()
        Dim cfg = WriteConfig("videosource: AXIS", "videosource: IDSUEYE", "videofilename: a;", "videoframegrabberfile: ;",
                              "videoueyecameraid: ;7", "videobasleracecameraid: ;", "cameraip_address: 10.1.2.3;", "cameraip_fps: 12;0",
                              "cameraip_width: 800;0", "cameraip_height: 600;0", "cameraip_portnumber: 8080;0", "cameraip_user: u;",
                              "cameraip_password: p;", "cameraip_streamprotocol: MJPEG;", "cameraip_codecchannel: 2;0", "videoalpr: True;False")
        Try
            Dim err As String = Nothing
            Dim sources = VideoManager.CreateVideoDataObject(cfg, err)
            Dim camera = Assert.IsType(Of CameraIPData)(sources(0))
            Assert.Equal({"10.1.2.3", "u", "p"}, {camera.IP, camera.User, camera.Password})
            Assert.Equal({800, 600, 12, 8080, 2}, {camera.ResolutionWidth, camera.ResolutionHeight, camera.FPS, camera.Port, camera.CodecChannel})
            Assert.Equal(EnumSourceType.CAMERA_AXIS, camera.StreamType)
            Assert.Equal(EnumStreamProtocol.OTHER, camera.StreamProtocol)
            Assert.Equal("7", Assert.IsType(Of CameraUEyeData)(sources(1)).CameraId)
            Assert.Equal({True, False}, {sources(0).IsAlpr, sources(1).IsAlpr})
        Finally
            File.Delete(cfg)
        End Try
    End Sub

    <Fact>
    Public Sub UnknownOrUnreachableSourcesAreErrors()
        Dim err As String = Nothing
        Dim cfg = WriteConfig("VideoSource:NOSUCHCAMERA", "VideoFileName:", "VideoCameraId:", "CameraIP_Address:",
                              "CameraIP_Fps:10", "CameraIP_Width:0", "CameraIP_Height:0", "CameraIP_PortNumber:80", "CameraIP_User:",
                              "CameraIP_Password:", "CameraIp_StreamProtocol:MJPEG", "CameraIp_CodecChannel:0", "VideoALPR:True")
        Try
            Assert.Null(VideoManager.CreateVideoDataObject(cfg, err))
            Assert.Equal("Invalid value found at 'videsource' tag", err)
        Finally
            File.Delete(cfg)
        End Try

        Dim url = VideoManager.CreateVideoDataObject(EnumSourceType.CONNECTION_URL, "", "", "127.0.0.1", 10, 640, 480, 80, "", "", EnumStreamProtocol.STREAM_MJPEG, 0, True)
        Assert.Equal(VideoManager.tVideoStatus.VIDEO_OFF, New VideoManager().InitializeVideoSubSystem(url, False))

        Dim silent As Integer
        Using camera As New FakeCamera(8, 8)
            silent = camera.Port
        End Using
        Dim gone = VideoManager.CreateVideoDataObject(EnumSourceType.CAMERA_SONY, "", "", "127.0.0.1", 10, 640, 480, silent, "", "", EnumStreamProtocol.STREAM_MJPEG, 0, True)
        Dim manager As New VideoManager()
        Assert.Equal(VideoManager.tVideoStatus.VIDEO_DISCONNECTED, manager.InitializeVideoSubSystem(gone, False))
        Assert.True(manager.ShutdownVideoSubSystem())
    End Sub

End Class
