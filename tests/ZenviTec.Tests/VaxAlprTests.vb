Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports BeldeNix
Imports MMCServer.MMC
Imports SyriRen
Imports Xunit

''' <summary>
''' The library through its public entry, as a program uses it. It is one instance per process, so
''' these tests run in turn (one class).
''' </summary>
Public Class VaxAlprTests

    Private Shared ReadOnly _alpr As IVaxAlpr = VaxAlpr.GetIVaxAlpr()

    Private Shared Function WriteConfig(ParamArray settings As String()) As String
        Dim config = Path.GetTempFileName()
        File.WriteAllLines(config, settings.Concat({"InstanceId: 3", "BasePortNumber: 9100", "MinNumOccurrences: 2", "MaxNumOccurrences: 20",
                                                    "DifferentPlatesDistance: 2", "BeginCountries", "Spain", "EndCountries"}))
        Return config
    End Function

    ''' <summary>
    ''' A 320x240 JPEG frame holding the plate codes drawn at the given top-left corners.
    ''' </summary>
    Private Shared Function Frame(time_stamp As Long, ParamArray plates As (Text As String, X As Integer, Y As Integer)()) As VxImage
        Using bitmap As New Bitmap(320, 240), graphics = Drawing.Graphics.FromImage(bitmap), jpeg As New MemoryStream()
            graphics.Clear(Color.Gray)
            For Each plate In plates
                PlateCode.Draw(graphics, plate.Text, plate.X, plate.Y, 6)
            Next
            bitmap.Save(jpeg, ImageFormat.Jpeg)
            Return VxImage.vxCreateFromImage(jpeg.ToArray(), time_stamp)
        End Using
    End Function

    ''' <summary>
    ''' Hands the frame over and waits until the library has read it, or, for a frame it is not to
    ''' read, gives it time to take it.
    ''' </summary>
    Private Shared Sub Feed(frame As VxImage, Optional read As Boolean = True)
        Dim processed = _alpr.GetMetrics().GetNumFramesProcessed()
        Assert.True(_alpr.ProcessFrameAsynchro(frame))
        If Not read Then
            Thread.Sleep(300)
            Return
        End If
        Dim clock = Stopwatch.StartNew()
        While _alpr.GetMetrics().GetNumFramesProcessed() = processed
            Assert.True(clock.ElapsedMilliseconds < 10000, "frame not processed")
            Thread.Sleep(5)
        End While
    End Sub

    ''' <summary>
    ''' The plates returned within timeout ms, once count of them have come.
    ''' </summary>
    Private Shared Function Collect(count As Integer, timeout As Integer) As List(Of AlprPlate)
        Dim plates As New List(Of AlprPlate)
        Dim clock = Stopwatch.StartNew()
        While plates.Count < count And clock.ElapsedMilliseconds < timeout
            Dim more = _alpr.GetPlates()
            If more IsNot Nothing Then plates.AddRange(more)
            Thread.Sleep(20)
        End While
        Return plates
    End Function

    Private Shared Sub Run(config As String, test As Action)
        Try
            Assert.Equal(0, _alpr.Initialize(config, Nothing))
            Assert.True(_alpr.IsOn())
            test()
        Finally
            _alpr.Shutdown()
            File.Delete(config)
        End Try
        Assert.False(_alpr.IsOn())
    End Sub

    <Fact>
    Public Sub FreeFlowGroupsSimilarReadingsAndReturnsTheBestOfEachGroupWithMetrics()
        Run(WriteConfig("AlprSynchroMode: 0", "MPRecognitionPeriod: 1500", "EnableVehicleSpeedCalculation: False", "EnableVehicleMMC: False"),
            Sub()
                Feed(Frame(1000, ("ABC1284", 20, 20), ("XYZ9876", 200, 120)))
                Feed(Frame(1100, ("ABC1234", 20, 20), ("XYZ9876", 200, 120), ("QQQ5555", 20, 140)))
                For Each reading In {"ABC1284", "ABC1234", "ABC1234"}
                    Feed(Frame(1200, (reading, 20, 20)))
                Next
                Dim plates = Collect(2, 3000).OrderBy(Function(p) p.PlateNumber).ToList()
                Assert.Equal({"ABC1234", "XYZ9876"}, plates.Select(Function(p) p.PlateNumber))
                Assert.Equal({"ESP", "False"}, {plates(0).PlateCountry, plates(0).Signaled.ToString()})
                Assert.Equal(TypeVehicleDirection.UNKNOWN, plates(0).VehicleDirection)
                Assert.Null(_alpr.GetPlates())

                Dim metrics = _alpr.GetMetrics()
                Assert.Equal({5L, 5L, 2L}, {metrics.GetNumFramesReceived(), metrics.GetNumFramesProcessed(), metrics.GetNumPlatesReturned()})
                _alpr.ResetMetrics()
                Assert.Equal(0L, _alpr.GetMetrics().GetNumFramesReceived())
            End Sub)
    End Sub

    <Fact>
    Public Sub SignaledModeReadsOnlyWithinTheWindowOpenedBySignaled()
        Run(WriteConfig("AlprSynchroMode: 1", "MPRecognitionPeriod: 500", "EnableVehicleSpeedCalculation: False", "EnableVehicleMMC: False"),
            Sub()
                Feed(Frame(100000, ("OLD1111", 20, 20)), read:=False)
                _alpr.Signaled()
                Feed(Frame(100100, ("SIG1234", 20, 20)))
                Feed(Frame(100600, ("SIG1234", 20, 20)))
                Assert.Empty(Collect(1, 300))
                Feed(Frame(100700, ("NEW9999", 20, 20)), read:=False)
                Dim plates = Collect(1, 3000)
                Assert.Equal({"SIG1234"}, plates.Select(Function(p) p.PlateNumber))
                Assert.True(plates(0).Signaled)
                Assert.Equal(2L, _alpr.GetMetrics().GetNumFramesProcessed())
            End Sub)
    End Sub

    <Fact>
    Public Sub AnalyticsGiveDirectionSpeedAndMakeModelColourFromTheReadings()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim petition As MMCPetition = Nothing
        Dim server = Task.Run(Sub()
                                  Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                                      Dim formatter As New BinaryFormatter()
                                      petition = DirectCast(formatter.Deserialize(stream), MMCPetition)
                                      formatter.Serialize(stream, "SEAT_IBIZA_")
                                  End Using
                              End Sub)
        ' Road distance 0.1 m per image row: the plate moves 60 rows in 0.3 s, 72 km/h.
        Dim calibration = String.Join(",", {"0", "0.1"}.Concat(Enumerable.Repeat("0", 28)))
        Run(WriteConfig("AlprSynchroMode: 0", "MPRecognitionPeriod: 1500", "EnableVehicleSpeedCalculation: True", $"SpeedCalibrationValues: {calibration}",
                        "EnableVehicleMMC: True", "MMCCode: 1", $"MMCURL: 127.0.0.1:{CType(listener.LocalEndpoint, IPEndPoint).Port}"),
            Sub()
                For i = 0 To 3
                    Feed(Frame(5000 + 100 * i, ("MOV4321", 100, 20 + 20 * i)))
                Next
                Dim plate = Collect(1, 3000).Single()
                Assert.Equal(TypeVehicleDirection.GETTING_CLOSER, plate.VehicleDirection)
                Assert.InRange(plate.VehicleSpeed, 70, 74)
                Assert.Equal({"SEAT", "IBIZA", "UNKNOWN"}, {plate.VehicleMake, plate.VehicleModel, plate.VehicleColor})
                Assert.Equal(ImageType.Read, petition.Type)
            End Sub)
        Assert.True(server.Wait(1000))
        listener.Stop()
    End Sub

    <Fact>
    Public Sub ABadConfigReturnsItsErrorCode()
        Dim config = WriteConfig("InstanceId: 4")
        Assert.Equal(CInt(EnumCode.INVALID_PARAMETER), _alpr.Initialize(config, Nothing))
        Assert.False(_alpr.IsOn())
        File.Delete(config)

        config = WriteConfig("AnalyticsComplexity: 2, 2, 2")
        Assert.Equal(CInt(EnumCode.INVALID_PARAMETER), _alpr.Initialize(config, Nothing))
        Assert.False(_alpr.IsOn())
        File.Delete(config)
    End Sub

    <Fact>
    Public Sub ARoiTouchingTheImageEdgeKeepsItsType()
        Dim config = WriteConfig("TypeROI: 1", "BeginROI", "0, 0", "100, 0", "100, 50", "EndROI")
        Try
            Dim cfg As New AlprConfigDoc()
            cfg.Load(config)
            Assert.Equal(AlprConfigDoc.EnumTypeROI.ROI_ALPR, cfg.TypeROI)
            Assert.Equal({0, 0, 101, 51}, {cfg.NLeft, cfg.Ntop, cfg.NWidth, cfg.NHeight})
        Finally
            File.Delete(config)
        End Try
    End Sub

End Class
