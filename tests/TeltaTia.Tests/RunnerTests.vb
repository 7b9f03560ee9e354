Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports SyriRen
Imports Xunit

Public Class RunnerTests

    ''' <summary>
    ''' The runner program started alone through mono on a config file, logging to its console,
    ''' which is kept for the failure messages.
    ''' </summary>
    Private NotInheritable Class Runner
        Implements IDisposable

        Public ReadOnly Process As Process
        Public ReadOnly CommandsPort As Integer = LoopbackReceiver.FreePort()
        Private ReadOnly _output As New StringBuilder()

        Public Sub New(config As String)
            Dim dir = AppDomain.CurrentDomain.BaseDirectory
            Dim info As New ProcessStartInfo("mono", $"""{Path.Combine(dir, "TeltaTia.exe")}"" ""{config}"" 0 ""{Path.GetTempPath()}"" 1 0 {CommandsPort} 0 1") With
                {.UseShellExecute = False, .RedirectStandardOutput = True}
            info.EnvironmentVariables("VAXALPR_DIR") = dir
            Process = Process.Start(info)
            AddHandler Process.OutputDataReceived, Sub(sender, e)
                                                       SyncLock _output
                                                           _output.AppendLine(e.Data)
                                                       End SyncLock
                                                   End Sub
            Process.BeginOutputReadLine()
        End Sub

        Public ReadOnly Property Output As String
            Get
                SyncLock _output
                    Return _output.ToString()
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Sends one command once the runner says it has started; the reply, or Nothing when none
        ''' comes.
        ''' </summary>
        Public Function Ask(request As MsgBase) As MsgBase
            Dim clock = Stopwatch.StartNew()
            While Not Output.Contains(">> VaxALPR Runner started OK!")
                Assert.True(clock.Elapsed.TotalSeconds < 30 AndAlso Not Process.HasExited, Output)
                Thread.Sleep(50)
            End While
            Using client As New TcpClient("127.0.0.1", CommandsPort), reply As New MemoryStream()
                Dim bytes = MsgBase.Encode(request)
                client.GetStream().Write(bytes, 0, bytes.Length)
                client.GetStream().ReadTimeout = 10000
                client.GetStream().CopyTo(reply)
                Return If(reply.Length = 0, Nothing, MsgBase.Decode(reply.ToArray(), CInt(reply.Length)))
            End Using
        End Function

        ''' <summary>
        ''' Stops the runner with its command and waits for the process to end.
        ''' </summary>
        Public Sub [Stop]()
            Assert.Equal(TypeNetMessage.MSGOUT_EXITING_ENGINE, Ask(New MsgCode(TypeNetMessage.MSGIN_STOP_ENGINE)).GetMessageType)
            Assert.True(Process.WaitForExit(15000), Output)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Process.HasExited Then Process.Kill()
            Process.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' The video section of a camera on this machine.
    ''' </summary>
    Private Shared Function CameraSection(port As Integer, alpr As Boolean) As String()
        Return {"VideoSource:AXIS", "VideoFileName:", "VideoCameraId:", "CameraIP_Address:127.0.0.1", "CameraIP_Fps:25",
                "CameraIP_Width:0", "CameraIP_Height:0", $"CameraIP_PortNumber:{port}", "CameraIP_User:", "CameraIP_Password:",
                "CameraIp_StreamProtocol:MJPEG", "CameraIp_CodecChannel:0", $"VideoALPR:{alpr}"}
    End Function

    Private Shared Function WriteConfig(settings As String(), ParamArray cameras As String()()) As String
        Dim config = Path.GetTempFileName()
        File.WriteAllLines(config, settings.Concat({"InstanceId: 7", "BeginCountries", "Spain", "EndCountries", "BeginUserParameters"}).
                                            Concat(cameras.SelectMany(Function(c) c)).Concat({"EndUserParameters"}))
        Return config
    End Function

    Private Shared Function ReceivePlate(manager As LoopbackReceiver) As AlprPlate
        Dim data = manager.Receive(30000)
        Return DirectCast(MsgBase.Decode(data, data.Length), MsgPlate).ToAlprPlate()
    End Function

    <Fact>
    Public Sub AloneOnALoopbackCameraItSendsEachPlateWithItsBoxAndImagesToTheManager()
        Dim box As Integer() = Nothing
        Using manager As New LoopbackReceiver(),
              alprCamera As New FakeCamera(320, 240, Sub(g) box = PlateCode.Draw(g, "4242KLM", 60, 80, 6)),
              sceneCamera As New FakeCamera(160, 120)
            Dim config = WriteConfig({$"BasePortNumber: {manager.Port}", "AlprSynchroMode: 0"}, CameraSection(alprCamera.Port, True), CameraSection(sceneCamera.Port, False))
            Using runner As New Runner(config)
                Dim plate = ReceivePlate(manager)
                Assert.Equal("4242KLM", plate.PlateNumber)
                Assert.Equal(box, plate.PlatePosition)
                Assert.Equal("ESP", plate.PlateCountry)
                Assert.False(plate.Signaled)
                Assert.Equal({320, 240, plate.TimeStamp}, {plate.ImageOcr.Width, plate.ImageOcr.Height, plate.ImageOcr.GetTimeStamp})
                Assert.Equal({160, 120}, {plate.ImageEnvironment.Width, plate.ImageEnvironment.Height})
                Assert.Equal("0", DirectCast(runner.Ask(New MsgCode(TypeNetMessage.MSGIN_RUNNER_STATUS)), MsgString).InfoMessage)
                runner.Stop()
            End Using
            File.Delete(config)
        End Using
    End Sub

    <Fact>
    Public Sub SignaledWithItsOwnOcrThreadItAnswersEachCommand()
        Using manager As New LoopbackReceiver(), camera As New FakeCamera(320, 240, Sub(g) Call PlateCode.Draw(g, "7777XYZ", 100, 60, 7))
            Dim config = WriteConfig({$"BasePortNumber: {manager.Port}", "AlprSynchroMode: 1", "OcrCpuGreed: 100"}, CameraSection(camera.Port, True))
            Using runner As New Runner(config)
                Assert.Equal(TypeNetMessage.MSG_GENERIC, runner.Ask(New MsgCode(TypeNetMessage.MSGIN_PAUSE_ENGINE)).GetMessageType)
                Assert.Equal(TypeNetMessage.MSG_GENERIC, runner.Ask(New MsgCode(TypeNetMessage.MSGIN_SIGNAL)).GetMessageType)
                Assert.False(manager.Connects(1000), "a plate while paused")
                Assert.Equal(TypeNetMessage.MSG_GENERIC, runner.Ask(New MsgCode(TypeNetMessage.MSGIN_RESUME_ENGINE)).GetMessageType)
                Dim plate = ReceivePlate(manager)
                Assert.Equal({"7777XYZ", "True"}, {plate.PlateNumber, plate.Signaled.ToString()})

                Dim frame = runner.Ask(New MsgGetFrame(plate.TimeStamp, True))
                Assert.Equal(TypeNetMessage.MSGOUT_REQ_FRAME, frame.GetMessageType)
                Assert.Equal(plate.TimeStamp, DirectCast(frame, MsgFrame).FrameImage.GetTimeStamp)
                Assert.Null(runner.Ask(New MsgGetFrame(plate.TimeStamp, False)))

                Assert.Equal("1", DirectCast(runner.Ask(New MsgCode(TypeNetMessage.MSGIN_RUNNER_STATUS)), MsgString).InfoMessage)
                Assert.Equal("0", DirectCast(runner.Ask(New MsgString(TypeNetMessage.MSGIN_GET_VIDEO_ENV_FPS, "")), MsgString).InfoMessage)
                Assert.Equal(TypeNetMessage.MSGOUT_ERROR, runner.Ask(New MsgCode(TypeNetMessage.MSG_GENERIC)).GetMessageType)

                camera.Show(Nothing)
                Thread.Sleep(500)
                runner.Ask(New MsgCode(TypeNetMessage.MSGIN_SIGNAL))
                plate = ReceivePlate(manager)
                Assert.Equal({"NONE", "UNK"}, {plate.PlateNumber, plate.PlateCountry})

                ' The camera's frame rate is measured over its first 5 seconds.
                Dim clock = Stopwatch.StartNew()
                Dim fps As MsgString
                Do
                    fps = DirectCast(runner.Ask(New MsgString(TypeNetMessage.MSGIN_GET_VIDEO_ALPR_FPS, "")), MsgString)
                    Assert.Equal(TypeNetMessage.MSGIN_GET_VIDEO_ALPR_FPS, fps.GetMessageType)
                    Thread.Sleep(200)
                Loop While fps.InfoMessage = "0" AndAlso clock.Elapsed.TotalSeconds < 10
                Assert.InRange(Single.Parse(fps.InfoMessage), 5, 30)
                runner.Stop()
            End Using
            File.Delete(config)
        End Using
    End Sub

    <Fact>
    Public Sub ABadConfigEndsTheRunnerWithItsError()
        Dim config = WriteConfig({"AlprSynchroMode: 1"})
        Using runner As New Runner(config)
            Assert.True(runner.Process.WaitForExit(15000), runner.Output)
            runner.Process.WaitForExit()
            Assert.Contains("Cannot load configuration file: Missing parameter found in configuration file: BasePortNumber", runner.Output)
        End Using
        File.Delete(config)
    End Sub

End Class
