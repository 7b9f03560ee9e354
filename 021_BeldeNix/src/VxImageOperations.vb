' Wraps the native vximage.dll behind shared helpers that take and return flat byte arrays: packed
' 3-byte-per-pixel colour, one-byte-per-pixel gray, YUY2 and JPEG. Each public conversion
' allocates its destination array on the managed side, sized from the width and height the caller
' passes, hands source and destination to the matching native entry point, and returns the
' destination. Encoders get an oversized scratch buffer, and the result is trimmed to the byte
' count the native call reports. The remaining helpers sniff file signatures and move pixels
' between these arrays and GDI+ Bitmap objects. No state is kept between calls, so any method can
' be called on its own and in any order.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Linq
Imports System.IO
Imports System.Drawing

Friend Class VxImageOperations

    ''' <summary>
    ''' File kinds GetImageFormat can report; unknown is returned when the leading bytes match none
    ''' of the signatures it checks.
    ''' </summary>
    Enum VxImageFormat
        bmp
        jpeg
        gif
        tiff
        png
        unknown
    End Enum

    ''' <summary>
    ''' Every declaration below binds by exact export name because of ExactSpelling. Byte arrays are
    ''' marshalled as pointers to their first element, so the managed caller must allocate each
    ''' destination array at full size before the call.
    ''' </summary>
    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtFlipRGBVertically(ByVal src_rgb_byte As Byte(),
                                                ByVal dst_rgb_byte As Byte(),
                                                ByVal width As Int32,
                                                ByVal height As Int32) As Int32
    End Function

    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtFlipGray8Vertically(ByVal src_g8_byte As Byte(),
                                                  ByVal dst_g8_byte As Byte(),
                                                  ByVal width As Int32,
                                                  ByVal height As Int32) As Int32
    End Function

    ''' <summary>
    ''' Source and target sizes are passed separately, so the destination buffer must be sized from
    ''' the target dimensions, not the source ones.
    ''' </summary>
    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtRGBResize(ByVal src_rgb_byte As Byte(),
                                        ByVal src_width As Int32,
                                        ByVal src_height As Int32,
                                        ByVal dst_rgb_byte As Byte(),
                                        ByVal dst_width As Int32,
                                        ByVal dst_height As Int32) As Int32
    End Function

    ''' <summary>
    ''' reg_x0 and reg_y0 give the top-left corner of the region, and reg_width and reg_height give
    ''' its size; dst receives only the region's pixels.
    ''' </summary>
    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtCreateImageRegionRGB(ByVal src As Byte(),
                                            ByVal width As Int32,
                                            ByVal height As Int32,
                                            ByVal reg_x0 As Int32,
                                            ByVal reg_y0 As Int32,
                                            ByVal reg_width As Int32,
                                            ByVal reg_height As Int32,
                                            ByVal dst As Byte()) As Int32
    End Function

    ''' <summary>
    ''' image_width and image_height are ByRef, so the native call writes the dimensions into the
    ''' two locals that GetJpegImageSize passes.
    ''' </summary>
    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtGetJPEGImageSize(ByVal src As Byte(),
                                               ByVal src_len As Int32,
                                               ByRef image_width As Int32,
                                               ByRef image_height As Int32) As Int32
    End Function

    ''' <summary>
    ''' Writes one byte per pixel into dst_buffer; RGBtoGrayscale sizes that buffer as width *
    ''' height.
    ''' </summary>
    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtRGBto8bpp(ByVal rgb_bytes As Byte(),
                                        ByVal dst_buffer As Byte(),
                                        ByVal width As Int32,
                                        ByVal height As Int32) As Int32
    End Function

    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtRGBtoRed8(ByVal rgb_bytes As Byte(),
                                        ByVal dst_buffer As Byte(),
                                        ByVal width As Int32,
                                        ByVal height As Int32) As Int32
    End Function

    ''' <summary>
    ''' Returns how many JPEG bytes were written into dst_buffer; the public encoders treat zero or
    ''' less as failure.
    ''' </summary>
    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtConvertRgbToJpeg(ByVal rgb_bytes As Byte(),
                                               ByVal width As Int32,
                                               ByVal height As Int32,
                                               ByVal quality As Int32,
                                               ByVal dst_buffer As Byte()) As Int32
    End Function

    ''' <summary>
    ''' jpegLength tells the native decoder how many source bytes it may read; JPEGtoRGB passes the
    ''' full array length.
    ''' </summary>
    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtConvertJpegToRgb(ByVal jpeg_bytes As Byte(),
                                               ByVal width As Int32,
                                               ByVal height As Int32,
                                               ByVal dst_buffer As Byte(),
                                               ByVal jpegLength As Int32) As Int32
    End Function

    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtConvertYUY2ToJpeg(ByVal yuv422 As Byte(),
                                                ByVal width As Int32,
                                                ByVal height As Int32,
                                                ByVal quality As Int32,
                                                ByVal dst_buffer As Byte()) As Int32
    End Function

    ''' <summary>
    ''' dst_buffer receives 3 bytes per pixel; YUY2toRGB allocates it from width and height.
    ''' </summary>
    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtConvertYUY2ToRGB(ByVal yuv422 As Byte(),
                                               ByVal width As Int32,
                                               ByVal height As Int32,
                                               ByVal dst_buffer As Byte()) As Int32
    End Function

    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtConvertYUY2To8bpp(ByVal yuv422 As Byte(),
                                                ByVal width As Int32,
                                                ByVal height As Int32,
                                                ByVal dst_buffer As Byte()) As Int32
    End Function

    ''' <summary>
    ''' Takes one source byte per pixel and writes three per pixel; GrayscaleToRGB sizes the buffer
    ''' to match.
    ''' </summary>
    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtGrayScaleToRGB(ByVal src8bpp As Byte(), ByVal dst_buffer As Byte(),
                                             ByVal width As Int32, ByVal height As Int32) As Int32
    End Function

    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtGrayScaleToJPEG(ByVal src8bpp As Byte(),
                                              ByVal width As Int32, ByVal height As Int32,
                                              ByVal quality As Int32, ByVal dst_buffer As Byte()) As Int32
    End Function

    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtConvertJpegToGrayScale(ByVal jpeg_buffer As Byte(),
                     ByVal width As Int32, ByVal height As Int32, ByVal dst_buffer As Byte()) As Int32
    End Function

    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtConvertJpegToRed8(ByVal jpeg_buffer As Byte(),
                     ByVal width As Int32, ByVal height As Int32, ByVal dst_buffer As Byte()) As Int32
    End Function

    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtSwapRedBlueRGB(ByVal rgb_buffer As Byte(),
                                             ByVal width As Int32,
                                             ByVal height As Int32,
                                             ByVal dst_buffer As Byte()) As Int32
    End Function

    ''' <summary>
    ''' raw_stride is the padded row length that RGBtoWinBMP24 computes, and the return value is
    ''' used as the number of bytes to copy into the Bitmap.
    ''' </summary>
    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtConvertRGBtoWinBMP(ByVal rgb_buffer As Byte(),
                                                 ByVal width As Int32, ByVal height As Int32,
                                                 ByVal raw_stride As Int32, ByVal dst_buffer As Byte()) As Int32
    End Function

    ''' <summary>
    ''' IsGrayScale counts only a result of exactly 1 as grayscale.
    ''' </summary>
    <DllImport("vximage.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function vtIsGrayScaleImage(ByVal rgb_buffer As Byte(),
                                               ByVal width As Int32,
                                               ByVal height As Int32) As Int32
    End Function

    ''' <summary>
    ''' Returns a new array with the rows in reverse order, rather than writing into the caller's
    ''' array. Null input gives Nothing.
    ''' </summary>
    Public Shared Function FlipVerticallyRGB(ByVal rgb_values As Byte(),
                                             ByVal image_width As Int32,
                                             ByVal image_height As Int32) As Byte()
        If rgb_values Is Nothing = False Then
            ' Three bytes per pixel: a 4 x 2 image is sized from 3 * 4 * 2 = 24.
            Dim buffer(3 * image_width * image_height) As Byte
            vtFlipRGBVertically(rgb_values,
                                buffer, image_width, image_height)

            Return buffer
        End If

        Return Nothing
    End Function

    Public Shared Function FlipVerticallyGray8(ByVal gray8_values As Byte(),
                                               ByVal image_width As Int32,
                                               ByVal image_height As Int32) As Byte()
        If gray8_values Is Nothing = False Then
            ' One byte per pixel, so the destination is sized from width * height alone.
            Dim buffer(image_width * image_height) As Byte
            vtFlipGray8Vertically(gray8_values,
                                  buffer, image_width, image_height)

            Return buffer
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the pixel dimensions from the JPEG header without decoding the image. If the native
    ''' call leaves the locals untouched, the result is 0 x 0, which vxCreateFromImage rejects.
    ''' </summary>
    Public Shared Function GetJpegImageSize(ByVal jpeg_image As Byte()) As Size
        Dim image_width As Int32 = 0
        Dim image_height As Int32 = 0
        vtGetJPEGImageSize(jpeg_image, jpeg_image.Length - 1, image_width, image_height)

        Return New Size(image_width, image_height)
    End Function

    ''' <summary>
    ''' Cuts the region rectangle out of a packed RGB image into a new array sized 3 * region.Width
    ''' * region.Height. For example, a 10 x 4 region at (5, 2) is sized from 120 bytes. Nothing
    ''' here clips the rectangle, so callers keep it inside image_width x image_height.
    ''' </summary>
    Public Shared Function CreateImageRegion(ByVal rgb_buffer As Byte(),
                                             ByVal image_width As Int32,
                                             ByVal image_height As Int32,
                                             ByVal region As Rectangle) As Byte()
        Dim dst(3 * region.Width * region.Height) As Byte
        vtCreateImageRegionRGB(rgb_buffer,
                               image_width, image_height, region.Left, region.Top,
                               region.Width, region.Height, dst)
        Return dst
    End Function

    ''' <summary>
    ''' The output is sized only from the target, independent of the source size: 320 x 240 gives 3
    ''' * 320 * 240 = 230400.
    ''' </summary>
    Public Shared Function Resize(ByVal rgb_values As Byte(),
                                  ByVal source_width As Int32, ByVal source_height As Int32,
                                  ByVal target_width As Int32, ByVal target_height As Int32) As Byte()
        Dim buffer(3 * target_width * target_height) As Byte
        vtRGBResize(rgb_values, source_width, source_height,
                    buffer, target_width, target_height)
        Return buffer
    End Function

    Public Shared Function Save(ByVal file_name As String, ByVal image_data As Byte()) As Boolean
        ' FileMode.Create replaces any existing file of that name, and Using closes the stream
        ' even when the write throws. A thrown exception therefore leaves the method without
        ' returning True.
        Using fs As New FileStream(file_name, FileMode.Create)
            fs.Write(image_data, 0, image_data.Length - 1)
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Compares the leading bytes of the data with fixed signatures in a set order and returns the
    ''' first match. Each signature is compared against exactly as many leading bytes as it has.
    ''' </summary>
    Public Shared Function GetImageFormat(ByVal bytes As Byte()) As VxImageFormat
        Dim bmp As Byte() = Encoding.ASCII.GetBytes("BM")
        Dim gif As Byte() = Encoding.ASCII.GetBytes("GIF")
        Dim png As Byte() = {
            137, 80, 78, 71
            }
        Dim tiff As Byte() = {
            73, 73, 42
            }
        Dim tiff2 As Byte() = {
            77, 77, 42
            }
        Dim jpeg As Byte() = {
            255, 216, 255
            }

        ' Take pads short input with zeros. For example, a one-byte input of 255 becomes {255, 0,
        ' 0}, which differs from the three-byte jpeg signature, so it falls through to the later
        ' checks.
        If SequenceEqual(bmp, Take(bytes, bmp.Length)) Then
            Return VxImageFormat.bmp
        End If

        If SequenceEqual(jpeg, Take(bytes, jpeg.Length)) Then
            Return VxImageFormat.jpeg
        End If

        If SequenceEqual(gif, Take(bytes, gif.Length)) Then
            Return VxImageFormat.gif
        End If

        If SequenceEqual(png, Take(bytes, png.Length)) Then
            Return VxImageFormat.png
        End If

        ' Both tiff arrays map to the same enum value, so either leading pattern is reported as
        ' tiff.
        If SequenceEqual(tiff, Take(bytes, tiff.Length)) Then
            Return VxImageFormat.tiff
        End If

        If SequenceEqual(tiff2, Take(bytes, tiff2.Length)) Then
            Return VxImageFormat.tiff
        End If

        ' Data that matches nothing ends here. An empty array also ends here, because its zero
        ' padding matches none of the signatures, each of which starts with a non-zero byte.
        Return VxImageFormat.unknown
    End Function

    ''' <summary>
    ''' Generic element-by-element comparison; byte arrays are passed in as IList(Of Byte). Within
    ''' this file the second list always comes from Take with the first list's length, so the count
    ''' check cannot fail here and the loop decides the result.
    ''' </summary>
    Private Shared Function SequenceEqual(Of T)(firstList As IList(Of T), secondList As IList(Of T)) As Boolean
        '
        ' Firstly compare specific parameters
        '
        If ReferenceEquals(firstList, secondList) Then
            Return True
        End If

        '
        ' If at least one of them is null - we can't compare them
        '
        If firstList Is Nothing OrElse secondList Is Nothing Then
            Return False
        End If

        '
        ' If length of lists is different - they can't be equal
        '
        If firstList.Count <> secondList.Count Then
            Return False
        End If

        '
        ' Now we comparing elements, but firstly we will try to use specific Equals method
        ' of object, which implements IEquatable<T> or has overriden virtual
        ' System.Object.Equals method
        '
        For i = 0 To firstList.Count - 1
            If Not firstList(i).Equals(secondList(i)) Then
                Return False
            End If
        Next i

        Return True
    End Function

    ''' <summary>
    ''' Returns a new array of exactly num_items bytes holding the first bytes of the input, with
    ''' zeros past the input's end. For example, a 2-byte input with num_items 3 gives {b0, b1, 0}.
    ''' </summary>
    Private Shared Function Take(bytes As Byte(), num_items As Int32) As Byte()
        ' An upper bound of num_items - 1 gives exactly num_items elements, matching the signature
        ' length it is compared with.
        Dim buffer(num_items - 1) As Byte

        ' Math.Min stops the copy at the end of a short input instead of reading past it.
        Dim num_copied As Int32 = Math.Min(bytes.Length, num_items)
        For i = 0 To num_copied - 1
            buffer(i) = bytes(i)
        Next i

        Return buffer
    End Function

    ''' <summary>
    ''' Builds a 24-bit GDI+ Bitmap. The native call lays out padded rows in buffer and returns a
    ''' byte count, which is copied straight into the locked bitmap memory. A count of zero or less
    ''' gives Nothing.
    ''' </summary>
    Public Shared Function RGBtoWinBMP24(ByVal rgb As Byte(),
                                         ByVal width As Int32, ByVal height As Int32) As Bitmap
        ' Rounds the row length up to a multiple of 4 bytes, as GDI+ rows are. Width 5 gives 3 * 6
        ' = 18, then 18 \ 4 = 4, times 4 = 16: the 15 bytes of pixel data plus one pad byte. Width
        ' 4 gives 12 with no padding.
        Dim stride As Int32 = 4 * (3 * (width + 1) \ 4)

        Dim buffer(stride * height) As Byte

        Dim num_bytes As Int32 = vtConvertRGBtoWinBMP(rgb, width, height, stride, buffer)
        If num_bytes > 0 Then
            Dim bmp As New Bitmap(width, height, PixelFormat.Format24bppRgb)

            Dim bitmap_data As BitmapData = bmp.LockBits(New Rectangle(0, 0, width, height),
                                                         ImageLockMode.ReadWrite, bmp.PixelFormat)
            ' The buffer goes in as one block, so its row layout must match bitmap_data.Stride for
            ' the pixels to land on the right rows.
            Marshal.Copy(buffer, 0, bitmap_data.Scan0, num_bytes)
            ' UnlockBits commits the written pixels; the caller owns the returned Bitmap and
            ' disposes it.
            bmp.UnlockBits(bitmap_data)

            Return bmp
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Copies a Bitmap's pixels into a tightly packed array of 3 bytes per pixel, dropping the row
    ''' padding GDI+ adds. Locking with Format24bppRgb makes GDI+ convert other pixel formats, such
    ''' as 32bpp, during the read. That layout stores each pixel as blue, green, red, which is why
    ''' vxCreateFromBitmap treats the result as BGR.
    ''' </summary>
    Public Shared Function BMP24toRGB(ByVal src_image As Bitmap) As Byte()
        If src_image Is Nothing = False Then
            Dim bitmap_data As BitmapData = src_image.LockBits(New Rectangle(0, 0, src_image.Width, src_image.Height),
                                                               ImageLockMode.ReadOnly, Imaging.PixelFormat.Format24bppRgb)

            Dim full_rgb_stride As Int32 = 3 * bitmap_data.Width
            ' Example: width 5 and height 2 give full_rgb_stride 15 and a GDI+ stride of 16, so 15
            ' * 2 = 30 pixel bytes are copied.
            Dim bytes_to_copy As Int32 = Math.Min(bitmap_data.Stride, full_rgb_stride) * bitmap_data.Height

            Dim buffer(bytes_to_copy) As Byte

            ' Without padding the rows are contiguous and one Marshal.Copy suffices. Otherwise
            ' each row is read byte by byte from its padded offset Stride * y into its packed
            ' offset 3 * width * y.
            If full_rgb_stride = bitmap_data.Stride Then
                Marshal.Copy(bitmap_data.Scan0, buffer, 0, bytes_to_copy)
            Else
                For y = 0 To bitmap_data.Height - 1
                    For x = 0 To full_rgb_stride - 1
                        buffer(full_rgb_stride * y + x) = Marshal.ReadByte(bitmap_data.Scan0, bitmap_data.Stride * y + x)
                    Next x
                Next y
            End If

            ' Unlocking before the return leaves the caller's Bitmap usable for further LockBits
            ' calls.
            src_image.UnlockBits(bitmap_data)

            Return buffer
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Decodes encoded image bytes with GDI+ first. Using disposes the temporary Bitmap even on the
    ''' early Return, because the pixels have already been copied into a managed array.
    ''' </summary>
    Public Shared Function BMP24toRGB(ByVal src_image As Byte()) As Byte()
        Using bitmap As Bitmap = ConvertToWindowsImage(src_image)
            If bitmap Is Nothing = False Then
                Return BMP24toRGB(bitmap)
            End If
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Room for the JPEG of a width x height image: its raw RGB size, padded to whole 16 x 16
    ''' blocks, and the headers, which alone outgrow a small image.
    ''' </summary>
    Private Shared Function JpegBufferSize(ByVal width As Int32, ByVal height As Int32) As Int32
        ' Example: 100 x 75 rounds up to 112 x 80, giving 3 * 112 * 80 + 2048 = 28928 bytes; 640 x
        ' 480 needs no rounding and gives 923648.
        Return 3 * (((width + 15) \ 16) * 16) * (((height + 15) \ 16) * 16) + 2048
    End Function

    ''' <summary>
    ''' The scratch buffer is sized by JpegBufferSize, and the native encoder returns how many bytes
    ''' it wrote. Only that prefix is copied into the returned array.
    ''' </summary>
    Public Shared Function RGBToJPEG(ByVal rgb_bytes As Byte(),
                                     ByVal width As Int32, ByVal height As Int32, ByVal quality As Int32) As Byte()
        If rgb_bytes Is Nothing = False Then
            Dim num_bytes As Int32 = 0
            Dim buffer(JpegBufferSize(width, height)) As Byte

            num_bytes = vtConvertRgbToJpeg(rgb_bytes, width, height, quality, buffer)

            ' A count of zero or less means the encoder produced nothing, so Nothing is returned.
            If num_bytes > 0 Then
                Dim jpeg_bytes(num_bytes) As Byte
                Array.Copy(buffer, 0, jpeg_bytes, 0, num_bytes)

                Return jpeg_bytes
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Decodes into packed RGB of the size the caller states, and the buffer is sized from that
    ''' size. vxCreateFromImage reads these dimensions from the JPEG header before calling here.
    ''' </summary>
    Public Shared Function JPEGtoRGB(ByVal jpeg_bytes As Byte(),
                                     ByVal width As Int32, ByVal height As Int32) As Byte()
        If jpeg_bytes Is Nothing = False AndAlso IsValidImageSize(width, height, 3) Then
            Dim buffer(3 * width * height) As Byte

            ' Only -1 is treated as failure; any other return value keeps the decoded buffer.
            If vtConvertJpegToRgb(jpeg_bytes, width, height, buffer,
                                  jpeg_bytes.Length) <> -1 Then
                Return buffer
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Hands the pixels to the native red/blue swap and returns the new array; vxCreateFromBGR
    ''' relies on this to turn BGR order into RGB.
    ''' </summary>
    Public Shared Function SwapRedBlue(ByVal rgb As Byte(),
                                       ByVal width As Int32, ByVal height As Int32) As Byte()
        If rgb Is Nothing = False Then
            Dim buffer(3 * width * height) As Byte
            vtSwapRedBlueRGB(rgb, width, height, buffer)
            Return buffer
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Encodes YUY2 straight to JPEG without an RGB step. The scratch buffer is sized by
    ''' JpegBufferSize, and the output is trimmed to the returned length.
    ''' </summary>
    Public Shared Function YUY2toJPEG(ByVal yuv As Byte(),
                                      ByVal width As Int32, ByVal height As Int32, ByVal quality As Int32) As Byte()
        If yuv Is Nothing = False Then
            Dim num_bytes As Int32 = 0
            Dim buffer(JpegBufferSize(width, height)) As Byte

            num_bytes = vtConvertYUY2ToJpeg(yuv, width, height, quality, buffer)

            If num_bytes > 0 Then
                Dim jpeg_bytes(num_bytes) As Byte
                Array.Copy(buffer, 0, jpeg_bytes, 0, num_bytes)

                Return jpeg_bytes
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' The output holds 3 bytes per pixel whatever the YUY2 input size, so 640 x 480 is sized from
    ''' 921600.
    ''' </summary>
    Public Shared Function YUY2toRGB(ByVal yuv As Byte(),
                                     ByVal width As Int32, ByVal height As Int32) As Byte()
        If yuv Is Nothing = False Then
            Dim rgb(3 * width * height) As Byte
            vtConvertYUY2ToRGB(yuv, width, height, rgb)

            Return rgb
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' The output holds one byte per pixel, sized from width * height; the native routine decides
    ''' how each byte is derived from the YUY2 data.
    ''' </summary>
    Public Shared Function YUY2to8bpp(ByVal yuv As Byte(),
                                      ByVal width As Int32, ByVal height As Int32) As Byte()
        If yuv Is Nothing = False Then
            Dim img8bpp(width * height) As Byte
            vtConvertYUY2To8bpp(yuv, width, height, img8bpp)

            Return img8bpp
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' One output byte per input pixel, so the result is a third of the RGB size: 640 x 480 RGB, at
    ''' 921600 bytes, is sized down to 307200.
    ''' </summary>
    Public Shared Function RGBtoGrayscale(ByVal rgb As Byte(),
                                          ByVal width As Int32, ByVal height As Int32) As Byte()
        If rgb Is Nothing = False Then
            Dim buffer(width * height) As Byte

            vtRGBto8bpp(rgb, buffer, width, height)

            Return buffer
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Same sizing as RGBtoGrayscale, but the buffer is filled by the native red-channel routine.
    ''' </summary>
    Public Shared Function RGBtoRed8(ByVal rgb As Byte(),
                                     ByVal width As Int32, ByVal height As Int32) As Byte()
        If rgb Is Nothing = False Then
            Dim buffer(width * height) As Byte

            vtRGBtoRed8(rgb, buffer, width, height)

            Return buffer
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Expands one byte per pixel to three, so 307200 bytes for 640 x 480 become a buffer sized
    ''' from 921600.
    ''' </summary>
    Public Shared Function GrayscaleToRGB(ByVal img_8bpp As Byte(),
                                          ByVal width As Int32, ByVal height As Int32) As Byte()
        If img_8bpp Is Nothing = False Then
            Dim buffer(3 * width * height) As Byte

            vtGrayScaleToRGB(img_8bpp, buffer, width, height)

            Return buffer
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same scratch-and-trim scheme as RGBToJPEG, with JpegBufferSize deciding the scratch
    ''' size.
    ''' </summary>
    Public Shared Function GrayscaleToJPEG(ByVal img_8bpp As Byte(),
                                           ByVal width As Int32, ByVal height As Int32, ByVal quality As Int32) As Byte()
        If img_8bpp Is Nothing = False Then
            Dim buffer(JpegBufferSize(width, height)) As Byte

            Dim num_bytes As Int32 = vtGrayScaleToJPEG(img_8bpp, width, height,
                                                       quality, buffer)

            If num_bytes > 0 Then
                Dim jpeg_bytes(num_bytes) As Byte
                Array.Copy(buffer, 0, jpeg_bytes, 0, num_bytes)

                Return jpeg_bytes
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Validates the size with 1 byte per pixel, matching the width * height destination, before
    ''' the native decoder writes into it.
    ''' </summary>
    Public Shared Function ConvertJpegToGrayScale(ByVal jpeg_buffer As Byte(),
                                                  ByVal width As Int32, ByVal height As Int32) As Byte()
        If jpeg_buffer Is Nothing = False AndAlso IsValidImageSize(width, height, 1) Then
            Dim buffer(width * height) As Byte

            vtConvertJpegToGrayScale(jpeg_buffer, width, height, buffer)

            Return buffer
        End If

        Return Nothing
    End Function

    Public Shared Function ConvertJpegToRed8(ByVal jpeg_buffer As Byte(),
                                                  ByVal width As Int32, ByVal height As Int32) As Byte()
        If jpeg_buffer Is Nothing = False AndAlso IsValidImageSize(width, height, 1) Then
            Dim buffer(width * height) As Byte

            vtConvertJpegToRed8(jpeg_buffer, width, height, buffer)

            Return buffer
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Rejects non-positive dimensions and any size whose byte count would not fit an Int32 array
    ''' length. CLng makes the product Long before multiplying: 30000 x 30000 x 3 = 2,700,000,000,
    ''' which exceeds Int32.MaxValue, so that size is refused instead of wrapping.
    ''' </summary>
    Private Shared Function IsValidImageSize(ByVal width As Int32, ByVal height As Int32,
                                             ByVal bytes_per_pixel As Int32) As Boolean
        Return width > 0 AndAlso height > 0 AndAlso
               CLng(bytes_per_pixel) * width * height < Int32.MaxValue
    End Function

    ''' <summary>
    ''' Decodes encoded image bytes in any format GDI+ reads into a Bitmap via ImageConverter; the
    ''' caller owns the Bitmap and must dispose it.
    ''' </summary>
    Public Shared Function ConvertToWindowsImage(ByVal src_image As Byte()) As Bitmap
        Dim converter As New ImageConverter
        Return CType(converter.ConvertFrom(src_image), Bitmap)
    End Function

    ''' <summary>
    ''' Encodes a Bitmap back into a byte array with ImageConverter; null input gives Nothing.
    ''' </summary>
    Public Shared Function SerializeIntoByteArray(ByVal src_image As Bitmap) As Byte()
        If src_image Is Nothing = False Then
            Dim converter As New ImageConverter
            Return CType(converter.ConvertTo(src_image, GetType(Byte())), Byte())
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Only a native result of exactly 1 counts as grayscale; null input and any other value give
    ''' False.
    ''' </summary>
    Public Shared Function IsGrayScale(ByVal src_image As Byte(), ByVal width As Int32, ByVal height As Int32) As Boolean
        If src_image Is Nothing = False Then
            If vtIsGrayScaleImage(src_image, width, height) = 1 Then
                Return True
            End If
        End If

        Return False
    End Function

End Class
