' Runs a desktop window that pulls frames from a video loop, passes each new frame to the plate
' OCR engine and lists the plates it reads. A WinForms timer drives this on the UI thread: each
' tick takes the loop's latest frame, shows it, runs OCR once it is initialized, adds the results
' to a record history kept row for row with a list box, and refreshes the status labels. Starting
' and stopping go through start_stop_system, which brings the video loop up before the OCR and
' stops the loop again if the OCR fails. The configuration document is loaded, saved and exported
' here, and a modified flag decides whether closing asks to save.
Imports Pelrarix.plugin.PostNotification
Imports Pelrarix.Common.Instrumentation
Imports Pelrarix.Common.EnvironmentInfo
Imports Pelrarix.Host
Imports Pelrarix.plugin.JSONNotification
Imports Pelrarix.Core.LifeCycle
Imports Pelrarix.Core.Datastore
Imports Pelrarix.Common.Log

Imports System.IO
Imports System.Threading

Imports TorneRo
Imports VaxAlpr = vaxocr_api_dotnet
Imports BeldeNix
Imports SyriRen
Imports VelreLix
Imports VelreLixDotNet

Public Class MainForm
    ''' <summary>
    ''' Longest gap, in milliseconds, between the tick's chrono reading and the last frame's
    ''' timestamp before the view switches to the no-signal image.
    ''' </summary>
    Private Const TIMEOUT_RECONNECTION As Integer = 5000    ' In miliseconds
    Private Const DISPLAY_VIDEO_FPS As Integer = 10
    ''' <summary>
    ''' Minimum gap, in milliseconds, between refreshes of the frame-rate and up-time labels, so
    ''' they change at most about once every three seconds.
    ''' </summary>
    Private Const TIMEOUT_UPDATE_LABELS As Integer = 3000
    ' Banner dialog class
    Private Shared _dlgBanner As FormBanner = Nothing
    ''' <summary>
    ''' Runs on the UI thread, so its Tick handler may touch controls directly; it is started and
    ''' stopped only by start_stop_video_loop.
    ''' </summary>
    Private WithEvents _timer_video As New System.Windows.Forms.Timer

    ' -------------------------------------------------------------------------------------------------------- 
    ' Public methods
    ' -------------------------------------------------------------------------------------------------------- 

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ' -------------------------------------------------------------------------------------------------------- 
    ' Internals
    ' -------------------------------------------------------------------------------------------------------- 
    Private _config As New ConfigDoc
    ''' <summary>
    ''' Nothing means the system is stopped; start_stop_system reads this to decide whether a click
    ''' starts or stops.
    ''' </summary>
    Private _video As VideoLoop = Nothing
    ''' <summary>
    ''' Guards the tick handler; it is taken with a zero timeout, so a tick that cannot get it is
    ''' skipped rather than waiting.
    ''' </summary>
    Private _lock_video As New Object
    ''' <summary>
    ''' Holds the timestamp of the newest frame shown, so a frame is displayed and analysed only
    ''' when its timestamp is greater than this.
    ''' </summary>
    Private _tLastFrame As Long = 0      ' Last time we got a frame from video
    ''' <summary>
    ''' Chrono reading taken when the OCR starts; up-time is the current chrono reading minus this
    ''' value.
    ''' </summary>
    Private _tAppStart As Long = 0       ' Time the OCR was started
    Private _totalPlatesRead As Integer = 0
    ''' <summary>
    ''' Chrono reading at the last label refresh, compared against TIMEOUT_UPDATE_LABELS.
    ''' </summary>
    Private _tPrevFrame As Long = 0      ' Last time the video labels were updated
    Private _ocr As New VaxAlprOper
    ''' <summary>
    ''' True while the configuration differs from what was last written; it adds "&lt;modified&gt;"
    ''' to the file label and makes closing ask to save.
    ''' </summary>
    Private _bMustSave As Boolean = False
    ''' <summary>
    ''' Reset to zero on load and on each start, and incremented once per frame passed to the OCR.
    ''' </summary>
    Private _num_frames As ULong            ' Number of frames analized
    Private _chrono As New Chrono
    ''' <summary>
    ''' Read history whose indexes match the rows of LBPlates, so a selected row index can be used
    ''' directly to fetch its record.
    ''' </summary>
    Private _records As New PlateRecords

    ' -------------------------------------------------------------------------------------------------------- 
    ' Internal methods management
    ' -------------------------------------------------------------------------------------------------------- 
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The timer stays off until a video loop starts, so no tick runs before a source exists.
        _timer_video.Enabled = False
        _num_frames = 0
        _bMustSave = False

        LabelVideoLive.Text = "No video available"
        update_file_name_label()
        LBPlates.Items.Clear()

        ' Built from the full command line, including the executable path, and handed to the
        ' logger and the container builder.
        Dim startInfo As Pelrarix.Common.EnvironmentInfo.StartupContext = New StartupContext(Environment.GetCommandLineArgs())

        PelrarixLogger.Register(startInfo, "vxplateslite", False, False)
        ' | Initializing container
        Try
            ' A TerminateApplicationException from any step in this block ends the process with
            ' exit code -1 after the message; other exceptions are not caught here.
            _container = MainAppContainerBuilder.BuildContainer(startInfo)
            _container.Resolve(Of IAppFolderFactory)().Register()
            DbFactory.RegisterDatabase(_container)

            ' Both plugins get a start event only after the folders and database are registered,
            ' since these calls follow those steps inside the same Try.
            _container.Resolve(Of PostNotificationPlugin)().Handle(New PluginStartEvent())

            _container.Resolve(Of JSONPlugin)().Handle(New PluginStartEvent())
        Catch ex As TerminateApplicationException
            MsgBox(ex.Message, vbCritical, "Error")
            Environment.Exit(-1)
        End Try

        '# Load file if available
        Dim args As String() = System.Environment.GetCommandLineArgs()
        ' args(0) is the executable path, and the first real argument is taken as a file to load.
        ' The file is loaded once the container is built, since loading may save and export it.
        If args.Length > 1 Then
            load_alpr_lite_file(args(1))
        End If
    End Sub


    ''' <summary>
    ''' Closing runs the save prompt first and only then shuts down a running video loop, so a
    ''' cancelled close leaves the system running.
    ''' </summary>
    Private Sub MainForm_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If _bMustSave Then
            Dim iAns As Integer = MsgBox("The current configuration has been modified. Save?", MsgBoxStyle.YesNoCancel)
            Select Case iAns
                ' Answering No discards the changes and falls through to the video shutdown below.
                Case vbNo
                Case vbYes
                    ' A failed or cancelled save cancels the close, so unsaved changes are not
                    ' lost.
                    If SaveFile() = False Then
                        e.Cancel = True
                        Return
                    End If
                Case vbCancel
                    e.Cancel = True
                    Return
            End Select
        End If
        ' Shutdown the video subsystem (if it's running)
        If _video IsNot Nothing Then
            start_stop_video_loop(False)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the shared banner reference without closing an earlier one; CloseBanner must follow
    ''' each call, as start_stop_system does.
    ''' </summary>
    Public Shared Sub ShowBanner(ByVal msg As String)
        _dlgBanner = New FormBanner
        _dlgBanner.Initialize(msg)
        _dlgBanner.Show()
    End Sub


    ''' <summary>
    ''' Needs a prior ShowBanner; the field is cleared afterwards, so a second call without a new
    ''' ShowBanner would find Nothing.
    ''' </summary>
    Public Shared Sub CloseBanner()
        _dlgBanner.Close()
        _dlgBanner = Nothing
    End Sub


    Private Sub ButtonExit_Click(sender As Object, e As EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub

    Private Sub ButtonStartStop_Click(sender As Object, e As EventArgs) Handles ButtonStartStop.Click
        start_stop_system()
    End Sub


    Private Sub ButtonLoad_Click(sender As Object, e As EventArgs) Handles ButtonLoad.Click

        Dim sfd As New OpenFileDialog()
        ' FilterIndex 1 selects the first pair of this filter string, so the dialog opens showing
        ' only .alpr files.
        sfd.Filter = "EvroNor Plates Setup files (*.alpr)|*.alpr|All files (*.*)|*.*"
        sfd.FilterIndex = 1
        sfd.RestoreDirectory = True


        If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            load_alpr_lite_file(sfd.FileName)
        End If

    End Sub


    Private Sub ButtonSetup_Click(sender As Object, e As EventArgs) Handles ButtonSetup.Click
        Dim setup_form As New FormSetup
        ' The license status goes to the setup form together with the configuration, so the form
        ' can reflect what the license allows.
        Dim license_status As VaxAlpr.LicenseStatus() = _ocr.GetLicenseStatus()
        setup_form.DocToForm(_config, license_status)
        If setup_form.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' This compares the configurations before the old one is replaced. An unchanged
            ' configuration keeps a pending modified flag.
            _bMustSave = _bMustSave Or Not _config.Equals(setup_form.GetConfig)
            ' The new configuration takes effect for the next start of the video and OCR, since
            ' both read _config only when they start.
            _config = setup_form.GetConfig
        End If
        Me.update_file_name_label()
    End Sub


    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click
        SaveFile()
    End Sub


    Private Sub ButtonSaveAs_Click(sender As Object, e As EventArgs) Handles ButtonSaveAs.Click
        SaveAsDialog()
    End Sub

    Private Sub ButtonLicense_Click(sender As Object, e As EventArgs) Handles ButtonLicense.Click
        Dim license_status As VaxAlpr.LicenseStatus() = _ocr.GetLicenseStatus()

        ' A Nothing status means the licensing module could not be queried, so no status form is
        ' shown.
        If (license_status Is Nothing) Then
            MsgBox("Error communicating with licensing module / HASP products", vbCritical)
            Return
        End If

        Dim license_form As New FormLicenseStatus
        license_form.Process(license_status)
        license_form.ShowDialog()

    End Sub

    ''' <summary>
    ''' Index -1 means nothing is selected and clears every detail label; any other index reads the
    ''' record at the same position in _records.
    ''' </summary>
    Private Sub LBPlates_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBPlates.SelectedIndexChanged
        If LBPlates.SelectedIndex = -1 Then
            display_license_plate_info(Nothing)
        Else
            display_license_plate_info(_records(LBPlates.SelectedIndex))
        End If
    End Sub

    Private Sub ButtonClearHistory_Click(sender As Object, e As EventArgs) Handles ButtonClearHistory.Click
        ' History and list box are cleared together so their indexes stay in step.
        _records.Clear()
        LBPlates.Items.Clear()
        display_license_plate_info(Nothing)
    End Sub

    Private Sub _timer_video_Tick(sender As Object, e As EventArgs) Handles _timer_video.Tick

        ' Fresh chrono for this tick, read for the label refresh interval and the no-signal check
        ' below.
        Dim tick_chrono As New Chrono

        ' Zero timeout: if the lock is held, this tick returns at once instead of blocking the UI
        ' thread.
        If Monitor.TryEnter(_lock_video, 0) = False Then
            Return
        End If

        Try
            If _video IsNot Nothing Then
                Dim img As VxImage = _video.LastFrame
                ' With img Nothing the ?. comparison yields Nothing, which If treats as False, so
                ' no frame and an old frame are handled alike: nothing is redrawn and no OCR runs.
                If (img?.GetTimeStamp > _tLastFrame) Then
                    _tLastFrame = img.GetTimeStamp
                    ' The previous bitmap is disposed only after the new one is assigned, so the
                    ' picture box never shows a disposed image.
                    Dim oldImage As Image = PBVideo.Image
                    PBVideo.Image = img.CreateBitmapWrapper
                    If oldImage IsNot Nothing Then oldImage.Dispose()

                    ' RunOCR
                    If _ocr.IsInitialized Then
                        ' Frames are counted only when the OCR is initialized, so the count
                        ' reflects frames actually analysed, not frames displayed.
                        _num_frames += 1
                        _ocr.FindPlateOCR(img)
                        Dim plates As List(Of AlprPlate) = _ocr.get_plates()
                        For i As Integer = 0 To plates.Count - 1

                            ' Reorganize records if we reached the history size
                            If _records.GetNumRecords = PlateRecords.MAX_RECORDS Then
                                LBPlates.Items.RemoveAt(0)
                            End If

                            Try
                                _records.add_new(plates.Item(i), _config)
                            Catch ex As Exception
                                ' The read is already in _records, so it is still listed below.
                                MsgBox("Cannot save results: " + ex.Message, vbExclamation)
                            End Try

                            ' TimeStamp is in milliseconds and a Date tick is 100 ns, hence the
                            ' factor 10000; for example 1000 ms becomes 10,000,000 ticks, one
                            ' second.
                            Dim dt As New Date(plates(i).TimeStamp * 10000)
                            ' For a read at 14:05:09 of plate "1234ABC" this gives "14:05:09
                            ' 1234ABC".
                            Dim plate_string As String = String.Format("{0:00}:{1:00}:{2:00} {3}", dt.Hour, dt.Minute, dt.Second, plates(i).PlateNumber)

                            '# Update the LBPlates control
                            LBPlates.Items.Add(plate_string)

                            ' Focus on the last plate read by default
                            If (CBSelectAuto.Checked And LBPlates.Items.Count > 0) Then
                                LBPlates.SelectedIndex = LBPlates.Items.Count - 1
                            End If

                        Next




                    End If

                    ' Update the video framerate labels
                    If ((tick_chrono.GetTime() - _tPrevFrame) > TIMEOUT_UPDATE_LABELS) Then
                        ' Update the video real FPS information
                        LabelVideoLive.Text = String.Format("Video stream: {0}x{1} pixels at {2:0.0} FPS # Frames Analyzed: {3}", img.Width, img.Height, _video.FPS,
                                                       _num_frames)

                        ' Update frame time
                        _tPrevFrame = tick_chrono.GetTime()

                        ' Uodate up-time
                        LabelUpTime.Text = GetUptimeString(_chrono.GetTime() - _tAppStart)
                    End If
                End If

                ' Runs on every tick, new frame or not; once the gap exceeds TIMEOUT_RECONNECTION
                ' (5000 ms), the no-signal image and text replace the live view until a newer
                ' frame arrives.
                If ((tick_chrono.GetTime() - _tLastFrame) > TIMEOUT_RECONNECTION) Then
                    PBVideo.Image = My.Resources.no_signal
                    LabelVideoLive.Text = "No video available"
                End If

            End If
        Finally
            ' In Finally so the lock is released even if the OCR, the record save or a control
            ' update throws.
            Monitor.Exit(_lock_video)
        End Try

    End Sub


    ' -------------------------------------------------------------------------------------------------------- 
    ' Internals
    ' -------------------------------------------------------------------------------------------------------- 
    Private Function SaveFile() As Boolean

        Try
            ' With no file name yet, saving becomes Save As, and its result is returned as is,
            ' including False when the dialog is cancelled.
            If _config.ConfigFileName = "" Then
                Return SaveAsDialog()
            End If

            ' Save current configuration to disk
            File.WriteAllBytes(_config.ConfigFileName, ConfigDoc.Serialize(_config))
            ' The flag is cleared right after the configuration write, before the export runs.
            _bMustSave = False  ' File is saved

            ' Update export file
            ExportToVaxALPRFile(FuncsGlobal.GetExportFileNameFromAlprFile(_config.ConfigFileName))

            ' Update file name label
            update_file_name_label()

            ' True only when the write and the export both finish without throwing; any exception
            ' shows a message and returns False.
            Return True
        Catch ex As Exception
            MsgBox("Cannot save file: " + ex.Message, vbExclamation)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Returns True only when the user confirms a name and the configuration is written; cancelling
    ''' still refreshes the label and returns False.
    ''' </summary>
    Private Function SaveAsDialog() As Boolean

        Dim saveas_dialog As New SaveFileDialog
        Dim ret_val As Boolean = False

        ' Set default directory and filter options.
        saveas_dialog.Filter = "EvroNor Plates Setup files (*.alpr)|*.alpr"
        saveas_dialog.FilterIndex = 2
        saveas_dialog.InitialDirectory = FuncsGlobal.GetDefaultSaveDirectory()

        ' Assign untitled file.alpr name (if necessary)
        If _config.ConfigFileName = "" Then
            ' A configuration that was never saved is offered as "Untitled.alpr"; otherwise the
            ' current name without its folder is offered.
            saveas_dialog.FileName = "Untitled.alpr"
        Else
            saveas_dialog.FileName = Path.GetFileName(_config.ConfigFileName)
        End If

        ' Show the SaveFileDialog object. Here we can assume the file is saved
        ' on the selected directory unless other measures show an error.
        If saveas_dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                ' The chosen path is stored before writing, so the serialized configuration
                ' contains its own file name.
                _config.ConfigFileName = saveas_dialog.FileName
                File.WriteAllBytes(_config.ConfigFileName, ConfigDoc.Serialize(_config))
                _bMustSave = False  ' File is saved
                ret_val = True

                ' Update export file
                ExportToVaxALPRFile(FuncsGlobal.GetExportFileNameFromAlprFile(_config.ConfigFileName))
            Catch ex As Exception
                MsgBox("Cannot save file: " + ex.Message, vbExclamation)
            End Try
        End If

        update_file_name_label()

        Return ret_val
    End Function


    Private Sub ExportToVaxALPRFile(ByVal export_file As String)
        ' AndAlso asks the question only when the file exists; answering No skips the export,
        ' while the configuration file has already been written by the caller.
        If ((File.Exists(export_file)) AndAlso (MsgBox("The file " + Path.GetFileName(export_file) + " already exist. Replace?", MsgBoxStyle.YesNo) = MsgBoxResult.No)) Then Return

        ' Save current configuration to disk
        Dim export As New ExportConfig
        export.Save(export_file, _config)
    End Sub

    ''' <summary>
    ''' Returns True when the file is read, passes the file code check and becomes the current
    ''' configuration; any failure shows the exception message and returns False.
    ''' </summary>
    Private Function load_alpr_lite_file(ByVal file_name As String) As Boolean

        Try
            ' Refreshes the label from the configuration still in place before anything is read.
            update_file_name_label()
            ' Load configuration from disk
            Dim data() As Byte = File.ReadAllBytes(file_name)
            Dim loaded As ConfigDoc

            If data IsNot Nothing Then
                ' Deserialization errors are caught below, so a corrupt file leaves the current
                ' configuration unchanged.
                loaded = ConfigDoc.Deserialize(data)
            Else
                Throw New Exception("Cannot load file: " + Path.GetFileName(file_name))
            End If

            ' A file with the wrong file code is rejected here, before it replaces _config or is
            ' saved.
            If loaded.GetFileCode <> ConfigDoc.VAXALPR_LITE_FILE_ID Then
                Throw New Exception("Cannot load file: Invalid EvroNor Plates Setup archive")
            End If
            _config = loaded

            ' Put the currently loaded file on the CID file name
            If file_name <> _config.ConfigFileName Then
                _config.ConfigFileName = file_name
                SaveFile()
            End If

            ' Cleared whatever SaveFile returned, so a freshly loaded file never counts as
            ' modified.
            _bMustSave = False  ' File is saved

            ' Update file name label
            update_file_name_label()

            Return True
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation)
        End Try

        Return False

    End Function


    ''' <summary>
    ''' Toggles: with no video loop it starts the video then the OCR; with one it stops both.
    ''' Returns False only when the OCR fails to start.
    ''' </summary>
    Private Function start_stop_system() As Boolean

        Dim b_start As Boolean = _video Is Nothing
        Dim caption_save As String = Me.Text
        Dim start_ok As Boolean = True

        Me.Cursor = Cursors.WaitCursor

        If b_start Then
            Me.Text = "Starting. Please Wait..."
            ShowBanner("Connecting Video and Launching OCR. Please wait...")
            ' Counter reset before the loop starts, so the label counts frames only from this run.
            _num_frames = 0
        End If

        If start_stop_video_loop(b_start) Then
            ' After a successful start _video is set, so this starts the OCR; after a stop it is
            ' Nothing, so this shuts the OCR down. An init status of -1 is failure.
            start_ok = (start_stop_ocr(_video IsNot Nothing) > -1)
            If Not start_ok Then
                ' A failed OCR start stops the video loop again, so the next click tries a full
                ' start.
                start_stop_video_loop(False)
            End If
        End If

        If b_start Then
            ' The banner was shown only on start, so it is closed only on start.
            CloseBanner()
        End If
        Me.Text = caption_save
        Me.Cursor = Cursors.Default

        ' Loading, saving, setup and license buttons are enabled only while the OCR is not
        ' running, so the configuration cannot change under a live OCR.
        Dim key_state As Boolean = Not _ocr.IsInitialized
        ButtonLoad.Enabled = key_state
        ButtonSave.Enabled = key_state
        ButtonSaveAs.Enabled = key_state
        ButtonSetup.Enabled = key_state
        ButtonLicense.Enabled = key_state

        Return start_ok
    End Function


    ' -------------------------------------------------------------------------------------------------------- 
    ' Video subsystem control
    ' -------------------------------------------------------------------------------------------------------- 
    Private Function start_stop_video_loop(b_start As Boolean) As Boolean

        ' Reset on both paths; the timer sets the live text again once frames arrive.
        LabelVideoLive.Text = "No video available"

        If b_start Then

            ' Start the video loop for acquiring input video
            _video = New VideoLoop

            ' On failure the half-built loop is shut down and dropped, so _video stays Nothing and
            ' the system stays stopped.
            If Not _video.initialize((_config.AlprVideoSource)) Then
                _video.shutdown()
                _video = Nothing
                MsgBox("Cannot initialize video stream", vbExclamation)
                Return False
            End If


            ' A 100 ms interval gives about ten ticks a second, the rate at which frames are shown
            ' and analysed.
            _timer_video.Interval = 100
            _timer_video.Start()
            ButtonStartStop.Image = My.Resources.alpr_stop
            Return True
        Else
            ' The picture is cleared before the timer stops, and the loop's ?. call makes stopping
            ' work when no loop exists.
            PBVideo.Image = Nothing
            _timer_video.Stop()
            _video?.Shutdown()
            _video = Nothing
            ButtonStartStop.Image = My.Resources.alpr_start
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the OCR's init status on start, -1 if initialization throws, and 1 after a shutdown,
    ''' so callers treat any value above -1 as success.
    ''' </summary>
    Private Function start_stop_ocr(b_start As Boolean) As Integer

        Dim init_status As Integer = -1
        ' Start / Stop OCR
        If b_start Then
            ' Up-time and the plate counter restart with each OCR start.
            _tAppStart = _chrono.GetTime()
            _totalPlatesRead = 0

            Try
                init_status = _ocr.InitializeOCR(_config)
            Catch ex As Exception
                ' From here we are sure OCR could not be initialized
                MsgBox("Cannot initialize EvroNor Plates Setup. Error code: " + ex.Message, vbExclamation)
            End Try

        Else
            _ocr.ShutdownOCR()
            init_status = 1
        End If

        Return init_status
    End Function


    ' -------------------------------------------------------------------------------------------------------- 
    ' Display subsystem
    ' -------------------------------------------------------------------------------------------------------- 
    Private Sub update_file_name_label()
        ' For example, instance 3 with "C:\cfg\gate.alpr" shows "OCR #Id: 3. File Name:
        ' gate.alpr".
        LabelFileName.Text = String.Format("OCR #Id: {0}. File Name: {1}", _config.InstanceID, Path.GetFileName(_config.ConfigFileName))
        If _bMustSave Then
            LabelFileName.Text += " <modified>"
        End If
    End Sub


    ''' <summary>
    ''' Nothing clears every detail label and the crop; otherwise each label is filled from the
    ''' plate record.
    ''' </summary>
    Private Sub display_license_plate_info(alpr_plate As AlprPlate)

        If alpr_plate Is Nothing Then
            LabelPlateNumber.Text = ""
            LabelSystemTime.Text = ""
            LabelUpTime.Text = ""
            LabelPlateNumberInfo.Text = ""
            LabelCountry.Text = ""
            LabelGlobalConfidence.Text = ""
            LabelCharactersHeight.Text = ""
            LabelRoiId.Text = ""
            LabelTimeStamp.Text = ""
            LabelMultiplateRate.Text = ""
            LabelOcrTime.Text = ""
            LabelPlatesRead.Text = ""
            LabelSpeed.Text = ""
            LabelVehicleDirection.Text = ""
            PBLicensePlate.Image = Nothing
        Else
            ' Update plate number and system time
            If (alpr_plate.PlateCategory <> "") Then
                LabelPlateNumber.Text = alpr_plate.PlateNumber + "-" + alpr_plate.PlateCategory
                LabelPlateNumberInfo.Text = alpr_plate.PlateNumber + "-" + alpr_plate.PlateCategory
            Else
                LabelPlateNumber.Text = alpr_plate.PlateNumber
                LabelPlateNumberInfo.Text = alpr_plate.PlateNumber
            End If


            LabelCountry.Text = alpr_plate.PlateCountry
            LabelGlobalConfidence.Text = String.Format("{0:0.0} %", alpr_plate.GlobalConfidence)
            LabelCharactersHeight.Text = String.Format("{0:0.0} (px)", alpr_plate.AvgDigitsHeight)
            LabelRoiId.Text = alpr_plate.RoiId.ToString()

            ' Same millisecond to tick conversion as in the timer; this label also shows the date
            ' as day-month-year.
            Dim dt As New Date(alpr_plate.TimeStamp * 10000)
            LabelSystemTime.Text = String.Format("{0:00}-{1:00}-{2:0000} {3:00}:{4:00}:{5:00}", dt.Day, dt.Month, dt.Year, dt.Hour, dt.Minute, dt.Second)
            LabelTimeStamp.Text = String.Format("{0:00}:{1:00}:{2:00}", dt.Hour, dt.Minute, dt.Second)


            LabelMultiplateRate.Text = String.Format("{0}", alpr_plate.MultiplateRate)
            LabelOcrTime.Text = String.Format("{0:0.0} (ms)", alpr_plate.ProcessingTimeOCR)
            ' Incremented on each call with a plate, including when a row is selected again in the
            ' list.
            _totalPlatesRead += 1
            LabelPlatesRead.Text = String.Format("{0}", _totalPlatesRead)
            LabelSpeed.Text = String.Format("{0:0.0} Km/h", alpr_plate.VehicleSpeed)

            ' Any direction other than the two matched cases is shown as "Unknown".
            Dim UiDirection As String = "Unknown"
            Select Case alpr_plate.VehicleDirection
                Case TypeVehicleDirection.GETTING_CLOSER
                    UiDirection = "Closer"
                Case TypeVehicleDirection.GETTING_FARTHER
                    UiDirection = "Farther"
            End Select
            LabelVehicleDirection.Text = UiDirection


            ' Update license plate image
            Dim img_cropped As Bitmap = Nothing
            If (alpr_plate.ImageOcr IsNot Nothing) Then

                'Crop the image to show just plate
                Dim _rect As Rectangle = New Rectangle(alpr_plate.PlatePosition(0), alpr_plate.PlatePosition(1), _
                                                       alpr_plate.PlatePosition(2) - alpr_plate.PlatePosition(0), _
                                                       alpr_plate.PlatePosition(3) - alpr_plate.PlatePosition(1))

                ' Clips the rectangle to the image bounds; with an image 100 pixels wide, the
                ' example rectangle becomes 90 wide.
                _rect.Intersect(New Rectangle(0, 0, alpr_plate.ImageOcr.Width, alpr_plate.ImageOcr.Height))
                Dim img_roi_region = CType(alpr_plate.ImageOcr.CreateImageRegion(_rect, alpr_plate.ImageOcr.GetImageType), VxImage)
                If (img_roi_region IsNot Nothing) Then
                    img_cropped = img_roi_region.CreateBitmapWrapper
                End If
            End If

            ' Without an OCR image or a region, this assigns Nothing and clears the previous crop.
            PBLicensePlate.Image = img_cropped


        End If

    End Sub

    ''' <summary>
    ''' Takes milliseconds and shows only whole minutes: 30,000 gives "&lt; 1 min", 2,700,000 gives
    ''' "45 min", and 90,000,000 gives "1 days 1 hours 0 min".
    ''' </summary>
    Public Function GetUptimeString(elapsed_time As Long) As String
        Dim result As String
        ' Convert milliseconds to the TimeSpan
        ' object and create a sample string.
        ' ... Get only the days of the span.
        Dim days As Integer
        Dim hours As Integer
        Dim minutes As Integer
        Dim uptime_span As TimeSpan = TimeSpan.FromMilliseconds(elapsed_time)

        ' Obtain the different components
        days = uptime_span.Days
        ' Hours and Minutes are the parts left after whole days and hours, so they run from 0 to
        ' 23 and from 0 to 59.
        hours = uptime_span.Hours
        minutes = uptime_span.Minutes

        ' Any span of a day or more takes the last branch, even when its hours part is zero, as in
        ' "1 days 0 hours 5 min".
        If ((hours = 0) And (days = 0)) Then
            If minutes = 0 Then
                result = "< 1 min"
            Else
                result = String.Format("{0} min", minutes)
            End If

        ElseIf ((hours > 0) AndAlso (days = 0)) Then
            result = String.Format("{0} hours {1} min", hours, minutes)
        Else
            result = String.Format("{0} days {1} hours {2} min", days, hours, minutes)
        End If

        Return result

    End Function

    ''' <summary>
    ''' Empty handler; clicking the live-video label has no effect.
    ''' </summary>
    Private Sub LabelVideoLive_Click(sender As Object, e As System.EventArgs) Handles LabelVideoLive.Click

    End Sub
End Class
