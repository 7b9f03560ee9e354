Imports System.Drawing
Imports BeldeNix
Imports SyriRen
Imports Xunit

Public Class MessageTests

    ' A character outside Latin-1: the narrow text carries "?", only the wide-char item the real one.
    Friend Shared ReadOnly WidePlate As String = ChrW(&H4EAC) & "A123"

    Friend Shared Function Image(time_stamp As Long, Optional reserved As Byte() = Nothing) As VxImage
        Dim rgb(64 * 32 * 3 - 1) As Byte
        For i = 0 To rgb.Length - 1
            rgb(i) = CByte(i Mod 251)
        Next
        Return VxImage.vxCreateFromRGB(rgb, 64, 32, time_stamp, False, 90, VxImage.ImageType.VX_JPEG,
                                       If(reserved Is Nothing, 0, reserved.Length), reserved)
    End Function

    Friend Shared Function SamplePlate() As AlprPlate
        Dim plate As New AlprPlate(63800000000000L) With {
            .PlateNumber = WidePlate, .NumCharacters = 5, .PlateCountry = "CHN", .RoiId = 2,
            .GlobalConfidence = 91.5, .AvgDigitsHeight = 22.25, .ProcessingTimeOCR = 14.5,
            .PlatePosition = {10, 20, 110, 60}, .ImageOcr = Image(111, {1, 2, 3}), .ImageEnvironment = Image(222),
            .VehicleDirection = TypeVehicleDirection.R2L_OUTBOUND, .MultiplateRate = 3, .Signaled = True,
            .PlateRegion = "Beijing", .PlateCategory = "TAXI", .VehicleMake = "SEAT", .VehicleModel = "IBIZA",
            .VehicleColor = "RED", .VehicleSpeed = 87.5}
        For i = 0 To 4
            plate.SetCharacterConfidence(i, 90 + i)
        Next
        Return plate
    End Function

    Private Shared Function RoundTrip(msg As MsgBase) As MsgBase
        Dim bytes = MsgBase.Encode(msg)
        Assert.True(MsgBase.EndsWithTailHeader(bytes, bytes.Length))
        Return MsgBase.Decode(bytes, bytes.Length)
    End Function

    <Fact>
    Public Sub PlateRoundTripsWithImagesAndReservedData()
        Dim decoded = DirectCast(RoundTrip(New MsgPlate(7, SamplePlate())), MsgPlate)
        Dim p = decoded.ToAlprPlate()

        Assert.Equal(7, p.AlprId)
        Assert.Equal(63800000000000L, p.TimeStamp)
        Assert.Equal(WidePlate, p.PlateNumber)
        Assert.Equal("CHN", p.PlateCountry)
        Assert.Equal(2, p.RoiId)
        Assert.Equal(91.5, p.GlobalConfidence)
        Assert.Equal(22.25, p.AvgDigitsHeight)
        Assert.Equal(14.5, p.ProcessingTimeOCR)
        Assert.Equal(5, p.NumCharacters)
        Assert.Equal(94.0F, p.GetCharacterConfidence(4))
        Assert.Equal({10, 20, 110, 60}, p.PlatePosition)
        Assert.Equal(TypeVehicleDirection.R2L_OUTBOUND, p.VehicleDirection)
        Assert.Equal(3, p.MultiplateRate)
        Assert.True(p.Signaled)
        Assert.Equal({"Beijing", "TAXI", "SEAT", "IBIZA", "RED"}, {p.PlateRegion, p.PlateCategory, p.VehicleMake, p.VehicleModel, p.VehicleColor})
        Assert.Equal(87.5, p.VehicleSpeed)
        Assert.Equal(111L, p.ImageOcr.GetTimeStamp)
        Assert.Equal(New Size(64, 32), New Size(p.ImageOcr.Width, p.ImageOcr.Height))
        Assert.Equal({CByte(1), CByte(2), CByte(3)}, p.ImageOcr.GetReservedData)
        Assert.Equal(222L, p.ImageEnvironment.GetTimeStamp)
        Assert.False(decoded.IsInBlacklist)
        Assert.Equal("", decoded.WhitelistMessage)
    End Sub

    <Fact>
    Public Sub PlateWhoseCountDiffersFromItsTextRoundTrips()
        Dim plate = SamplePlate()
        plate.NumCharacters = 3
        Dim p = DirectCast(RoundTrip(New MsgPlate(7, plate)), MsgPlate).ToAlprPlate()
        Assert.Equal(WidePlate, p.PlateNumber)
        Assert.Equal("CHN", p.PlateCountry)
        Assert.Equal({10, 20, 110, 60}, p.PlatePosition)
        Assert.Equal(87.5, p.VehicleSpeed)
    End Sub

    <Fact>
    Public Sub RunnerRecordWithShortBoxEncodes()
        ' The runner's record for a signaled read without a plate has a one-element box.
        Dim none As New AlprPlate(1) With {.PlateNumber = "NONE", .NumCharacters = 4, .PlateCountry = "UNK", .PlatePosition = {5}}
        Dim p = DirectCast(RoundTrip(New MsgPlate(1, none)), MsgPlate).ToAlprPlate()
        Assert.Equal({5, 0, 0, 0}, p.PlatePosition)
        Assert.Equal("NONE", p.PlateNumber)
        Assert.Null(p.ImageOcr)
    End Sub

    <Fact>
    Public Sub OtherKindsRoundTrip()
        Dim text = DirectCast(RoundTrip(New MsgString(TypeNetMessage.MSGIN_GET_VIDEO_ALPR_FPS, "12,5") With {.AlprId = 3}), MsgString)
        Assert.Equal(TypeNetMessage.MSGIN_GET_VIDEO_ALPR_FPS, text.GetMessageType)
        Assert.Equal("12,5", text.InfoMessage)
        Assert.Equal(3, text.AlprId)

        Dim code = RoundTrip(New MsgCode(TypeNetMessage.MSGIN_STOP_ENGINE))
        Assert.IsType(Of MsgCode)(code)
        Assert.Equal(TypeNetMessage.MSGIN_STOP_ENGINE, code.GetMessageType)

        Dim sent = Image(42)
        Dim frame = DirectCast(RoundTrip(New MsgFrame(TypeNetMessage.MSGOUT_REQ_FRAME, sent)), MsgFrame)
        Assert.Equal(42L, frame.FrameImage.GetTimeStamp)
        Assert.Equal(64, frame.FrameImage.Width)
        Assert.Equal(sent.GetImageBytes, frame.FrameImage.GetImageBytes)

        Dim get_frame = DirectCast(RoundTrip(New MsgGetFrame(123456789012L, True)), MsgGetFrame)
        Assert.Equal(123456789012L, get_frame.GetTimeStamp)
        Assert.True(get_frame.IsAlprCamera)
    End Sub

    <Theory>
    <InlineData(0, "Invalid 'begin message' header")>
    <InlineData(4, "Invalid 'message type'")>
    <InlineData(12, "")>
    <InlineData(-4, "Invalid 'end message' header")>
    Public Sub BadFrameDecodesToErrorMessage(corrupt_at As Integer, expected As String)
        ' Byte 12 is the text length, which then points past the frame.
        Dim bytes = MsgBase.Encode(New MsgString(TypeNetMessage.MSGOUT_MESSAGE, "x"))
        If (corrupt_at < 0) Then corrupt_at += bytes.Length
        bytes(corrupt_at) = bytes(corrupt_at) Xor CByte(&HFF)

        Dim msg = MsgBase.Decode(bytes, bytes.Length)
        Assert.Equal(TypeNetMessage.MSGOUT_ERROR, msg.GetMessageType)
        Assert.Contains(expected, DirectCast(msg, MsgString).InfoMessage)
    End Sub

    <Fact>
    Public Sub PointsListPolygonRules()
        Dim square As New PointsList() With {.Id = 4}
        square.AddPoint(10, 10)
        square.AddPoint(50, 10)
        square.AddPoint(50, 50)
        square.AddPoint(10, 50)
        Assert.True(square.TestPointInside(30, 30))
        Assert.True(square.TestPointInside(50, 50))
        Assert.False(square.TestPointInside(60, 30))
        Assert.False(square.TestPointInside(30, 5))
        Assert.False(New PointsList().TestPointInside(0, 0))

        Dim copy = DirectCast(square.Clone(), PointsList)
        Assert.Equal(4, copy.Id)
        Assert.Equal({10, 10, 50, 10, 50, 50, 10, 50}, copy.GetArray())
        copy.NormalizeToScreen(40, 40)
        Assert.Equal(New Point(9, 9), copy(0))
        Assert.Equal(New Point(39, 39), copy(2))
        Assert.Equal(New Point(10, 10), square(0))
    End Sub
End Class
