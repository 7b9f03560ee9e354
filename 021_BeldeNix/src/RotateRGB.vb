''' <summary>
''' Rotates packed RGB pixels by an angle in degrees, clockwise as seen on screen, about the point
''' (center_x, center_y). The result is sized to the bounding box of the rotated image, so 90 and 270
''' swap width and height; what no source pixel covers stays black.
''' </summary>
Friend Class RotateRGB

    Public image_rotated As Byte()
    Public width As Int32
    Public height As Int32

    Public Sub New(ByVal rgb As Byte(),
                   ByVal image_width As Int32, ByVal image_height As Int32,
                   ByVal angle As Single,
                   ByVal center_x As Int32, ByVal center_y As Int32)
        ' Rounded so that quarter turns map whole pixels exactly.
        Dim cos As Double = Math.Round(Math.Cos(angle * Math.PI / 180), 12)
        Dim sin As Double = Math.Round(Math.Sin(angle * Math.PI / 180), 12)

        Dim corners_x As Int32() = {0, image_width, 0, image_width}
        Dim corners_y As Int32() = {0, 0, image_height, image_height}
        Dim min_x As Double = Double.MaxValue, max_x As Double = Double.MinValue
        Dim min_y As Double = Double.MaxValue, max_y As Double = Double.MinValue
        For i = 0 To 3
            Dim dx As Double = corners_x(i) - center_x
            Dim dy As Double = corners_y(i) - center_y
            min_x = Math.Min(min_x, dx * cos - dy * sin)
            max_x = Math.Max(max_x, dx * cos - dy * sin)
            min_y = Math.Min(min_y, dx * sin + dy * cos)
            max_y = Math.Max(max_y, dx * sin + dy * cos)
        Next i

        width = CInt(Math.Round(max_x - min_x))
        height = CInt(Math.Round(max_y - min_y))
        Dim buffer(3 * width * height) As Byte

        ' Each target pixel centre is turned back onto the source.
        For y = 0 To height - 1
            For x = 0 To width - 1
                Dim rx As Double = min_x + x + 0.5
                Dim ry As Double = min_y + y + 0.5
                Dim src_x As Int32 = CInt(Math.Floor(center_x + rx * cos + ry * sin))
                Dim src_y As Int32 = CInt(Math.Floor(center_y - rx * sin + ry * cos))
                If src_x >= 0 AndAlso src_x < image_width AndAlso src_y >= 0 AndAlso src_y < image_height Then
                    Dim src As Int32 = 3 * (src_y * image_width + src_x)
                    Dim dst As Int32 = 3 * (y * width + x)
                    buffer(dst) = rgb(src)
                    buffer(dst + 1) = rgb(src + 1)
                    buffer(dst + 2) = rgb(src + 2)
                End If
            Next x
        Next y

        image_rotated = buffer
    End Sub

End Class
