' VxImage holds one video frame as encoded bytes (JPEG, packed RGB or 8-bit gray), together with
' its size, timestamp, an optional description and a block of caller-defined reserved bytes.
' Shared factory functions turn raw capture buffers, video frames or bitmaps into VxImage objects
' through VxImageProc, then attach the reserved bytes with SetReservedData. Instance methods such
' as crop, scale, rotate and overlay first decode the stored bytes to RGB or to a Bitmap, work on
' that, and re-encode into a new VxImage. Errors from the helper libraries are rethrown as
' VxImageException carrying only the original message.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports TorneRo

''' <summary>
''' Image exception.
''' </summary>
Public Class VxImageException
   Inherits Exception

   ''' <summary>
   ''' Only the message text is kept, so callers that catch this lose the type and stack trace of
   ''' the exception that caused it.
   ''' </summary>
   Public Sub New(ByVal msg As String)
      MyBase.New(msg)
   End Sub

End Class

''' <summary>
''' Video image class with image and timestamp.
''' The reserved data buffer is reused when it is large enough.
''' </summary>
<Serializable()> _
Public Class VxImage
   ''' <summary>
   ''' 'Image type', used to specify the image format
   ''' </summary>
   Public Enum ImageType
      VX_JPEG = 0
      VX_RGB = 1
      VX_GRAY8 = 2
   End Enum

#Region "Private Data"
   ''' <summary>
   ''' Holds the encoded frame in the format named by _type; it stays Nothing when a constructor is
   ''' given no image bytes.
   ''' </summary>
   Private _image As Byte() = Nothing
   Private _width As Integer = 0
   Private _height As Integer = 0
   Private _timeStamp As Long = 0
   Private _type As ImageType = ImageType.VX_JPEG

   Private _description As String
   ''' <summary>
   ''' _numBytesReserved is the count of meaningful reserved bytes, while _maxBytesReserved is the
   ''' current capacity of _bytesReserved; capacity only grows, so the buffer can be longer than the
   ''' count.
   ''' </summary>
   Private _numBytesReserved As Integer = 0
   Private _maxBytesReserved As Integer = 0
   Private _bytesReserved As Byte() = Nothing

#End Region

   ''' <summary>
   ''' Creates the image class. If the image bytes are nothing, we will get a invalid image object.
   ''' </summary>
   Public Sub New(ByVal image_bytes As Byte(), ByVal width As Integer, ByVal height As Integer, ByVal time_stamp As Long, _
                  ByVal image_type As ImageType, ByVal description As String, _
                  ByVal num_bytes_reserved As Integer, ByVal bytes_reserved As Byte())
      ' With Nothing image bytes every field keeps its default, including an unset description and
      ' no reserved buffer. GetImageLength then has no array to measure.
      If (image_bytes IsNot Nothing) Then
         'deep copy
         _image = New Byte(image_bytes.Length - 1) {}
         ' The private copy means later changes to the caller's array do not reach this image.
         Array.Copy(image_bytes, 0, _image, 0, image_bytes.Length) 'take 1 frame
         _type = image_type
         _width = width
         _height = height
         _timeStamp = time_stamp

         _description = description
         ' SetReservedData needs bytes_reserved to hold at least num_bytes_reserved bytes whenever
         ' that count is positive.
         SetReservedData(bytes_reserved, 0, num_bytes_reserved)
      End If
   End Sub

   ''' <summary>
   ''' Creates the image class without description and reserved data.
   ''' </summary>
   Public Sub New(ByVal image_bytes As Byte(), ByVal width As Integer, ByVal height As Integer, ByVal time_stamp As Long, _
                  ByVal image_type As ImageType)
      If (image_bytes IsNot Nothing) Then
         'deep copy
         _image = New Byte(image_bytes.Length - 1) {}
         Array.Copy(image_bytes, 0, _image, 0, image_bytes.Length) 'take 1 frame
         _type = image_type
         _width = width
         _height = height
         _timeStamp = time_stamp

         _description = ""
         ' A zero length allocates nothing and copies nothing, so the reserved buffer stays
         ' Nothing with a count of zero.
         SetReservedData(Nothing, 0, 0)
      End If
   End Sub

   ''' <summary>
   ''' Copy constructor (deep copy).
   ''' </summary>
   Public Sub New(ByVal src As VxImage)
      ' A source with no image bytes produces an empty object, in the same way the other
      ' constructors do when given Nothing.
      If (src IsNot Nothing AndAlso src._image IsNot Nothing) Then
         Dim length = src._image.Length
         _image = New Byte(length - 1) {}
         Array.Copy(src._image, _image, length)
         _type = src._type
         _width = src._width
         _height = src._height
         _timeStamp = src._timeStamp

         _description = src._description
         ' The reserved bytes are copied into a fresh buffer sized to the source's count rather
         ' than its capacity, so the two images never share reserved storage.
         SetReservedData(src._bytesReserved, 0, src._numBytesReserved)
      End If
   End Sub

   ''' <summary>
   ''' Sets the reserved byte count, growing the reserved buffer only when needed.
   ''' </summary>
   Private Sub AllocateReservedBytes(ByVal num_bytes_reserved As Integer)
      ' The count is always updated, but the buffer is reallocated only when the count exceeds
      ' capacity. For example, asking for 16 bytes and then 8 leaves a 16-byte buffer with a count
      ' of 8. A reallocation throws the old reserved contents away.
      _numBytesReserved = num_bytes_reserved
      If (_numBytesReserved > _maxBytesReserved) Then
         _maxBytesReserved = _numBytesReserved
         _bytesReserved = New Byte(_maxBytesReserved - 1) {}
      End If
   End Sub

   ''' <summary>
   ''' Creates a video image from JPEG bytes.
   ''' </summary>
   Public Shared Function vxCreateFromJPEG(ByVal jpeg_bytes() As Byte, ByVal image_width As Integer, ByVal image_height As Integer, Optional ByVal time_stamp As Long = 0, _
                                           Optional ByVal image_type As ImageType = ImageType.VX_JPEG, Optional ByVal num_bytes_reserved As Integer = 0, Optional ByVal bytes_reserved As Byte() = Nothing) As VxImage
      Dim xnewImage As VxImage = Nothing
      Try
         ' If VxImageProc returns Nothing, the SetReservedData call below fails and that failure
         ' is rethrown here as VxImageException.
         xnewImage = VxImageProc.vxCreateFromJPEG(jpeg_bytes, image_width, image_height, time_stamp, image_type)
         xnewImage.SetReservedData(bytes_reserved, 0, num_bytes_reserved)
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return xnewImage
   End Function

   ''' <summary>
   ''' Creates vximage from a full image buffer.
   ''' </summary>
   Public Shared Function vxCreateFromImage(ByVal full_image() As Byte, ByVal time_stamp As Long, Optional ByVal compression_quality As Integer = 100, Optional ByVal output_image_type As ImageType = ImageType.VX_JPEG, _
                                            Optional ByVal num_bytes_reserved As Integer = 0, Optional ByVal bytes_reserved As Byte() = Nothing) As VxImage
      Dim xnewImage As VxImage = Nothing
      Try
         ' This is the one factory that checks for a Nothing result before attaching the reserved
         ' bytes, so here Nothing is returned to the caller instead of an exception being raised.
         xnewImage = VxImageProc.vxCreateFromImage(full_image, time_stamp, compression_quality, output_image_type)
         If xnewImage IsNot Nothing Then xnewImage.SetReservedData(bytes_reserved, 0, num_bytes_reserved)
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return xnewImage
   End Function

   ''' <summary>
   ''' Creates a video image from block of memory belonging (or allocated by) an IVxVideoSource.
   ''' </summary>
   Public Shared Function vxCreateFromGuid(ByVal values() As Byte, ByVal guid As Guid, ByVal image_width As Integer, ByVal image_height As Integer, ByVal time_stamp As Long, _
                                           ByVal compression_quality As Integer, ByVal image_type As ImageType, ByVal num_bytes_reserved As Integer, ByVal bytes_reserved As Byte()) As VxImage
      Dim xnewImage As VxImage
      ' Dispatches on the capture subtype. An unrecognised subtype returns Nothing rather than
      ' throwing, so callers must check the result.
      Select Case guid
         Case VideoFormatGuid.MJPEG
            ' The MJPEG path passes no compression quality, because the incoming data is already
            ' JPEG.
            xnewImage = VxImage.vxCreateFromJPEG(values, image_width, image_height, time_stamp, image_type, num_bytes_reserved, bytes_reserved)
         Case VideoFormatGuid.BGR24
            ' BGR24 uses the absolute width and always flips vertically; the sign of the width is
            ' not passed on.
            xnewImage = VxImage.vxCreateFromBGR(values, Math.Abs(image_width), image_height, time_stamp, True, compression_quality, image_type, num_bytes_reserved, bytes_reserved)
         Case VideoFormatGuid.YUY2
            xnewImage = VxImage.vxCreateFromYUY2(values, image_width, image_height, time_stamp, compression_quality, image_type, num_bytes_reserved, bytes_reserved)
         Case VideoFormatGuid.Y800
            ' Y800 is handled as 8-bit gray with no vertical flip.
            xnewImage = VxImage.vxCreateFromGray8(values, image_width, image_height, time_stamp, False, compression_quality, image_type, num_bytes_reserved, bytes_reserved)
         Case Else
            xnewImage = Nothing
      End Select
      Return xnewImage
   End Function

   Public Shared Function vxCreateFromVideoFrame(ByVal frame As VideoFrame, ByVal compression_quality As Integer, Optional ByVal image_type As ImageType = ImageType.VX_JPEG, Optional ByVal num_bytes_reserved As Integer = 0, Optional ByVal bytes_reserved As Byte() = Nothing) As VxImage
      Dim xnewImage As VxImage
      ' A missing or invalid frame yields Nothing. Otherwise the frame's Subtype selects the
      ' decoder in vxCreateFromGuid.
      If frame Is Nothing OrElse Not frame.IsValid Then
         xnewImage = Nothing
      Else
         xnewImage = VxImage.vxCreateFromGuid(frame.Image, frame.Subtype, frame.Width, frame.Height, frame.Timestamp, compression_quality, image_type, num_bytes_reserved, bytes_reserved)
      End If
      Return xnewImage
   End Function


   ''' <summary>
   ''' Returns an initialized video image, given size, timestamp, native image rgb_values output type.
   ''' </summary>
   Public Shared Function vxCreateFromRGB(ByVal rgb_values As Byte(), ByVal image_width As Integer, ByVal image_height As Integer, Optional ByVal time_stamp As Long = 0, _
                                          Optional ByVal flip_vertically As Boolean = False, Optional ByVal compression_quality As Integer = 100, Optional ByVal image_type As ImageType = ImageType.VX_JPEG, _
                                          Optional ByVal num_bytes_reserved As Integer = 0, Optional ByVal bytes_reserved As Byte() = Nothing) As VxImage
      Dim xnewImage As VxImage = Nothing
      Try
         xnewImage = VxImageProc.vxCreateFromRGB(rgb_values, image_width, image_height, time_stamp, flip_vertically, compression_quality, image_type)
         ' As in the other factories, any failure here, including a Nothing result from
         ' VxImageProc, is rethrown as VxImageException with the message only.
         xnewImage.SetReservedData(bytes_reserved, 0, num_bytes_reserved)
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return xnewImage
   End Function

   ''' <summary>
   ''' Returns an initialized video image, given size, timestamp, native image bgr_values output type.
   ''' </summary>
   Public Shared Function vxCreateFromBGR(ByVal bgr_values As Byte(), ByVal image_width As Integer, ByVal image_height As Integer, ByVal time_stamp As Long, _
                                          ByVal flip_vertically As Boolean, ByVal compression_quality As Integer, ByVal image_type As ImageType, _
                                          ByVal num_bytes_reserved As Integer, ByVal bytes_reserved As Byte()) As VxImage
      Dim xnewImage As VxImage = Nothing
      Try
         xnewImage = VxImageProc.vxCreateFromBGR(bgr_values, image_width, image_height, time_stamp, flip_vertically, compression_quality, image_type)
         xnewImage.SetReservedData(bytes_reserved, 0, num_bytes_reserved)
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return xnewImage
   End Function

   ''' <summary>
   ''' Returns an initialized video image, given size, timestamp, native image yuv_values output type.
   ''' </summary>
   Public Shared Function vxCreateFromYUY2(ByVal yuy2 As Byte(), ByVal image_width As Integer, ByVal image_height As Integer, ByVal time_stamp As Long, _
                                           ByVal compression_quality As Integer, ByVal image_type As ImageType, _
                                           ByVal num_bytes_reserved As Integer, ByVal bytes_reserved As Byte()) As VxImage
      Dim xnewImage As VxImage = Nothing
      Try
         xnewImage = VxImageProc.vxCreateFromYUY2(yuy2, image_width, image_height, time_stamp, compression_quality, image_type)
         xnewImage.SetReservedData(bytes_reserved, 0, num_bytes_reserved)
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return xnewImage
   End Function

   ''' <summary>
   ''' Returns an initialized video image, given size, timestamp, native image grayscale 8bit (all 256 colors) output type.
   ''' </summary>
   Public Shared Function vxCreateFromGray8(ByVal img_8bpp As Byte(), ByVal image_width As Integer, ByVal image_height As Integer, Optional ByVal time_stamp As Long = 0, Optional ByVal flip_vertically As Boolean = False, _
                                            Optional ByVal compression_quality As Integer = 100, Optional ByVal image_type As ImageType = ImageType.VX_JPEG, _
                                            Optional ByVal num_bytes_reserved As Integer = 0, Optional ByVal bytes_reserved As Byte() = Nothing) As VxImage
      Dim xnewImage As VxImage = Nothing
      Try
         xnewImage = VxImageProc.vxCreateFrom8bpp(img_8bpp, image_width, image_height, time_stamp, flip_vertically, compression_quality, image_type)
         xnewImage.SetReservedData(bytes_reserved, 0, num_bytes_reserved)
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return xnewImage
   End Function

   ''' <summary>
   ''' Returns an initialized video image, given size, timestamp, native image bayer 8 bit output type.
   ''' </summary>
   Public Shared Function vxCreateFromBayer8(ByVal img_8bpp As Byte(), ByVal image_width As Integer, ByVal image_height As Integer, ByVal time_stamp As Long, ByVal flip_vertically As Boolean, _
                                             ByVal compression_quality As Integer, ByVal image_type As ImageType, _
                                             ByVal num_bytes_reserved As Integer, ByVal bytes_reserved As Byte()) As VxImage
      Dim xnewImage As VxImage = Nothing
      Try
         ' Bayer input goes through the same 8bpp conversion as grayscale, so its only difference
         ' from vxCreateFromGray8 is that every argument is required.
         xnewImage = VxImageProc.vxCreateFrom8bpp(img_8bpp, image_width, image_height, time_stamp, flip_vertically, compression_quality, image_type)
         xnewImage.SetReservedData(bytes_reserved, 0, num_bytes_reserved)
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return xnewImage
   End Function

   ''' <summary>
   ''' Returns an initialized video image, given a RGB-24 image.
   ''' </summary>
   Public Shared Function vxCreateFromBitmap(ByVal source_bmp As System.Drawing.Bitmap, ByVal time_stamp As Long, ByVal compression_quality As Integer, _
                                             ByVal image_type As ImageType, ByVal num_bytes_reserved As Integer, ByVal bytes_reserved As Byte()) As VxImage
      Dim xnewImage As VxImage = Nothing
      Try
         ' The reserved bytes are attached after VxImageProc builds the image, so the converted
         ' result carries the caller's reserved data.
         xnewImage = VxImageProc.vxCreateFromBitmap(source_bmp, time_stamp, compression_quality, image_type)
         xnewImage.SetReservedData(bytes_reserved, 0, num_bytes_reserved)
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return xnewImage
   End Function

   ''' <summary>
   ''' Returns a "wrapped" bitmap for the image.  Note that it's still a Windows Bitmap internally, so it'll use the CLR heap, not ours.
   ''' </summary>
   Public Function CreateBitmapWrapper() As System.Drawing.Bitmap
      Try
         ' The caller owns the returned Bitmap and must dispose it, as AddOverlay does. A _type
         ' outside the three cases falls through and Nothing is returned.
         Select Case _type
            Case ImageType.VX_JPEG
               Return VxImageOperations.ConvertToWindowsImage(_image)
            Case ImageType.VX_RGB
               Return VxImageOperations.RGBtoWinBMP24(_image, _width, _height)
            Case ImageType.VX_GRAY8
               ' Gray data is first expanded to RGB so that a single 24-bit bitmap path serves
               ' both RGB and gray images.
               Return VxImageOperations.RGBtoWinBMP24(VxImageOperations.GrayscaleToRGB(_image, _width, _height), _width, _height)
         End Select
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return Nothing
   End Function

   ''' <summary>
   ''' Returns a new video image, cropped to the rectangle specified.
   ''' </summary>
   Public Function CreateImageRegion(ByVal region As System.Drawing.Rectangle, ByVal target_type As ImageType) As VxImage
      Try
         Dim rgb() As Byte = Nothing
         ' Every source format is normalised to packed RGB before cropping, so the region is taken
         ' from decoded pixels. A JPEG source is not cut directly.
         Select Case _type
            Case ImageType.VX_JPEG
               rgb = VxImageOperations.JPEGtoRGB(_image, _width, _height)
            Case ImageType.VX_RGB
               rgb = _image
            Case ImageType.VX_GRAY8
               rgb = VxImageOperations.GrayscaleToRGB(_image, _width, _height)
         End Select
         ' A format that produces no RGB is reported with the width, height and stored byte count;
         ' the exception is then wrapped by the Catch below.
         If rgb Is Nothing Then Throw New Exception("rgb is nothing: " + _width.ToString() + ", " + _height.ToString() + ", " + _image.Length.ToString())
         If rgb IsNot Nothing Then
            'construct and return new cropped image
            Dim region_rgb() As Byte = VxImageOperations.CreateImageRegion(rgb, _width, _height, region)
            If region_rgb IsNot Nothing Then
               ' The crop is re-encoded at quality 100 into target_type and keeps the original
               ' timestamp. Reserved data and description are not carried over.
               Return VxImageProc.vxCreateFromRGB(region_rgb, region.Width, region.Height, _timeStamp, False, 100, target_type)
            End If
         End If
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return Nothing
   End Function

   ''' <summary>
   ''' ratio is a percentage of the current size. For example, 640x480 at ratio 50 gives
   ''' CInt(0.01*50*640) = 320 by CInt(0.01*50*480) = 240. The result keeps the original format and
   ''' timestamp and is encoded at quality 100.
   ''' </summary>
   Public Function ScaleImage(ByVal ratio As Double) As VxImage
      Try
         Dim rgb() As Byte = Nothing
         Dim scaled_rgb() As Byte = Nothing
         Select Case _type
            Case ImageType.VX_JPEG
               rgb = VxImageOperations.JPEGtoRGB(_image, _width, _height)
            Case ImageType.VX_RGB
               rgb = _image
            Case ImageType.VX_GRAY8
               rgb = VxImageOperations.GrayscaleToRGB(_image, _width, _height)
         End Select
         If rgb IsNot Nothing Then
            ' The target size is computed the same way here and in the constructor call below; the
            ' two must stay identical, or the RGB buffer will not match the declared dimensions.
            scaled_rgb = VxImageOperations.Resize(rgb, _width, _height, CInt((0.01 * ratio * _width)), CInt((0.01 * ratio * _height)))
         End If
         ' A format that yields no RGB leaves scaled_rgb as Nothing, so the method falls through
         ' and returns Nothing.
         If scaled_rgb IsNot Nothing Then
            'construct and return new scaled image
            Return VxImageProc.vxCreateFromRGB(scaled_rgb, CInt((0.01 * ratio * _width)), CInt((0.01 * ratio * _height)), _timeStamp, False, 100, _type)
         End If
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return Nothing
   End Function

   Public Function Save(ByVal file_name As String) As Boolean
      Try
         ' Writes the stored bytes exactly as they are in the current format, without converting;
         ' the Boolean result comes straight from VxImageOperations.Save.
         Return VxImageOperations.Save(file_name, GetImageBytes)
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
   End Function


   Public Function RotateImage(ByVal rotation_angle As Single) As VxImage
      Try
         Dim rgb() As Byte = Nothing
         Select Case _type
            Case ImageType.VX_JPEG
               rgb = VxImageOperations.JPEGtoRGB(_image, _width, _height)
            Case ImageType.VX_RGB
               rgb = _image
            Case ImageType.VX_GRAY8
               rgb = VxImageOperations.GrayscaleToRGB(_image, _width, _height)
         End Select
         'construct and return new rotated image
         Dim rgb_rotator As New RotateRGB(rgb, _width, _height, rotation_angle, _width \ 2, _height \ 2)
         ' Width and height are read back from the rotator because the rotated buffer can have a
         ' different size from the source.
         Return VxImageProc.vxCreateFromRGB(rgb_rotator.image_rotated, rgb_rotator.width, rgb_rotator.height, _timeStamp, False, 100, _type)
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
   End Function


   ''' <summary>
   ''' Only the first num_texts entries of text_value and text_position are used, so each array must
   ''' hold at least that many. The image is drawn on as a Bitmap and re-encoded into a new VxImage;
   ''' this image is left unchanged.
   ''' </summary>
   Public Function AddOverlay(ByVal num_texts As Integer, ByVal text_value As String(), ByVal text_position As Point(), ByVal text_font As Font, ByVal text_forecolor As Color, ByVal text_backcolor As Color, _
                              ByVal image_quality As Integer, ByVal image_output_format As ImageType, _
                              ByVal polygons As List(Of Point()), ByVal polygon_color As Color, ByVal polygon_width As Single) As VxImage
      ' Disposing the wrapper bitmap is safe here because vxCreateFromBitmap has finished reading
      ' it before the Using block ends.
      Using bmp As Bitmap = CreateBitmapWrapper()
         If bmp Is Nothing Then Return Nothing
         Using g As Graphics = Graphics.FromImage(bmp)
            g.SmoothingMode = SmoothingMode.AntiAlias

            If num_texts > 0 Then
               Using foreBrush As New SolidBrush(text_forecolor), _
                     backBrush As New SolidBrush(text_backcolor)

                  Dim maxw As Single = -1 'maximum width of all texts
                  Dim margin As Single = 2 'we put a small margin (in pixels) for the rectangle.
                  ' A transparent background skips both measuring and the boxes, and maxw then
                  ' stays at -1 unused.
                  If text_backcolor <> Color.Transparent Then
                     'get maxw
                     For i = 0 To num_texts - 1
                        Dim startPoint As New PointF(text_position(i).X, text_position(i).Y)
                        ' The first pass finds the widest text, so that every background box
                        ' shares one width and the boxes line up as a column.
                        Dim s0 = g.MeasureString(text_value(i), text_font, startPoint, StringFormat.GenericDefault)
                        If s0.Width > maxw Then maxw = s0.Width
                     Next
                  End If
                  For k = 0 To num_texts - 1
                     'write in pixels
                     Dim startPoint As New PointF(text_position(k).X, text_position(k).Y)
                     If text_backcolor <> Color.Transparent Then
                        Dim s = g.MeasureString(text_value(k), text_font, startPoint, StringFormat.GenericDefault)
                        'NOTE: Creates a new rectangle relative to maximum-width
                        Dim az As New RectangleF(startPoint.X - margin, startPoint.Y - margin, maxw + margin + margin, s.Height + margin + margin)
                        g.FillRectangle(backBrush, az)
                     End If
                     g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
                     ' When no font is given no text is drawn, though background boxes may already
                     ' have been filled.
                     If text_font IsNot Nothing Then
                        g.DrawString(text_value(k), text_font, foreBrush, startPoint)
                     End If
                  Next
               End Using
            End If

            'draw lines.
            If polygons IsNot Nothing Then
               Using tp As New Pen(polygon_color, polygon_width)
                  For Each points In polygons
                     If points IsNot Nothing Then
                        g.DrawPolygon(tp, points)
                     End If
                  Next
               End Using
            End If

            ' The new image keeps this image's timestamp and reserved bytes, while quality and
            ' output format come from the caller.
            Return VxImage.vxCreateFromBitmap(bmp, _timeStamp, image_quality, image_output_format, _numBytesReserved, _bytesReserved)
         End Using
      End Using
   End Function

   Public Function ExtractRGB() As Byte()
      Try
         ' For VX_RGB the internal array itself is returned, not a copy, so writes by the caller
         ' change this image. VX_GRAY8 matches no case and gives Nothing.
         Select Case _type
            Case ImageType.VX_JPEG
               Return VxImageOperations.JPEGtoRGB(_image, _width, _height)
            Case ImageType.VX_RGB
               Return _image
         End Select
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return Nothing
   End Function

   ''' <summary>
   ''' Given an existing image, return the bytes to a specific image type.
   ''' </summary>
   Public Function GetImageBytesAs(Optional ByVal image_format As ImageType = ImageType.VX_JPEG) As Byte()
      Try
         ' Covers every source and target pair among the three formats. When they are the same,
         ' the internal array is returned without copying.
         Select Case _type
            Case ImageType.VX_JPEG
               Select Case image_format
                  Case ImageType.VX_JPEG
                     Return _image
                  Case ImageType.VX_RGB
                     Return ExtractRGB()
                  Case ImageType.VX_GRAY8
                     ' Converts straight from JPEG to gray through VxImageOperations, without an
                     ' RGB step here.
                     Return VxImageOperations.ConvertJpegToGrayScale(_image, _width, _height)
               End Select
            Case ImageType.VX_RGB
               Select Case image_format
                  Case ImageType.VX_JPEG
                     ' Encoding to JPEG from RGB or gray always uses quality 95; this method has
                     ' no quality parameter.
                     Return VxImageOperations.RGBToJPEG(_image, _width, _height, 95)
                  Case ImageType.VX_RGB
                     Return _image
                  Case ImageType.VX_GRAY8
                     Return VxImageOperations.RGBtoGrayscale(_image, _width, _height)
               End Select
            Case ImageType.VX_GRAY8
               Select Case image_format
                  Case ImageType.VX_JPEG
                     Return VxImageOperations.GrayscaleToJPEG(_image, _width, _height, 95)
                  Case ImageType.VX_RGB
                     Return VxImageOperations.GrayscaleToRGB(_image, _width, _height)
                  Case ImageType.VX_GRAY8
                     Return _image
               End Select
         End Select
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      Return Nothing
   End Function

#Region "Accessors"
   Public ReadOnly Property GetImageBytes As Byte()
      Get
         ' Returns the live internal array, so changes made by the caller alter the image.
         Return _image
      End Get
   End Property

   Public ReadOnly Property GetImageLength As Integer
      Get
         ' Requires the image to have been built with bytes; an empty VxImage has no array to
         ' measure.
         Return _image.Length
      End Get
   End Property

   Public Property Description As String
      Get
         Return _description
      End Get
      Set(value As String)
         _description = value
      End Set
   End Property

   Public ReadOnly Property GetImageType() As ImageType
      Get
         Return _type
      End Get
   End Property

   Public ReadOnly Property Width As Integer
      Get
         Return _width
      End Get
   End Property

   Public ReadOnly Property Height As Integer
      Get
         Return _height
      End Get
   End Property

   Public ReadOnly Property GetTimeStamp As Long
      Get
         Return _timeStamp
      End Get
   End Property

   Public ReadOnly Property GetNumBytesReserved As Integer
      Get
         Return _numBytesReserved
      End Get
   End Property

   Public ReadOnly Property GetReservedData As Byte()
      Get
         ' The buffer can be longer than GetNumBytesReserved after the count has shrunk, so only
         ' that many leading bytes are meaningful.
         Return _bytesReserved
      End Get
   End Property

   ''' <summary>
   ''' Copies array_length bytes from reserved_data starting at array_index. When array_length is
   ''' positive, reserved_data must exist and hold that range. A zero or negative length only sets
   ''' the count and copies nothing.
   ''' </summary>
   Public Sub SetReservedData(ByVal reserved_data As Byte(), ByVal array_index As Integer, ByVal array_length As Integer)
      AllocateReservedBytes(array_length)
      If array_length > 0 Then
         Array.Copy(reserved_data, array_index, _bytesReserved, 0, array_length)
      End If
   End Sub
#End Region

   ''' <summary>
   ''' Given an image, a quality (used if compressed) and image type, converts the image if possible.
   ''' </summary>
   Public Function ConvertTo(ByVal image_format As ImageType, Optional ByVal image_quality As Integer = 100) As VxImage
      Dim xconvertedImage As VxImage = Nothing
      Try
         Select Case _type
            Case ImageType.VX_JPEG
               ' A JPEG source is decoded and re-encoded without the image_quality argument; gray
               ' and RGB sources pass it on.
               xconvertedImage = VxImageProc.vxCreateFromJPEG(_image, _width, _height, _timeStamp, image_format)
            Case ImageType.VX_GRAY8
               xconvertedImage = VxImageProc.vxCreateFrom8bpp(_image, _width, _height, _timeStamp, False, image_quality, image_format)
            Case ImageType.VX_RGB
               xconvertedImage = VxImageProc.vxCreateFromRGB(_image, _width, _height, _timeStamp, False, image_quality, image_format)
         End Select
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      ' The reserved bytes are copied outside the Try, so a failure here reaches the caller
      ' unwrapped rather than as VxImageException.
      If xconvertedImage IsNot Nothing Then
         xconvertedImage.SetReservedData(_bytesReserved, 0, _numBytesReserved)
      End If
      Return xconvertedImage
   End Function

   ''' <summary>
   ''' Gets whether the image is a grayscale image or not.
   ''' </summary>
   Public Function IsGrayScale() As Boolean
      ' Grayscale is tested on RGB pixels. A JPEG is decoded into a temporary RGB image, and an
      ' RGB image is used as it is.
      Dim rgb_image As VxImage = Nothing
      Try
         Select Case _type
            Case ImageType.VX_JPEG
               rgb_image = VxImageProc.vxCreateFromJPEG(_image, _width, _height, _timeStamp, ImageType.VX_RGB)
            Case ImageType.VX_RGB
               rgb_image = Me
         End Select
      Catch ex As Exception
         Throw New VxImageException(ex.Message)
      End Try
      ' A VX_GRAY8 image matches no case, so rgb_image stays Nothing and the image is reported as
      ' grayscale.
      If rgb_image Is Nothing Then Return True
      Return VxImageOperations.IsGrayScale(rgb_image.GetImageBytes, rgb_image.Width, rgb_image.Height)
   End Function

End Class
