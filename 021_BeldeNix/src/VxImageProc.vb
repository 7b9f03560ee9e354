' Builds VxImage objects of a requested type (packed RGB, 8-bit gray or JPEG) from several kinds
' of source data. Each entry point optionally flips rows, converts through VxImageOperations, and
' wraps the result together with the caller's size and time stamp. Bitmap and BGR input reach the
' RGB path after a red/blue swap, while encoded files are sniffed and routed to the Bitmap or JPEG
' path. RGB-to-gray requests continue through the 8bpp path. Failed conversions and types without
' a branch yield Nothing, so callers test the result.
Imports System.Drawing

Friend Class VxImageProc

    ''' <summary>
    ''' Flipping writes a new array rather than the caller's rgb, and every later step works on
    ''' _img_data. compression_quality matters only for VX_JPEG.
    ''' </summary>
    Public Shared Function vxCreateFromRGB(ByVal rgb As Byte(),
                                           ByVal image_width As Int32,
                                           ByVal image_height As Int32,
                                           ByVal time_stamp As Long,
                                           ByVal flip_vertically As Boolean,
                                           ByVal compression_quality As Int32,
                                           ByVal image_type As VxImage.ImageType) As VxImage
        Dim _img_data As Byte() = rgb

        If flip_vertically Then
            _img_data = VxImageOperations.FlipVerticallyRGB(rgb, image_width, image_height)
        End If

        ' Any ImageType without a Case here falls through to the final Return Nothing.
        Select Case image_type
            Case VxImage.ImageType.VX_JPEG
                Dim _jpeg As Byte() = VxImageOperations.RGBToJPEG(_img_data,
                                                                  image_width, image_height, compression_quality)

                If _jpeg Is Nothing = False Then
                    Return New VxImage(_jpeg, image_width, image_height, time_stamp, image_type)
                End If

            Case VxImage.ImageType.VX_RGB
                If _img_data Is Nothing = False Then
                    Return New VxImage(_img_data, image_width, image_height, time_stamp, image_type)
                End If

            ' The rows were already flipped above, so vxCreateFrom8bpp is told not to flip again;
            ' its quality argument of 0 is unused for VX_GRAY8.
            Case VxImage.ImageType.VX_GRAY8
                Dim img_8bpp As Byte() = VxImageOperations.RGBtoGrayscale(_img_data,
                                                                          image_width, image_height)

                If img_8bpp Is Nothing = False Then
                    Return vxCreateFrom8bpp(img_8bpp, image_width,
                                       image_height, time_stamp,
                                       False, 0, VxImage.ImageType.VX_GRAY8)
                End If

        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Mirrors vxCreateFromRGB for one-byte-per-pixel input: it flips first, then keeps the gray
    ''' bytes, encodes them to JPEG, or expands them to RGB.
    ''' </summary>
    Public Shared Function vxCreateFrom8bpp(ByVal img_8bpp As Byte(),
                                            ByVal image_width As Int32,
                                            ByVal image_height As Int32,
                                            ByVal time_stamp As Long,
                                            ByVal flip_vertically As Boolean,
                                            ByVal compression_quality As Int32,
                                            ByVal image_type As VxImage.ImageType) As VxImage
        Dim _img_data As Byte() = img_8bpp

        If flip_vertically Then
            _img_data = VxImageOperations.FlipVerticallyGray8(img_8bpp, image_width, image_height)
        End If

        Select Case image_type
            Case VxImage.ImageType.VX_GRAY8
                If _img_data Is Nothing = False Then
                    Return New VxImage(_img_data, image_width, image_height, time_stamp, image_type)
                End If

            Case VxImage.ImageType.VX_JPEG
                Dim jpg_bytes As Byte() = VxImageOperations.GrayscaleToJPEG(_img_data,
                                                                            image_width, image_height, compression_quality)
                If jpg_bytes Is Nothing = False Then
                    Return New VxImage(jpg_bytes, image_width, image_height, time_stamp, VxImage.ImageType.VX_JPEG)
                End If

            Case VxImage.ImageType.VX_RGB
                Dim rgb As Byte() = VxImageOperations.GrayscaleToRGB(_img_data, image_width, image_height)
                If rgb Is Nothing = False Then
                    Return New VxImage(rgb, image_width, image_height, time_stamp, VxImage.ImageType.VX_RGB)
                End If
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' For VX_JPEG the bytes are wrapped as they are, with no decode, so the stated size is not
    ''' checked against the header. For VX_RGB and VX_GRAY8 the size sets the decode buffer and must
    ''' match the JPEG.
    ''' </summary>
    Public Shared Function vxCreateFromJPEG(ByVal jpeg_bytes As Byte(),
                                            ByVal image_width As Int32,
                                            ByVal image_height As Int32,
                                            ByVal time_stamp As Long,
                                            ByVal image_type As VxImage.ImageType) As VxImage
        If jpeg_bytes Is Nothing = False Then
            Select Case image_type
                Case VxImage.ImageType.VX_JPEG
                    If jpeg_bytes Is Nothing = False Then
                        Return New VxImage(jpeg_bytes, image_width, image_height, time_stamp, VxImage.ImageType.VX_JPEG)
                    End If

                Case VxImage.ImageType.VX_RGB
                    Dim rgb As Byte() = VxImageOperations.JPEGtoRGB(jpeg_bytes, image_width, image_height)

                    If rgb Is Nothing = False Then
                        Return New VxImage(rgb, image_width, image_height, time_stamp, VxImage.ImageType.VX_RGB)
                    End If

                Case VxImage.ImageType.VX_GRAY8
                    Dim gray8 As Byte() = VxImageOperations.ConvertJpegToGrayScale(jpeg_bytes,
                                                                                   image_width, image_height)
                    If gray8 Is Nothing = False Then
                        Return New VxImage(gray8, image_width, image_height, time_stamp, VxImage.ImageType.VX_GRAY8)
                    End If

            End Select
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' BMP24toRGB returns pixels in GDI+ blue-green-red order, so they go through vxCreateFromBGR
    ''' with flipping switched off.
    ''' </summary>
    Public Shared Function vxCreateFromBitmap(ByVal source_bmp As Drawing.Bitmap,
                                              ByVal time_stamp As Long,
                                              ByVal compression_quality As Int32,
                                              ByVal image_type As VxImage.ImageType) As VxImage
        Return vxCreateFromBGR(VxImageOperations.BMP24toRGB(source_bmp),
                            source_bmp.Width, source_bmp.Height,
                            time_stamp, False, compression_quality, image_type)
    End Function

    ''' <summary>
    ''' Swaps red and blue into a new array, then follows the RGB path, so BGR input gets the same
    ''' flip and type handling as RGB.
    ''' </summary>
    Public Shared Function vxCreateFromBGR(ByVal bgr_values As Byte(),
                                           ByVal image_width As Int32,
                                           ByVal image_height As Int32,
                                           ByVal time_stamp As Long,
                                           ByVal flip_vertically As Boolean,
                                           ByVal compression_quality As Int32,
                                           ByVal image_type As VxImage.ImageType) As VxImage
        Return vxCreateFromRGB(VxImageOperations.SwapRedBlue(bgr_values, image_width, image_height),
                               image_width, image_height, time_stamp, flip_vertically, compression_quality, image_type)
    End Function

    ''' <summary>
    ''' Routes by file signature: BMP and PNG are decoded through GDI+, and JPEG is handled using
    ''' the size from its header. GIF, TIFF and unknown data all return Nothing.
    ''' </summary>
    Public Shared Function vxCreateFromImage(ByVal full_image As Byte(),
                                             ByVal time_stamp As Long,
                                             ByVal compression_quality As Int32,
                                             ByVal image_type As VxImage.ImageType) As VxImage
        Dim _result As VxImage = Nothing
        Dim _format As VxImageOperations.VxImageFormat = VxImageOperations.GetImageFormat(full_image)

        Select Case _format
            Case VxImageOperations.VxImageFormat.bmp,
                 VxImageOperations.VxImageFormat.png
                Using _bmp As Drawing.Bitmap = VxImageOperations.ConvertToWindowsImage(full_image)
                    ' Only 24bpp and 32bpp-RGB bitmaps are accepted; any other pixel format leaves
                    ' _result as Nothing. The 32bpp case works because BMP24toRGB locks the bits
                    ' as 24bpp, so GDI+ converts them during the copy.
                    If (_bmp.PixelFormat = Imaging.PixelFormat.Format24bppRgb) Or
                            (_bmp.PixelFormat = Imaging.PixelFormat.Format32bppRgb) Then
                        _result = vxCreateFromBitmap(_bmp, time_stamp,
                                                     compression_quality, image_type)
                    End If
                    ' Disposing at End Using is fine because BMP24toRGB has already copied the pixels
                    ' into a managed array.
                End Using

            Case VxImageOperations.VxImageFormat.jpeg
                ' The header size drives every later buffer, so it is checked here. A zero or
                ' negative size, or 3 * width * height reaching Int32.MaxValue, returns Nothing.
                ' 3L makes the product Long: 40000 x 20000 gives 2,400,000,000, which is refused
                ' rather than overflowing.
                Dim _image_size As Size = VxImageOperations.GetJpegImageSize(full_image)
                If _image_size.Width <= 0 OrElse _image_size.Height <= 0 OrElse
                        3L * _image_size.Width * _image_size.Height >= Int32.MaxValue Then
                    Return Nothing
                End If
                _result = vxCreateFromJPEG(full_image, _image_size.Width, _image_size.Height,
                                           time_stamp, image_type)

            Case Else
                Return Nothing
        End Select

        Return _result
    End Function

    ''' <summary>
    ''' JPEG output is encoded straight from YUY2 and then wrapped by vxCreateFromJPEG, which
    ''' returns Nothing when the encoder returned Nothing. The RGB and gray paths convert and wrap
    ''' directly, and this entry point has no flip option.
    ''' </summary>
    Public Shared Function vxCreateFromYUY2(ByVal yuy2 As Byte(),
                                            ByVal image_width As Int32, ByVal image_height As Int32,
                                            ByVal time_stamp As Long, ByVal compression_quality As Int32,
                                            ByVal image_type As VxImage.ImageType) As VxImage
        Select Case image_type
            Case VxImage.ImageType.VX_JPEG
                Return vxCreateFromJPEG(VxImageOperations.YUY2toJPEG(yuy2,
                                                                     image_width, image_height, compression_quality),
                                        image_width, image_height, time_stamp, VxImage.ImageType.VX_JPEG)

            Case VxImage.ImageType.VX_RGB
                Dim rgb As Byte() = VxImageOperations.YUY2toRGB(yuy2, image_width, image_height)
                If rgb Is Nothing = False Then
                    Return New VxImage(rgb, image_width, image_height, time_stamp, VxImage.ImageType.VX_RGB)
                End If

            Case VxImage.ImageType.VX_GRAY8
                Dim img8bpp As Byte() = VxImageOperations.YUY2to8bpp(yuy2, image_width, image_height)
                If img8bpp Is Nothing = False Then
                    Return New VxImage(img8bpp, image_width, image_height, time_stamp, image_type)
                End If
        End Select

        Return Nothing
    End Function

End Class
