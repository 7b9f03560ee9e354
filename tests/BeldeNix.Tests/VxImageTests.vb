Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports BeldeNix
Imports TorneRo
Imports Xunit

Public Class VxImageTests

    ' An even width whose RGB rows (198 bytes) need padding in a Windows bitmap.
    Private Const W As Integer = 66
    Private Const H As Integer = 34
    Private Shared ReadOnly Quadrants As Color() = {Color.Red, Color.Blue, Color.Lime, Color.White}
    Private Shared ReadOnly GrayQuadrants As Color() = {Gray(40), Gray(90), Gray(160), Gray(230)}
    Private Const RGB As VxImage.ImageType = VxImage.ImageType.VX_RGB
    Private Const JPEG As VxImage.ImageType = VxImage.ImageType.VX_JPEG
    Private Const GRAY8 As VxImage.ImageType = VxImage.ImageType.VX_GRAY8

    Private Shared Function Gray(value As Integer) As Color
        Return Color.FromArgb(value, value, value)
    End Function

    ' Quadrants, in reading order: red, blue / lime, white.
    Private Shared Function At(x As Integer, y As Integer, Optional colors As Color() = Nothing) As Color
        Return If(colors, Quadrants)(If(y < H \ 2, 0, 2) + If(x < W \ 2, 0, 1))
    End Function

    Private Shared Function Pattern(Optional bgr As Boolean = False, Optional bottom_up As Boolean = False) As Byte()
        Dim data(3 * W * H - 1) As Byte
        For y = 0 To H - 1
            For x = 0 To W - 1
                Dim c = At(x, If(bottom_up, H - 1 - y, y))
                Dim i = 3 * (y * W + x)
                data(i) = If(bgr, c.B, c.R)
                data(i + 1) = c.G
                data(i + 2) = If(bgr, c.R, c.B)
            Next
        Next
        Return data
    End Function

    Private Shared Function PatternBitmap() As Bitmap
        Dim bmp As New Bitmap(W, H, PixelFormat.Format24bppRgb)
        For y = 0 To H - 1
            For x = 0 To W - 1
                bmp.SetPixel(x, y, At(x, y))
            Next
        Next
        Return bmp
    End Function

    Private Shared Function Encoded(format As ImageFormat) As Byte()
        Using bmp = PatternBitmap(), stream As New MemoryStream()
            bmp.Save(stream, format)
            Return stream.ToArray()
        End Using
    End Function

    Private Shared Function PixelAt(img As VxImage, x As Integer, y As Integer) As Color
        Dim pixels = img.GetImageBytesAs(RGB)
        Dim i = 3 * (y * img.Width + x)
        Return Color.FromArgb(pixels(i), pixels(i + 1), pixels(i + 2))
    End Function

    Private Shared Sub AssertColor(expected As Color, actual As Color, tolerance As Integer)
        Assert.True(Math.Abs(CInt(expected.R) - actual.R) <= tolerance AndAlso Math.Abs(CInt(expected.G) - actual.G) <= tolerance AndAlso
                    Math.Abs(CInt(expected.B) - actual.B) <= tolerance, $"expected {expected}, got {actual}")
    End Sub

    ' Compares the centre of each quadrant, in reading order.
    Private Shared Sub AssertQuadrants(img As VxImage, tolerance As Integer, ParamArray colors As Color())
        Dim k = 0
        For Each y In {img.Height \ 4, 3 * img.Height \ 4}
            For Each x In {img.Width \ 4, 3 * img.Width \ 4}
                AssertColor(colors(k), PixelAt(img, x, y), tolerance)
                k += 1
            Next
        Next
    End Sub

    <Fact>
    Public Sub RawBuffersOfEachLayoutGiveThePictureTheyHold()
        AssertQuadrants(VxImage.vxCreateFromRGB(Pattern(), W, H, 1, False, 100, RGB), 0, Quadrants)
        AssertQuadrants(VxImage.vxCreateFromRGB(Pattern(bottom_up:=True), W, H, 1, True, 100, RGB), 0, Quadrants)
        AssertQuadrants(VxImage.vxCreateFromBGR(Pattern(bgr:=True), W, H, 1, False, 100, RGB, 0, Nothing), 0, Quadrants)
        Using bmp = PatternBitmap()
            AssertQuadrants(VxImage.vxCreateFromBitmap(bmp, 1, 100, RGB, 0, Nothing), 0, Quadrants)
        End Using

        ' A DirectShow RGB24 buffer is bottom-up BGR; Y800 is top-down gray.
        Dim frame As New VideoFrame()
        frame.SetInfo(Pattern(True, True), W, H, 5, True, 0, VideoFormatGuid.BGR24, False)
        Dim from_frame = VxImage.vxCreateFromVideoFrame(frame, 100, RGB)
        Assert.Equal(5L, from_frame.GetTimeStamp)
        AssertQuadrants(from_frame, 0, Quadrants)

        Dim gray(W * H - 1) As Byte
        For i = 0 To gray.Length - 1
            gray(i) = At(i Mod W, i \ W, GrayQuadrants).R
        Next
        AssertQuadrants(VxImage.vxCreateFromGray8(gray, W, H, 1, False, 100, RGB), 0, GrayQuadrants)
        AssertQuadrants(VxImage.vxCreateFromGuid(gray, VideoFormatGuid.Y800, W, H, 1, 100, RGB, 0, Nothing), 0, GrayQuadrants)

        ' YUY2: Y0 U Y1 V per pixel pair (full-range BT.601).
        Dim yuy2(2 * W * H - 1) As Byte
        Dim clip = Function(v As Double) CByte(Math.Min(255, v))
        For i = 0 To W * H - 1 Step 2
            Dim c = At(i Mod W, i \ W)
            yuy2(2 * i) = clip(0.299 * c.R + 0.587 * c.G + 0.114 * c.B)
            yuy2(2 * i + 1) = clip(128 - 0.168736 * c.R - 0.331264 * c.G + 0.5 * c.B)
            yuy2(2 * i + 2) = yuy2(2 * i)
            yuy2(2 * i + 3) = clip(128 + 0.5 * c.R - 0.418688 * c.G - 0.081312 * c.B)
        Next
        AssertQuadrants(VxImage.vxCreateFromYUY2(yuy2, W, H, 1, 100, RGB, 0, Nothing), 2, Quadrants)
        Assert.Equal(yuy2(0), VxImage.vxCreateFromGuid(yuy2, VideoFormatGuid.YUY2, W, H, 1, 100, GRAY8, 0, Nothing).GetImageBytes(0))
        Assert.Null(VxImage.vxCreateFromGuid(gray, Guid.Empty, W, H, 1, 100, RGB, 0, Nothing))
    End Sub

    <Fact>
    Public Sub EncodedImagesAreReadByTheirSignatureAndOthersRefused()
        Dim from_jpeg = VxImage.vxCreateFromImage(Encoded(ImageFormat.Jpeg), 7)
        Assert.Equal(JPEG, from_jpeg.GetImageType)
        Assert.Equal(New Size(W, H), New Size(from_jpeg.Width, from_jpeg.Height))
        AssertQuadrants(from_jpeg, 40, Quadrants)
        AssertQuadrants(VxImage.vxCreateFromImage(Encoded(ImageFormat.Bmp), 7, 100, RGB), 0, Quadrants)

        ' A camera's MJPEG frame is kept as it came.
        Dim frame As New VideoFrame()
        frame.SetInfo(Encoded(ImageFormat.Jpeg), W, H, 5, True, 0, VideoFormatGuid.MJPEG, False)
        Dim mjpeg = VxImage.vxCreateFromVideoFrame(frame, 100)
        Assert.Equal(frame.Image, mjpeg.GetImageBytes)
        AssertQuadrants(mjpeg, 40, Quadrants)

        Assert.Null(VxImage.vxCreateFromImage(Encoded(ImageFormat.Gif), 7, 100, RGB))
        Assert.Null(VxImage.vxCreateFromImage({1, 2, 3, 4}, 7, 100, RGB))
    End Sub

    <Fact>
    Public Sub ConvertsBetweenJpegRgbAndGray()
        Dim rgb_image = VxImage.vxCreateFromRGB(Pattern(), W, H, 3, False, 100, RGB)
        Dim luma = {Gray(76), Gray(29), Gray(150), Gray(255)}
        Dim gray_from_rgb = rgb_image.ConvertTo(GRAY8)
        Assert.Equal(W * H + 1, gray_from_rgb.GetImageLength)
        AssertQuadrants(gray_from_rgb, 1, luma)
        Assert.False(rgb_image.IsGrayScale())

        Dim jpeg_image = rgb_image.ConvertTo(JPEG, 90)
        Assert.Equal({&HFF, &HD8}, jpeg_image.GetImageBytes.Take(2).Select(Function(b) CInt(b)))
        Assert.Equal(3L, jpeg_image.GetTimeStamp)
        AssertQuadrants(jpeg_image, 40, Quadrants)
        AssertQuadrants(jpeg_image.ConvertTo(GRAY8), 8, luma)

        Dim gray_jpeg = gray_from_rgb.ConvertTo(JPEG, 90)
        Assert.True(gray_jpeg.IsGrayScale())
        AssertQuadrants(gray_jpeg, 8, luma)

        ' A 2 x 2 image at quality 100, whose JPEG headers alone outgrow its raw size, still encodes.
        Dim tiny = VxImage.vxCreateFromRGB(Pattern().Take(12).ToArray(), 2, 2, 3, False, 100, JPEG)
        Assert.Equal({2, 2}, {tiny.Width, tiny.Height})
        Assert.Equal(JPEG, tiny.ConvertTo(GRAY8).ConvertTo(JPEG, 100).GetImageType)

        Using bmp = rgb_image.CreateBitmapWrapper()
            Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(W - 1, 0).ToArgb())
            Assert.Equal(Color.Lime.ToArgb(), bmp.GetPixel(0, H - 1).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub CropsScalesAndRotates()
        Dim img = VxImage.vxCreateFromRGB(Pattern(), W, H, 1, False, 100, RGB)

        Dim region = img.CreateImageRegion(New Rectangle(W \ 2, 0, W \ 2, H \ 2), RGB)
        Assert.Equal(New Size(W \ 2, H \ 2), New Size(region.Width, region.Height))
        AssertColor(Color.Blue, PixelAt(region, 0, 0), 0)
        AssertColor(Color.Blue, PixelAt(region, W \ 2 - 1, H \ 2 - 1), 0)

        Dim half = img.ScaleImage(50)
        Assert.Equal(New Size(W \ 2, H \ 2), New Size(half.Width, half.Height))
        AssertQuadrants(half, 0, Quadrants)

        ' Clockwise: the left column becomes the top row.
        Dim quarter = img.RotateImage(90)
        Assert.Equal(New Size(H, W), New Size(quarter.Width, quarter.Height))
        AssertQuadrants(quarter, 0, Color.Lime, Color.Red, Color.White, Color.Blue)
        AssertQuadrants(img.RotateImage(180), 0, Color.White, Color.Lime, Color.Blue, Color.Red)
        Dim three_quarters = img.ConvertTo(JPEG).RotateImage(270)
        Assert.Equal(JPEG, three_quarters.GetImageType)
        AssertQuadrants(three_quarters, 40, Color.Blue, Color.White, Color.Red, Color.Lime)

        ' A JPEG whose declared size differs from its header cannot be decoded.
        Dim wrong_size = VxImage.vxCreateFromJPEG(img.GetImageBytesAs(JPEG), W + 2, H)
        Assert.Throws(Of VxImageException)(Function() wrong_size.CreateImageRegion(New Rectangle(0, 0, 4, 4), RGB))
    End Sub

    <Fact>
    Public Sub DrawsOverlayAndSavesTheImage()
        Dim img = VxImage.vxCreateFromRGB(Pattern(), W, H, 1, False, 100, RGB, 2, {9, 8})
        Dim square = {New Point(40, 20), New Point(60, 20), New Point(60, 30), New Point(40, 30)}
        Dim overlay As VxImage
        Using font As New Font(FontFamily.GenericSansSerif, 8)
            overlay = img.AddOverlay(1, {"AB1"}, {New Point(3, 3)}, font, Color.Black, Color.Yellow, 100, RGB,
                                     New List(Of Point()) From {square}, Color.Black, 1)
        End Using
        AssertColor(Color.Yellow, PixelAt(overlay, 2, 2), 0)
        Assert.True(PixelAt(overlay, 50, 20).R < 128)
        AssertColor(Color.White, PixelAt(overlay, 50, 25), 0)
        Assert.Equal(2, overlay.GetNumBytesReserved)
        Assert.Equal({CByte(9), CByte(8)}, overlay.GetReservedData)

        Dim file_name = Path.Combine(Path.GetTempPath(), $"beldenix-{Guid.NewGuid()}.jpg")
        Try
            Assert.True(overlay.ConvertTo(JPEG).Save(file_name))
            Dim reread = VxImage.vxCreateFromImage(File.ReadAllBytes(file_name), 0, 100, RGB)
            AssertColor(Color.Yellow, PixelAt(reread, 2, 2), 40)
            AssertColor(Color.Blue, PixelAt(reread, 3 * W \ 4, H \ 4), 40)
        Finally
            File.Delete(file_name)
        End Try
    End Sub

End Class
