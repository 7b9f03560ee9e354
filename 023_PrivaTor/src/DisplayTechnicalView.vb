' Fills the main form's technical view from the global state. initialize_view resets labels and
' pictures and loads one list item per configured ALPR file, DisplayVideoFrames paints the live
' frame, and ProcDisplayNewPlate and the plates history show the latest reads. A UI timer started
' in the constructor polls every 3000 ms: UpdateListRunners refreshes each camera's list item and
' status, and its count of running cameras decides whether DisplayMonitoResults shows clock,
' uptime and GPS or blanks them. Every method writes through the global _view, so _view must be
' set before any of them runs.
Imports SyriRen
Imports System.IO
Imports PelveMex
Imports BeldeNix
Imports System.Threading
Imports Pelrarix.Core 'for Config methods


Public Class DisplayTechnicalView
    Private Const TIMER_RUNNER_STATUS_PERIOD = 3000 'm_sec

    ''' <summary>
    ''' This is a Windows Forms timer, so ticks run on the UI thread and can touch the form's
    ''' controls directly.
    ''' </summary>
    WithEvents _timerRunnerStatus As System.Windows.Forms.Timer

    Public Sub New()

        _timerRunnerStatus = New System.Windows.Forms.Timer()

        _timerRunnerStatus.Interval = TIMER_RUNNER_STATUS_PERIOD
        _timerRunnerStatus.Start()

    End Sub

    Public Sub initialize_view()

        _view.LBPlatesHistory.Items.Clear()
        _view.LabelLastPlateNumber.Text = ""
        _view.LabelExtPlatesRead.Text = "0"
        _view.LabelExtAlprCamera.Text = ""

        ' Clear the video frames
        _view.PBVideoLive.Image = Nothing
        _view.PBIsolatedPlate.Image = Nothing
        _view.PBAlprImage.Image = Nothing

        ' Reset the Plate fields
        ProcDisplayNewPlate(Nothing)

        ' Update the StatusBar message
        DisplayMsgStatus("Ready.")

        ' Load the ALPR files
        Dim InitialImageCounter As Integer = 2
        _view.LVListAlpr.Items.Clear()
        ' Each configured ALPR file becomes one list item with image 2, until a timer tick sets
        ' the image for that camera's status.
        For i As Integer = 0 To _config.GetNumAlprFiles - 1
            ' Create the item to be added to the ListView
            _view.LVListAlpr.Items.Add(GetAlprDescription(_config.Item(i)), InitialImageCounter)
        Next i

    End Sub

    Public Sub select_listview_item(ByVal index As Integer)

        ' Select the item in the list view
        If index >= 0 And index < _view.LVListAlpr.Items.Count Then

            _view.LVListAlpr.Items(index).Selected = True

        End If

    End Sub

    Public Sub DisplayVideoFrames(ByVal alpr_camera As InfoCameraAlpr, alpr_video As Boolean, update_video_info As Boolean, video_fps As Single, display_fps As Single)

        ' A Nothing camera leaves both the picture and the info label unchanged.
        If alpr_camera IsNot Nothing Then

            Dim BmpRoot As Bitmap = Nothing
            Dim video_info As String = ""

            ' Lets' get the last OCR image available
            Dim frameId As VxImage = GetVideoFrame(alpr_camera.GetAlprId(), alpr_video)

            ' Does the OCR image exist?
            If Not frameId Is Nothing Then

                ' BmpRoot stays Nothing when no frame is available, which clears the picture box
                ' unless a status image replaces it below.
                BmpRoot = frameId.CreateBitmapWrapper
            End If

            ' A camera that is off shows the not-working image whatever the stream, while a
            ' disconnection shows no-signal only for the OCR video.
            If alpr_camera?.CameraStatus = InfoCameraAlpr.tCameraStatus.CAMERA_OFF Then

                BmpRoot = My.Resources.not_working

            ElseIf (alpr_video AndAlso alpr_camera?.CameraStatus = InfoCameraAlpr.tCameraStatus.CAMERA_DISCONNECTED) Then

                BmpRoot = My.Resources.no_signal

            End If
            _view.PBVideoLive.Image = BmpRoot

            If update_video_info Then

                If Not frameId Is Nothing Then

                    If alpr_video Then

                        video_info = "OCR Video"
                    Else

                        video_info = "Context Video"
                    End If

                    ' For example "OCR Video:1920x1080 pixels Stream:30 FPS / Display:15 FPS";
                    ' without a frame the label is set to an empty string.
                    video_info = String.Format("{0}:{1}x{2} pixels Stream:{3:0} FPS / Display:{4:0} FPS", video_info, frameId.Width, frameId.Height, video_fps, display_fps)

                End If
                _view.LabelExtAlprCamera.Text = video_info

            End If

        End If

    End Sub

    Private Sub _timerRunnerStatus_Tick(sender As Object, e As EventArgs) Handles _timerRunnerStatus.Tick

        ' True when at least one runner reports on after the statuses are refreshed.
        Dim riis_on As Boolean = UpdateListRunners() > 0

        DisplayMonitoResults(riis_on)

    End Sub

    Private Sub DisplayMonitoResults(ByVal byval_b_on As Boolean)

        If _view IsNot Nothing Then

            If byval_b_on Then

                ' The clock uses local time, and the uptime below is the milliseconds since
                ' _tAppStart, so 3,900,000 ms is formatted as "1 hours 5 min".
                _view.LabelResSystemTime.Text = String.Format("{0:00}:{1:00}:{2:00}", Now.Hour, Now.Minute, Now.Second)

                ' The application start time
                _view.LabelResUpTime.Text = GetUptimeString(GetTime() - _tAppStart)

                ' Process GPS position
                Dim time_stamp As Long
                Dim longitude As Double = -1
                Dim latitude As Double = -1
                Dim speed As Double
                Dim altitude As Double
                Dim course As Double

                Dim b_gps_processed As Boolean = False

                If _gps IsNot Nothing Then

                    b_gps_processed = _gps.GetPosition(time_stamp, latitude, longitude, speed, altitude, course)

                End If

                ' Without a fix, GetPosition leaves the outputs untouched, so "?" is shown instead
                ' of the -1 defaults.
                If b_gps_processed Then

                    _view.LabelResLatitude.Text = String.Format("{0:0.000000000000}", latitude)
                    _view.LabelResLongitude.Text = String.Format("{0:0.000000000000}", longitude)

                Else

                    _view.LabelResLatitude.Text = "?"
                    _view.LabelResLongitude.Text = "?"

                End If

            Else

                _view.LabelResSystemTime.Text = ""
                _view.LabelResUpTime.Text = ""
                _view.LabelResLatitude.Text = ""
                _view.LabelResLongitude.Text = ""

            End If

        End If

    End Sub

    Public Function UpdateListRunners() As Integer

        Dim num_cameras As Integer = _alprCameras.GetNumCameras

        For index As Integer = 0 To num_cameras - 1

            ' Does the item exist?
            Dim cameraItem As InfoCameraAlpr = _alprCameras.GetAlprCamera(-1, index)

            Dim cameraName As String = cameraItem.AlprDescription
            ' The integer status is stored on the camera and doubles as the item's image index, so
            ' the status values must line up with the list view's images.
            Dim status As Integer = GetVideoAlprStatus(cameraItem.GetAlprId())

            cameraItem.CameraStatus = status

            ' Camera index i maps straight to list item i as loaded in initialize_view, so the
            ' list needs an item for every camera.
            Dim item As ListViewItem = _view.LVListAlpr.Items(index)

            ' Text and image are assigned only when they change, which avoids repainting on every
            ' tick.
            If item.Text <> cameraName Then

                item.Text = cameraName

            End If

            If item.ImageIndex <> status Then

                item.ImageIndex = status

            End If

        Next

        Return _alprCameras.GetNumRunnersOn

    End Function

    Public Sub DisplayMsgStatus(msg As String, Optional is_error As Boolean = False)

        Dim formatted_msg As String = msg

        ' An empty message stays unprefixed so the status bar clears; any other message gets the
        ' local time, as in "14:05:09 Ready."
        If Not formatted_msg = "" Then
            Dim utc_now As DateTime = Now()
            formatted_msg = String.Format("{0:00}:{1:00}:{2:00} {3}", utc_now.Hour, utc_now.Minute, utc_now.Second, msg)
        End If

        ' The dark layout uses yellow and any other layout midnight blue, while errors are red in
        ' both.
        If _viewLayout = ViewLayout.EnumViewLayout.LAYOUT_DARK Then

            If Not is_error Then
                _view.LabelStatus.ForeColor = Color.Yellow
            Else
                _view.LabelStatus.ForeColor = Color.Red
            End If
        Else
            If Not is_error Then
                _view.LabelStatus.ForeColor = Color.MidnightBlue
            Else
                _view.LabelStatus.ForeColor = Color.Red
            End If

        End If

        _view.LabelStatus.Text = formatted_msg
        ' Refresh repaints immediately, so the message appears even if the UI thread stays busy
        ' right after.
        _view.LabelStatus.Refresh()

    End Sub

    Public Sub ProcDisplayNewPlate(ByVal alpr_camera As InfoCameraAlpr)

        Dim alpr_plate As AlprPlate = Nothing
        ' A Nothing camera, or a camera with no plate yet, takes the Else branch, which blanks
        ' every field.
        If alpr_camera IsNot Nothing Then

            alpr_plate = alpr_camera.GetLastAlprPlate()

        End If

        If alpr_plate IsNot Nothing Then

            _view.LabelResAlprId.Text = alpr_camera.GetAlprId.ToString()
            _view.LabelLastPlateNumber.Text = alpr_plate.PlateNumber
            _view.LabelResPlateNumber.Text = alpr_plate.PlateNumber

            ' Country and region
            Dim country_region As String = alpr_plate.PlateCountry

            ' The region is prepended unless it is UNKNOWN or empty: region "Texas" with country
            ' "United States" gives "Texas / United States".
            If Not alpr_plate.PlateRegion = "UNKNOWN" And Not alpr_plate.PlateRegion = "" Then
                country_region = alpr_plate.PlateRegion & " / " & country_region

            End If
            _view.LabelResCountryAndRegion.Text = country_region
            _view.LabelResPlateCategory.Text = alpr_plate.PlateCategory
            _view.LabelResSpeed.Text = String.Format("{0:0.0} Km/h", alpr_plate.VehicleSpeed)
            _view.LabelResGlobalConfidence.Text = String.Format("{0:0.0} %", alpr_plate.GlobalConfidence)
            _view.LabelResCharactersHeight.Text = String.Format("{0:0.0} (px)", alpr_plate.AvgDigitsHeight)

            _view.LabelResRoiId.Text = alpr_plate.RoiId.ToString()
            _view.LabelResMultiplateRate.Text = String.Format("{0}", alpr_plate.MultiplateRate)
            _view.LabelResOcrTime.Text = String.Format("{0:0.0} (ms)", alpr_plate.ProcessingTimeOCR)

            If alpr_plate.Signaled Then

                _view.LabelResMode.Text = "Signaled"

            Else

                _view.LabelResMode.Text = "Freeflow"

            End If
            _view.LabelResMake.Text = alpr_plate.VehicleMake
            _view.LabelResModel.Text = alpr_plate.VehicleModel
            _view.LabelResVehicleColor.Text = alpr_plate.VehicleColor

            _view.LabelExtPlatesRead.Text = String.Format("{0}", alpr_camera.GetNumPlatesRead)

            ' Get the time stamp of the latest plate read
            Dim formatted_time_stamp As DateTime = New DateTime(alpr_plate.TimeStamp * 10000, DateTimeKind.Local)
            ' TimeStamp is in milliseconds, and times 10000 gives ticks, read here as local time.
            _view.LabelResTimeStamp.Text = String.Format("{0:00}:{1:00}:{2:00}", formatted_time_stamp.Hour, formatted_time_stamp.Minute, formatted_time_stamp.Second)

            Dim vehicle_direction As String = "Unknown"
            ' Any direction other than closer or farther leaves "Unknown".
            Select Case alpr_plate.VehicleDirection
                Case TypeVehicleDirection.GETTING_CLOSER
                    vehicle_direction = "Closer"

                Case TypeVehicleDirection.GETTING_FARTHER
                    vehicle_direction = "Farther"
            End Select
            _view.LabelResVehicleDirection.Text = vehicle_direction

            'Set Minimal values!
            _view.LabelResPlateMinimalist.Text = alpr_plate.PlateNumber

            ' The minimal labels copy the already formatted full labels, so both views show the
            ' same text.
            _view.LabelResMakeMinimalist.Text = _view.LabelResMake.Text
            _view.LabelResModelMinimalist.Text = _view.LabelResModel.Text
            _view.LabelResVehicleColorMinimalist.Text = _view.LabelResVehicleColor.Text

            _view.LabelResVehicleDirectionMinimalist.Text = _view.LabelResVehicleDirection.Text
            _view.LabelResSpeedMinimalist.Text = _view.LabelResSpeed.Text

            'Show the Image

            If Not alpr_plate.ImageOcr Is Nothing Then
                'Show Images on screen
                _view.PBAlprImage.Image = alpr_plate.ImageOcr.CreateBitmapWrapper()

                ' With no plate ("NONE"), the isolated-plate picture keeps whatever it showed
                ' before.
                If Not alpr_plate.PlateNumber = "NONE" Then
                    'Overwrite the output image only if a plate number has been detected
                    Dim rect_plate As New Rectangle(alpr_plate.PlatePosition(0), alpr_plate.PlatePosition(1), alpr_plate.PlatePosition(2) - alpr_plate.PlatePosition(0), alpr_plate.PlatePosition(3) - alpr_plate.PlatePosition(1))
                    ' PlatePosition holds left, top, right and bottom, so (100, 50, 300, 110)
                    ' gives a 200x60 rectangle; intersecting with the image bounds clips any part
                    ' outside the frame.
                    rect_plate.Intersect(New Rectangle(0, 0, alpr_plate.ImageOcr.Width, alpr_plate.ImageOcr.Height))

                    Dim pla_roi As VxImage = alpr_plate.ImageOcr.CreateImageRegion(rect_plate, alpr_plate.ImageOcr.GetImageType)

                    ' When no region is returned, the previous isolated image remains.
                    If Not pla_roi Is Nothing Then
                        _view.PBIsolatedPlate.Image = pla_roi.CreateBitmapWrapper
                    End If

                End If

            Else

                ' There is no image available. Just show the default image
                _view.PBAlprImage.Image = Nothing

            End If

        Else

            ' There is no plate available. Let's reset the status of the values
            _view.LabelResAlprId.Text = ""
            _view.LabelLastPlateNumber.Text = ""
            _view.LabelResPlateNumber.Text = ""
            _view.LabelResCountryAndRegion.Text = ""
            _view.LabelResPlateCategory.Text = ""
            _view.LabelResGlobalConfidence.Text = ""
            _view.LabelResSpeed.Text = ""
            _view.LabelResCharactersHeight.Text = ""
            _view.LabelResRoiId.Text = ""
            _view.LabelResMultiplateRate.Text = ""
            _view.LabelResOcrTime.Text = ""
            _view.LabelResMode.Text = ""
            _view.LabelExtPlatesRead.Text = ""
            _view.LabelResTimeStamp.Text = ""
            _view.LabelResVehicleDirection.Text = ""
            _view.LabelResMake.Text = ""
            _view.LabelResModel.Text = ""
            _view.LabelResVehicleColor.Text = ""
            _view.LabelResPlateMinimalist.Text = ""
            _view.LabelResMakeMinimalist.Text = ""
            _view.LabelResModelMinimalist.Text = ""
            _view.LabelResVehicleColorMinimalist.Text = ""
            _view.LabelResVehicleDirectionMinimalist.Text = ""
            _view.LabelResSpeedMinimalist.Text = ""

            ' Both pictures are cleared here, unlike the plate branch, which may keep an older
            ' isolated plate.
            _view.PBAlprImage.Image = Nothing
            _view.PBIsolatedPlate.Image = Nothing

        End If

    End Sub

    Public Sub AddPlateToPlatesHistory(ByVal tp_plate As InfoCameraAlpr.TuplaTimePlate)

        ' Get the time stamp of the latest plate read
        Dim formatted_time_stamp As DateTime = New DateTime(tp_plate.TimeStamp * 10000, DateTimeKind.Local)

        ' Keeps at most MAX_NUM_PLATES_RECORDS (100) entries by dropping the oldest before adding.
        If _view.LBPlatesHistory.Items.Count >= MAX_NUM_PLATES_RECORDS Then
            _view.LBPlatesHistory.Items.RemoveAt(0)

        End If
        _view.LBPlatesHistory.Items.Add(String.Format("{0:00}:{1:00}:{2:00} {3}", formatted_time_stamp.Hour, formatted_time_stamp.Minute, formatted_time_stamp.Second, tp_plate.PlateNumber))
        ' Selecting the newest entry brings it into view.
        _view.LBPlatesHistory.SelectedIndex = _view.LBPlatesHistory.Items.Count - 1

    End Sub

    Public Sub RebuildPlatesHistory(ByVal alpr_camera As InfoCameraAlpr)

        ' Cleared even when the camera is Nothing, so switching to no camera empties the history.
        _view.LBPlatesHistory.Items.Clear()
        If Not alpr_camera Is Nothing Then

            Dim _plates_stored As List(Of InfoCameraAlpr.TuplaTimePlate) = alpr_camera.GetPlatesStored

            ' Add the items in the same order on LBPlatesHistory
            For Each Plate As InfoCameraAlpr.TuplaTimePlate In _plates_stored

                ' Replays the stored plates in their stored order through the same path, so the
                ' 100-entry cap still applies.
                AddPlateToPlatesHistory(Plate)

            Next

        End If

    End Sub

End Class
