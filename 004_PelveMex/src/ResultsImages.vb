' Writes a plate's captured images to disk as JPEG files and draws rectangle or text overlays onto
' images. SaveImageToHistory makes sure an Images subfolder exists under the results directory it
' is given. It then encodes each image the plate carries as JPEG and passes the bytes to a private
' overload. That overload builds a file name from the instance id, the plate number and times of
' day, then hands the name to SaveImage. The overlay methods wrap the source image in a Bitmap,
' draw on it with GDI+ and wrap the result back into a new VxImage, releasing drawing objects in
' Finally blocks.
Option Explicit Off
Imports System.IO
Imports System.Drawing
Imports SyriRen
Imports BeldeNix

Friend Class ResultsImages

#Region "Constants"

    ''' <summary>
    ''' Name of the subfolder created under each results directory; the date comes from the
    ''' directory the caller passes in, not from this folder.
    ''' </summary>
    Private DIR_IMAGES As String = "Images"

#End Region

#Region "Public Methods"

    Public Sub SaveImageToHistory(ByVal instance_id As Integer, ByVal dir_results As String, ByVal alpr_plate As AlprPlate)

        Dim path_result As String
        Dim img_bytes As Byte() = Nothing
        path_result = String.Format("{0}\{1}", dir_results, DIR_IMAGES).Replace("\\", "\")
        If dir_results.StartsWith("\\") Then path_result = "\" & path_result
        If (System.IO.Directory.Exists(path_result) = False) Then
            System.IO.Directory.CreateDirectory(path_result)
        End If

        'Save the available images
        If alpr_plate.ImageOcr IsNot Nothing Then
            ' Each image that is present is written to its own file, so a plate can produce zero,
            ' one or two files.
            img_bytes = alpr_plate.ImageOcr.GetImageBytesAs(VxImage.ImageType.VX_JPEG)
            SaveImageToHistory(instance_id, path_result, alpr_plate, img_bytes, "ocr_img", alpr_plate.ImageOcr.Width, alpr_plate.ImageOcr.Height)
        End If
        If alpr_plate.ImageEnvironment IsNot Nothing Then
            img_bytes = alpr_plate.ImageEnvironment.GetImageBytesAs(VxImage.ImageType.VX_JPEG)
            SaveImageToHistory(instance_id, path_result, alpr_plate, img_bytes, "environment", alpr_plate.ImageEnvironment.Width, alpr_plate.ImageEnvironment.Height)
        End If

    End Sub

    Private Sub SaveImageToHistory(ByVal instance_id As Integer, ByVal path_result As String, ByVal alpr_plate As AlprPlate, ByVal image_bytes As Byte(), ByVal str_sufix As String, ByVal img_width As Integer, ByVal img_height As Integer)
        Dim time_stamp As DateTime
        Dim time_stamp_env As DateTime
        Dim str_file As String
        ' TimeStamp is treated as milliseconds and multiplied by 10000 to get 100-nanosecond
        ' DateTime ticks.
        time_stamp = New DateTime(alpr_plate.TimeStamp * 10000)
        str_file = ""
        Select Case str_sufix
            Case "ocr_img"
                ' For instance 7, plate ABC123 and a plate time of 14:05:09.042, the name is
                ' "00007_ABC123_140509.042_ocr_img.jpg" inside path_result.
                str_file = String.Format("{0}\{1:00000}_{2}_{3:00}{4:00}{5:00}.{6:000}_{7}.jpg", path_result, instance_id, alpr_plate.PlateNumber, time_stamp.Hour, time_stamp.Minute, time_stamp.Second, time_stamp.Millisecond, str_sufix)
            Case "ocr_raw"
                str_file = String.Format("{0}\{1:00000}_{2}_{3:00}{4:00}{5:00}.{6:000}_{7}_{8}x{9}.raw", path_result, instance_id, alpr_plate.PlateNumber, time_stamp.Hour, time_stamp.Minute, time_stamp.Second, time_stamp.Millisecond, str_sufix, img_width, img_height)
            Case "environment"
                ' The environment image carries its own capture time, so its file name holds both
                ' the plate time and the image time.
                time_stamp_env = New DateTime(alpr_plate.ImageEnvironment.GetTimeStamp * 10000)
                str_file = String.Format("{0}\{1:00000}_{2}_{3:00}{4:00}{5:00}.{6:000}_{7:00}{8:00}{9:00}.{10:000}_{11}.jpg", path_result, instance_id, alpr_plate.PlateNumber, time_stamp.Hour, time_stamp.Minute, time_stamp.Second, time_stamp.Millisecond, time_stamp_env.Hour, time_stamp_env.Minute, time_stamp_env.Second, time_stamp_env.Millisecond, str_sufix)
        End Select
        SaveImage(str_file, image_bytes)
    End Sub

    Private Sub SaveImage(ByVal file_name As String, ByVal image_data As Byte())

        Dim fs As FileStream

        ' FileMode.Create overwrites an existing file, so two saves that produce the same name
        ' keep only the last image.
        fs = New FileStream(file_name, FileMode.Create)
        Try
            fs.Write(image_data, 0, image_data.Length)
        Finally
            ' Closing in Finally releases the file handle even when Write throws.
            fs.Close()
        End Try

    End Sub

    Public Function ExtractPlateImage(ByVal src_image As VxImage, ByVal pp As Integer()) As VxImage

        Dim rectangle_image As Rectangle
        ' pp holds left, top, right and bottom; for example {10,20,110,50} becomes a rectangle at
        ' (10,20) that is 100 wide and 30 high.
        rectangle_image = New Rectangle(pp(0), pp(1), pp(2) - pp(0), pp(3) - pp(1))
        Return (src_image.CreateImageRegion(rectangle_image, src_image.GetImageType))

    End Function

#Region "OSD in the input image"

    Public Function DrawRectangleOverlay(ByVal img_source As VxImage, ByVal plate_rect As Integer(), ByVal rect_color As Color, ByVal rect_stroke_pixels As Integer) As VxImage
        Dim plates_list As List(Of Point())
        Dim delta_width As Integer
        Dim delta_height As Integer
        Dim rect_pts As Point()
        Dim bmpContent As Bitmap
        Dim gpx As Graphics = Nothing
        Dim pen_rect As Pen = Nothing
        Dim vx_res As VxImage
        plates_list = New List(Of Point())
        delta_width = 4
        delta_height = 4
        ' Corners go clockwise from top-left, each pushed 4 pixels outward; plate_rect
        ' {100,50,200,80} gives (96,46), (204,46), (204,84) and (96,84).
        rect_pts = New Point(3) {}
        rect_pts(0) = New Point(plate_rect(0) - delta_width, plate_rect(1) - delta_height)
        rect_pts(1) = New Point(plate_rect(2) + delta_width, plate_rect(1) - delta_height)
        rect_pts(2) = New Point(plate_rect(2) + delta_width, plate_rect(3) + delta_height)
        rect_pts(3) = New Point(plate_rect(0) - delta_width, plate_rect(3) + delta_height)
        plates_list.Add(rect_pts)
        bmpContent = img_source.CreateBitmapWrapper
        If ((bmpContent Is Nothing)) Then
            ' Returns Nothing when the source cannot be wrapped as a Bitmap, before any GDI object
            ' is created.
            Return Nothing
        End If
        Try
            'Draw source image into the bitmap defined externally
            gpx = Graphics.FromImage(bmpContent)
            gpx.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
            ' Create pen.
            pen_rect = New Pen(rect_color, CSng(rect_stroke_pixels))
            ' Draw rectangle to screen.
            For Each rect_pts In plates_list
                If ((rect_pts Is Nothing) = False) Then
                    gpx.DrawPolygon(pen_rect, rect_pts)
                End If
            Next
            'Wrap back to VxImage
            vx_res = VxImage.vxCreateFromBitmap(bmpContent, 0, 95, VxImage.ImageType.VX_JPEG, 0, Nothing)
        Finally
            pen_rect?.Dispose()
            'Release contexts
            gpx?.Dispose()
            ' The pen, graphics context and bitmap are disposed whether or not drawing succeeds,
            ' after the result has been wrapped.
            bmpContent.Dispose()
        End Try
        Return vx_res
    End Function

    Public Function DrawTextOverlay(ByVal img_source As VxImage, ByVal text_overlay As String, ByVal text_position As Point, ByVal text_font As Font, ByVal text_fore_color As Color, ByVal text_background_color As Color) As VxImage
        Dim bmpContent As Bitmap
        Dim gpx As Graphics = Nothing
        Dim myBrush As Brush = Nothing
        Dim brush_back As Brush = Nothing
        Dim padding As Single
        Dim pos As PointF
        Dim sizeText As SizeF
        Dim rect_text As RectangleF
        Dim vx_res As VxImage
        bmpContent = img_source.CreateBitmapWrapper
        ' Or evaluates both operands; a missing bitmap or a missing font returns Nothing.
        If ((bmpContent Is Nothing) Or (text_font Is Nothing)) Then
            Return Nothing
        End If
        Try
            'Draw source image into the bitmap defined externally
            gpx = Graphics.FromImage(bmpContent)
            gpx.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
            ' Create brush for drawing.
            myBrush = New SolidBrush(text_fore_color)
            brush_back = New SolidBrush(text_background_color)
            padding = 2
            pos = New PointF(text_position.X, text_position.Y)
            ' Create background for plate, if required
            If (text_background_color <> Color.Transparent) Then
                'Font text_length
                sizeText = gpx.MeasureString(text_overlay, text_font, pos, StringFormat.GenericDefault)
                ' With pos (10,20) and a measured size of 60x15, the background is (8,18) and
                ' 64x19, a 2-pixel margin on every side.
                rect_text = New RectangleF((pos.X - padding), (pos.Y - padding), (sizeText.Width + padding + padding), (sizeText.Height + padding + padding))
                gpx.FillRectangle(brush_back, rect_text)
            End If

            ' Draw plate number string to screen.
            gpx.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
            ' Text is drawn after the background fill so that it stays on top.
            gpx.DrawString(text_overlay, text_font, myBrush, pos)
            'Wrap back to VxImage
            vx_res = VxImage.vxCreateFromBitmap(bmpContent, 0, 95, VxImage.ImageType.VX_JPEG, 0, Nothing)
        Finally
            'Release contexts
            myBrush?.Dispose()
            brush_back?.Dispose()
            gpx?.Dispose()
            bmpContent.Dispose()
        End Try
        Return vx_res
    End Function

#End Region

#End Region

End Class
