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
End Class
