' Keeps a rolling in-memory list of recognized plates and, when the configuration enables saving,
' writes each new plate to a per-day results file, plus its full image and a cropped plate image
' as JPEG files. add_new is the entry point: it trims the list, stores the plate, then turns the
' plate's millisecond timestamp into a DateTime that names both the day folder and the image
' files. add_new calls SaveCSV. SaveTXT writes the same fields as fixed-width columns to the same
' day-named .txt file name. Each save method writes a header row only when its file did not exist
' before the call.
Imports SyriRen
Imports Pelrarix.Core.Common

Imports System.IO
Imports BeldeNix
Imports System.Drawing.Imaging

Public Class PlateRecords
    Private _records As New List(Of AlprPlate)
    ''' <summary>
    ''' Shared and public, so one value governs every instance; add_new drops an entry only when
    ''' Count equals this value exactly.
    ''' </summary>
    Public Shared MAX_RECORDS As Integer = 50

    Public ReadOnly Property GetNumRecords() As Integer
        Get
            Return _records.Count
        End Get
    End Property

    Public Sub Clear()
        _records.Clear()
    End Sub

    Default Public ReadOnly Property GetRecord(ByVal index As Integer) As AlprPlate
        Get
            ' Any index outside 0 to Count-1, negative included, yields Nothing rather than an
            ' exception.
            If index >= 0 And index < _records.Count Then
                Return _records.Item(index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Sub add_new(ByVal alpr_plate As AlprPlate, ByVal ptr_config As ConfigDoc)

        'remove oldest if list is full
        If _records.Count = MAX_RECORDS Then
            ' New plates are appended at the end, so index 0 is always the oldest kept plate; with
            ' 50 held, the 51st add drops the first and Count stays 50.
            _records.RemoveAt(0)
        End If

        ' The plate is kept in memory even when saving to disk is disabled.
        _records.Add(alpr_plate)

        ' TimeStamp is read as milliseconds since the DateTime origin (1/1/0001), so it is scaled
        ' by 10,000 ticks per millisecond; a value of 1000 gives 10,000,000 ticks, one second past
        ' midnight of that origin.
        Dim tfm As DateTime = New System.DateTime(alpr_plate.TimeStamp * TimeSpan.TicksPerMillisecond)
        Dim d_res As String = String.Format("{0:00}:{1:00}:{2:00} {3}", tfm.Hour, tfm.Minute, tfm.Second, alpr_plate.PlateNumber)
        If (ptr_config.ResultsPublish.EnableSaveResults = True) Then

            'create directory (if enabled to save)
            Dim dir_results As String = ptr_config.ResultsPublish.ResultsDirectory
            ' The folder name is day, month and four-digit year with no separators: day 5, month
            ' 3, year 7 gives "05030007" under the results directory.
            dir_results = String.Format("{0}\{1:00}{2:00}{3:0000}", dir_results, tfm.Day, tfm.Month, tfm.Year)

            ' CreateDirectory also creates any missing parent folders of the results directory.
            If System.IO.Directory.Exists(dir_results) = False Then
                System.IO.Directory.CreateDirectory(dir_results)
            End If

            'save results in some format
            SaveCSV(ptr_config.InstanceID, dir_results, alpr_plate)

            'save image related with this plate
            If Not alpr_plate.ImageOcr Is Nothing Then

                'create filename
                Dim FileName As String = String.Format("{0}\{1:00}{2:00}{3:00}_{4:00}{5:00}{6:00}_{7}", dir_results, tfm.Hour, tfm.Minute, tfm.Second, tfm.Day, tfm.Month, tfm.Year, alpr_plate.PlateNumber)
                'save image as jpg

                Dim refImageData() As Byte = alpr_plate.ImageOcr.GetImageBytesAs()

                ' The base name is hour, minute and second, then day, month and year, then the
                ' plate number; the year keeps all of its digits despite the "00" format. The full
                ' frame is written here, before the crop is attempted.
                File.WriteAllBytes(FileName & "_image.jpg", refImageData)

                'save images related with this plate
                Try
                    'save plate image
                    Dim imgInfPrevious As vaxocr_api_dotnet.VaxImageInfo = Nothing
                    ' Crops the plate rectangle out of the same JPEG bytes and returns raw RGB
                    ' with its width and height for VxImage. Any exception in this block is
                    ' swallowed, which leaves only the results row and the _image.jpg file for
                    ' that plate.
                    imgInfPrevious = vaxocr_api_dotnet.VaxOcrApi.util_get_image_region_rgb(New vaxocr_api_dotnet.VaxImageInfo() With {.ImageData = refImageData, .ImageFormat = vaxocr_api_dotnet.VaxImageInfo.OcrImageFormat.OCR_IMAGE_FORMAT_JPG, .ImageSize = refImageData.Length}, alpr_plate.PlatePosition)

                    'create vaximage from rgb
                    Dim vxImage As VxImage = VxImage.vxCreateFromRGB(imgInfPrevious.ImageData, imgInfPrevious.ImageWidth, imgInfPrevious.ImageHeight)

                    'save to image format    

                    Dim refCodeData() As Byte = vxImage.GetImageBytesAs()

                    'save to file
                    File.WriteAllBytes(FileName & "_code.jpg", refCodeData)

                Catch ex As Exception

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes one fixed-width row per plate to a day-named .txt file in dir_results. Each field is
    ''' left-aligned and padded so that it lines up under the matching header column.
    ''' </summary>
    Public Sub SaveTXT(ByVal instance_id As Integer, ByVal dir_results As String, ByVal alpr_plate As AlprPlate)
        Dim tfm As DateTime = New System.DateTime(alpr_plate.TimeStamp * TimeSpan.TicksPerMillisecond)
        Dim var_header() As String = New String() {"ID", "Time", "Date", "Plate Number", "Confidence", "Height (px)", "Proc Time (ms)", "Multiplate", "Country", "Roi ID"}
        Dim FileName As String = String.Format("{0}\{1:00}{2:00}{3:0000}.txt", dir_results, tfm.Day, tfm.Month, tfm.Year)
        ' Time and milliseconds fill 16 characters ("hh:mm:ss." is 9, plus milliseconds padded to
        ' 7), which matches the 16-wide Time header. The date fills 14 ("dd/MM/" is 6, plus the
        ' year padded to 8), which matches the 14-wide Date header.
        Dim val_results As String = String.Format("{0,-6}{1:00}:{2:00}:{3:00}.{4,-7:000}{5:00}/{6:00}/{7,-8:0000}{8,-15}{9,-12:0.00}{10,-13:0}{11,-15:0}{12,-13:0}{13,-24}{14,-3:0}", instance_id, tfm.Hour, tfm.Minute, tfm.Second, tfm.Millisecond, tfm.Day, tfm.Month, tfm.Year, alpr_plate.PlateNumber, alpr_plate.GlobalConfidence, alpr_plate.AvgDigitsHeight, alpr_plate.ProcessingTimeOCR, alpr_plate.MultiplateRate, alpr_plate.PlateCountry, alpr_plate.RoiId)

        ' Existence must be checked before the writer opens, because opening in append mode
        ' creates the file and the header would then never be written.
        Dim already_exist As Boolean = File.Exists(FileName)

        Dim stream_write As StreamWriter = New StreamWriter(FileName, True)
        If already_exist = False Then
            Dim var_header_str As String = String.Format("{0,-6}{1,-16}{2,-14}{3,-15}{4,-12}{5,-13}{6,-15}{7,-13}{8,-24}{9,-12}", var_header(0), var_header(1), var_header(2), var_header(3), var_header(4), var_header(5), var_header(6), var_header(7), var_header(8), var_header(9))
            stream_write.WriteLine(var_header_str)
        End If
        stream_write.WriteLine(val_results)
        stream_write.Close()
    End Sub

    ''' <summary>
    ''' Same fields as SaveTXT, comma-separated and written to the same day-named .txt file name.
    ''' Confidence is rounded to a whole number here, whereas SaveTXT keeps two decimals.
    ''' </summary>
    Public Sub SaveCSV(ByVal instance_id As Integer, ByVal dir_results As String, ByVal alpr_plate As AlprPlate)
        Dim tfm As DateTime = New System.DateTime(alpr_plate.TimeStamp * TimeSpan.TicksPerMillisecond)
        Dim var_header() As String = New String() {"OCR ID", "Time", "Date", "Plate Number", "Confidence", "Height (px)", "Proc Time (ms)", "Multiplate", "Country", "Roi ID"}
        Dim FileName As String = String.Format("{0}\{1:00}{2:00}{3:0000}.txt", dir_results, tfm.Day, tfm.Month, tfm.Year)
        Dim val_results As String = String.Format("{0},{1:00}:{2:00}:{3:00}.{4:000},{5:00}/{6:00}/{7:0000},{8},{9:0},{10:0},{11:0},{12:0},{13},{14:0}", instance_id, tfm.Hour, tfm.Minute, tfm.Second, tfm.Millisecond, tfm.Day, tfm.Month, tfm.Year, alpr_plate.PlateNumber, alpr_plate.GlobalConfidence, alpr_plate.AvgDigitsHeight, alpr_plate.ProcessingTimeOCR, alpr_plate.MultiplateRate, alpr_plate.PlateCountry, alpr_plate.RoiId)

        ' Checked before opening for the same reason as in SaveTXT: the append-mode writer creates
        ' a missing file.
        Dim already_exist As Boolean = File.Exists(FileName)

        Dim stream_write As StreamWriter = New StreamWriter(FileName, True)
        If already_exist = False Then
            Dim var_header_str As String = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9}", var_header(0), var_header(1), var_header(2), var_header(3), var_header(4), var_header(5), var_header(6), var_header(7), var_header(8), var_header(9))
            stream_write.WriteLine(var_header_str)
        End If
        stream_write.WriteLine(val_results)
        stream_write.Close()
    End Sub

End Class
