Imports System.Collections.Concurrent
Imports System.IO
Imports System.Threading
Imports SyriRen
Imports Xunit

''' <summary>
''' 004's manager. One class: the manager and its logger are process-wide.
''' </summary>
Public Class ManagerTests

    Shared Sub New()
        ' The install folder: the runner program and the native stand-ins are beside the tests.
        Environment.SetEnvironmentVariable("VAXALPR_DIR", AppDomain.CurrentDomain.BaseDirectory)
    End Sub

    Private Shared Function WriteConfig(ParamArray lines As String()) As String
        Dim cfg = Path.GetTempFileName()
        File.WriteAllLines(cfg, lines)
        Return cfg
    End Function

    <Fact>
    Public Sub ConfigReadsTheAdrTagAndFailsOnASectionLeftOpen()
        Dim doc As New AlprConfigDoc()
        Dim err As String = ""
        Dim cfg = WriteConfig("InstanceId:3", "BasePortNumber:9000", "EnableADR:true")
        Dim open = WriteConfig("InstanceId:3", "BasePortNumber:9000", "BeginCountries", "Spain")
        Try
            Assert.True(doc.Load(cfg, err))
            Assert.True(doc.EnabledADR)
            Assert.False(doc.Load(open, err))
            Assert.Contains("section not closed", err)
        Finally
            File.Delete(cfg)
            File.Delete(open)
        End Try
    End Sub

    <Fact>
    Public Sub StartIsRefusedByTheLicenceCapAndConfigParametersAreReadAndWritten()
        Dim api = ZalvinorAlprApi.GetIZalvinorAlprMng()
        Dim cfg = WriteConfig("InstanceId:7", "InstanceDescription:Gate", "BasePortNumber:9000")
        Try
            Assert.Equal("7", api.GetConfigFileParamValue(cfg, "instanceid"))
            Assert.False(api.SetConfigFileParamValue(cfg, "InstanceDescription", "Gate 2"))

            api.Initialize("Tests", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "logs"), 1, Sub(plate) Return, Nothing, False)
            Dim err As Integer
            Assert.Equal(-1, api.StartZalvinorAlpr(cfg, True, err))
            Assert.Equal(tStartError.ERROR_MAX_INSTANCES, CType(err, tStartError))
            Assert.Equal(0, api.GetNumZalvinorAlprProcesses())

            Assert.True(api.SetConfigFileParamValue(cfg, "InstanceDescription", "Gate 2"))
            Assert.Equal("Gate 2", api.GetConfigFileParamValue(cfg, "InstanceDescription"))
        Finally
            api.Shutdown()
            File.Delete(cfg)
        End Try
    End Sub

    <Fact>
    Public Sub ARunnerStartedBehindTheCapTakesCommandsAndItsPlateIsSavedForwardedAndHandedToTheHost()
        Dim root = Path.Combine(Path.GetTempPath(), "pelvemex-" & Guid.NewGuid().ToString("N"))
        Dim basePort = LoopbackReceiver.FreePort()
        Dim publishPort = LoopbackReceiver.FreePort()
        Dim plates As New BlockingCollection(Of AlprPlate)()
        Dim messages As New BlockingCollection(Of String)()
        Dim forwarded As New BlockingCollection(Of String)()
        Dim publish As New VelneRo.AlprResultsServer(Sub(p) forwarded.Add(p.PlateNumber), Nothing)
        Dim runners As New RunnersManager()
        Dim server As New AsynchroServer(Sub(p) plates.Add(p), Sub(t, m) messages.Add($"{t} {m}"), runners)
        Using camera As New FakeCamera(320, 240, Sub(g) Call PlateCode.Draw(g, "1234BCD", 60, 80, 6)), scene As New FakeCamera(160, 120)
            Dim video = Function(port As Integer, alpr As Boolean) {"VideoSource:AXIS", "VideoFileName:", "VideoCameraId:",
                "CameraIP_Address:127.0.0.1", "CameraIP_Fps:25", "CameraIP_Width:0", "CameraIP_Height:0", $"CameraIP_PortNumber:{port}",
                "CameraIP_User:", "CameraIP_Password:", "CameraIp_StreamProtocol:MJPEG", "CameraIp_CodecChannel:0", $"VideoALPR:{alpr}"}
            Dim cfg = WriteConfig({"InstanceId:5", $"BasePortNumber:{basePort}", "AlprSynchroMode:1", "SavePlatesResults:true",
                                  $"ResultsDirectoryPath:{root}", "PublishToNetworkSocket:true", "PublishComputerIpAddress:127.0.0.1",
                                  $"PublishPortNumber:{publishPort}", "BeginUserParameters"}.Concat(video(camera.Port, True)).
                                  Concat(video(scene.Port, False)).Concat({"EndUserParameters"}).ToArray())
            Dim doc As New AlprConfigDoc()
            Dim err As String = ""
            Dim commandsPort As Integer
            Try
                Assert.True(doc.Load(cfg, err), err)
                publish.Start(publishPort)
                server.Start(basePort, 5)
                Assert.True(runners.VerifyNetParameters(basePort, 5, commandsPort))
                Assert.True(runners.StartProcess(doc, commandsPort, basePort, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TeltaTia.exe"),
                                                 ProcessWindowStyle.Hidden, True))
                Dim runner = runners.GetRunner(5)
                Dim client As New SynchroClient()
                Dim clock = Stopwatch.StartNew()
                Dim status As String = Nothing
                While status <> "0" AndAlso clock.Elapsed.TotalSeconds < 30
                    Thread.Sleep(100)
                    Try
                        status = client.PingRunnerStatus(runner)
                    Catch ex As Exception
                    End Try
                End While
                Assert.True("0" = status, $"status {status}, runner exited: {runner.Instance.HasExited}")

                Dim plate As AlprPlate = Nothing
                client.PauseAlpr(runner)
                client.SignalAlpr(runner)
                Assert.False(plates.TryTake(plate, 1000), "a plate while paused")
                client.ResumeAlpr(runner)
                Assert.True(plates.TryTake(plate, 30000), "no plate")
                Assert.Equal({"1234BCD", "5"}, {plate.PlateNumber, plate.AlprId.ToString()})

                Dim day = New DateTime(plate.TimeStamp * 10000).ToString("ddMMyyyy")
                Assert.StartsWith("5     ", File.ReadAllText(Path.Combine(root, day, day & ".txt")))
                For Each image In {"ocr_img", "environment"}
                    Assert.Single(Directory.GetFiles(Path.Combine(root, day, "Images"), $"00005_1234BCD_*_{image}.jpg"))
                Next
                Dim number As String = Nothing
                Assert.True(forwarded.TryTake(number, 10000), "nothing forwarded")
                Assert.Equal("1234BCD", number)

                Assert.Equal(plate.TimeStamp, client.GetVideoFrame(runner, plate.TimeStamp, True).GetTimeStamp)
                ' The camera's frame rate is measured over its first 5 seconds.
                clock.Restart()
                While client.GetVideoFPS(runner, True) = 0 AndAlso clock.Elapsed.TotalSeconds < 10
                    Thread.Sleep(200)
                End While
                Assert.InRange(client.GetVideoFPS(runner, True), 5, 30)

                ' A log line as the runners' logger sends it.
                Dim line = New MsgString(TypeNetMessage.MSGOUT_MESSAGE, "12000001012026<=>error<=>Gate<=>5<=>no video")
                Call New AsyncComm().SendAsync("127.0.0.1", basePort, MsgBase.Encode(line))
                Dim message As String = Nothing
                Assert.True(messages.TryTake(message, 10000), "no system message")
                Assert.Equal("MSG_ERROR 12000001012026<=>error<=>Gate<=>5<=>no video", message)

                Assert.True(client.StopRunner(runner))
                Assert.True(runner.Instance.WaitForExit(15000))
                Assert.True(runners.StopProcess(5))
                Assert.Equal(0, runners.GetNumRunners())
            Finally
                Dim left = runners.GetRunner(5)?.Instance
                If left IsNot Nothing AndAlso Not left.HasExited Then left.Kill()
                server.Shutdown()
                publish.Shutdown()
                File.Delete(cfg)
                If Directory.Exists(root) Then Directory.Delete(root, True)
            End Try
        End Using
    End Sub
End Class
