Imports System.Threading.Tasks
Imports SyriRen
Imports VelneRo
Imports Xunit

Public Class VelneRoTests

    <Fact>
    Public Sub ResultsServerCallsBackWithAPlateSentOverLoopback()
        Dim port = LoopbackReceiver.FreePort()
        Dim received As New TaskCompletionSource(Of AlprPlateResult)()
        Dim server As New AlprResultsServer(Sub(plate) received.TrySetResult(CType(plate.Clone(), AlprPlateResult)),
                                           Sub(err_msg) received.TrySetException(New Exception(err_msg)))
        server.Start(port)
        Try
            Call New AsyncComm().SendAsync("127.0.0.1", port, MsgBase.Encode(New MsgPlate(7, MessageTests.SamplePlate())))
            Assert.True(received.Task.Wait(10000), "no plate")

            Dim p = received.Task.Result
            Assert.Equal(7, p.AlprId)
            Assert.Equal(MessageTests.WidePlate, p.PlateNumber)
            Assert.Equal("CHN", p.PlateCountry)
            Assert.Equal(94.0F, p.GetCharacterConfidence(4))
            Assert.Equal(110, p.PlatePosition(2))
            Assert.Equal(111L, p.ImageOcrTimeStamp)
            Assert.Equal(&HFF, CInt(p.ImageEnvironmentJpg(0)))
            Assert.Equal(87.5, p.VehicleSpeed)
            Assert.True(p.Signaled)
            Assert.Equal("Beijing", p.GetCountryRegion)
            Assert.Equal("TAXI", p.GetPlateCategory)
        Finally
            server.Shutdown()
        End Try
    End Sub

    <Fact>
    Public Sub ResultsServerKeepsImageLengthsAndDropsImagesANewPlateLacks()
        Dim port = LoopbackReceiver.FreePort()
        Dim received As New System.Collections.Concurrent.BlockingCollection(Of AlprPlateResult)()
        Dim server As New AlprResultsServer(Sub(plate) received.Add(CType(plate.Clone(), AlprPlateResult)), Nothing)
        Dim sent = MessageTests.SamplePlate()
        server.Start(port)
        Try
            Call New AsyncComm().SendAsync("127.0.0.1", port, MsgBase.Encode(New MsgPlate(7, sent)))
            Dim p As AlprPlateResult = Nothing
            Assert.True(received.TryTake(p, 10000), "no plate")
            Assert.Equal(sent.ImageOcr.GetImageBytes, p.ImageOcrJpeg)
            Assert.Equal(sent.ImageEnvironment.GetImageBytes, p.ImageEnvironmentJpg)

            sent.ImageOcr = Nothing
            sent.ImageEnvironment = Nothing
            Call New AsyncComm().SendAsync("127.0.0.1", port, MsgBase.Encode(New MsgPlate(7, sent)))
            Assert.True(received.TryTake(p, 10000), "no second plate")
            Assert.Null(p.ImageOcrJpeg)
            Assert.Null(p.ImageEnvironmentJpg)
        Finally
            server.Shutdown()
        End Try
    End Sub

    <Fact>
    Public Sub ResultsServerReportsABusyPortInsteadOfThrowing()
        Dim port = LoopbackReceiver.FreePort()
        Dim blocker As New Net.Sockets.TcpListener(Net.IPAddress.Any, port)
        blocker.Start()
        Dim errors As New List(Of String)()
        Dim server As New AlprResultsServer(Nothing, Sub(err_msg) errors.Add(err_msg))
        Try
            server.Start(port)
            Assert.Single(errors)
        Finally
            server.Shutdown()
            blocker.Stop()
        End Try
    End Sub
End Class
