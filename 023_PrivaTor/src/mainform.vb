' Main window of a licence-plate recognition (ALPR) desktop program. On load it checks a Hasp
' licence and bootstraps the plug-in framework. On Shown it loads the master configuration, GPS
' and theme, and can auto-start recognition. start_vaxalpr launches one OCR runner per ALPR
' configuration file of the current camera group and registers each one in
' AppGlobals._alprCameras; the number of registered cameras is the shared state that decides
' whether the start/stop button starts or stops and which buttons are enabled. A timer repaints
' the selected camera's video and retunes its own interval to the measured frame rate, while
' OnDisplayNewPlate stores every plate but shows only those of the selected camera.
Imports System.IO
Imports System.Threading
Imports PelveMex
Imports Pelrarix.Common
Imports Pelrarix.Common.Composition
Imports Pelrarix.Common.Instrumentation
Imports Pelrarix.Core
Imports Pelrarix.Core.LifeCycle
Imports Pelrarix.Core.Messaging.Events
Imports SyriRen
Imports Pelrarix.Host
Imports Aladdin.HASP
Imports System.Xml.Linq

Public Class MainForm
    Implements IUserAlert
    ''' <summary>
    ''' Milliseconds between frame-rate measurements; the tick compares it with _chrono's elapsed
    ''' time, so fps and the timer interval are recomputed about every three seconds rather than on
    ''' every tick.
    ''' </summary>
    Private REFRESH_VIDEO_INFO As Integer = 3000

    Private _displayTechnicalView As New DisplayTechnicalView()
    Private _loadNextAlprFilesGroup As Boolean = False
    Private _appView As EnumAppView
    ''' <summary>
    ''' Last list row the user selected; -1 until a first selection, and reapplied by
    ''' LVListAlpr_MouseUp when a click clears the selection.
    ''' </summary>
    Private _selectedRowIndex As Integer = -1
    ''' <summary>
    ''' Chooses which video the tick reads and draws; passed to GetVideoFps and DisplayVideoFrames
    ''' and flipped by ButtonSwitchVideo.
    ''' </summary>
    Private _display_alpr_video As Boolean = True
    ''' <summary>
    ''' Created disabled; MainForm_Shown sets a 100 ms start interval and start_vaxalpr enables it,
    ''' after which the tick replaces the interval.
    ''' </summary>
    Private WithEvents _timerVideoDisplay As New System.Windows.Forms.Timer
    Private _chrono As New Chrono()
    ''' <summary>
    ''' Shared so the static banner helpers reach the single banner; ShowBanner replaces the
    ''' reference and CloseBanner clears it.
    ''' </summary>
    Private Shared _dlgBanner As FormBanner = Nothing
    ''' <summary>
    ''' Starts True and is cleared only when CheckLicense reads session info that has no trial
    ''' feature; if reading or parsing fails the value is kept.
    ''' </summary>
    Private _trial As Boolean = True
    Private _trialDays As Integer = 0

    Private Enum EnumAppView
        VIEW_TECHNICAL
        VIEW_MINIMAL
    End Enum

    ''' <summary>
    ''' Logs into Hasp feature 101 and ends the process with code -1 on any non-OK status; otherwise
    ''' reads the session XML to set _trial and _trialDays.
    ''' </summary>
    Private Sub CheckLicense()
        Dim featureId As Integer = 101
        Dim feature As HaspFeature = HaspFeature.FromFeature(featureId)

        Using login As New Hasp(feature)


            Dim status As HaspStatus = login.Login("<HASP_VENDOR_CODE>")

            If status <> HaspStatus.StatusOk Then
                MsgBox(String.Format("License error for EvroNor Plates. Error code: {0}", status), MsgBoxStyle.Critical, "License error")
                Environment.Exit(-1)
            End If

            Dim licenseInfo As String = Nothing
            'Get session info with Hasp format
            Try
                ' Any exception from here on, such as a missing time_start element or a
                ' non-integer value, is caught and ignored, so the trial fields keep their
                ' previous values.
                Dim result As HaspStatus = login.GetSessionInfo("<haspformat format=""sessioninfo""/>", licenseInfo)

                If result = HaspStatus.StatusOk Then
                    ' parse xml string

                    Dim doc As XDocument = XDocument.Parse(licenseInfo)
                    ' Nothing when no feature carries a trial licence: the licence is not a trial.
                    Dim features As XElement = (From license As XElement In doc.Descendants("hasp_info").
                        Descendants("feature")
                                                Where license.Element("license").Value.Equals("trial", StringComparison.InvariantCultureIgnoreCase)).
                        FirstOrDefault()

                    ' When no trial feature exists, features is Nothing, the null-conditional
                    ' yields Nothing, the If treats it as False and the licence is marked
                    ' non-trial.
                    If features?.Element("license").Value.Equals("trial", StringComparison.InvariantCultureIgnoreCase) Then
                        'Trial license expired date
                        Dim time_start As Integer = Integer.Parse(features.Element("time_start").Value)
                        Dim total_time As Integer = Integer.Parse(features.Element("total_time").Value)

                        ' time_start is seconds since the Unix epoch in UTC; for example
                        ' time_start 1,000,000 gives 1970-01-12 13:46:40 UTC, and adding
                        ' total_time 2,592,000 moves the end 30 days later.
                        Dim unix_time_start As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, 0, DateTimeKind.Utc)
                        unix_time_start = unix_time_start.AddSeconds(time_start)

                        Dim unix_time_end As DateTime = unix_time_start.AddSeconds(total_time)
                        Dim time_end_local As DateTime = unix_time_end

                        ' Both sides are UTC, so no local-time conversion is needed for the
                        ' difference.
                        Dim remains As TimeSpan = time_end_local - DateTime.UtcNow()

                        _trial = True
                        ' TimeSpan.Days truncates, so 29 days 23 hours remaining shows as 29; an
                        ' expired licence gives zero or a negative count.
                        _trialDays = remains.Days


                    Else
                        _trial = False
                    End If

                End If
            Catch ex As Exception

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' The form stays minimized through the licence check and bootstrap and is restored in
    ''' MainForm_Shown; a failed licence exits before any plug-in loads.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.WindowState = FormWindowState.Minimized
        Me.CheckLicense()
        Dim ctx As EnvironmentInfo.StartupContext = New EnvironmentInfo.StartupContext(Environment.GetCommandLineArgs())

        ' The logger is registered before Bootstrap.Start so framework start-up can log.
        PelrarixLogger.Register(ctx, "vxplates", False, False)
        ' Bootstrap framework (through Pelrarix.Host project)
        ' the framework will configure the plug-in manager, infrastructure components and behaviors with proper 
        ' composition of the tree of classes.
        ' Components can declare their own behaviors.
        Try
            ' Only TerminateApplicationException is handled here, by a message and exit code -1;
            ' other exceptions propagate out of Load.
            Bootstrap.Start(ctx, Me, AddressOf OnFrameworkStart, AddressOf BeforePluginLoaded)
        Catch ex As TerminateApplicationException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
            Environment.Exit(-1)
        End Try

    End Sub

    ''' <summary>
    ''' Runs before plug-ins load, so any plug-in can resolve IZalvinorAlprApi from the container.
    ''' </summary>
    Private Sub BeforePluginLoaded(obj As IContainer)
        ' Registered before plug-ins load so they can resolve IZalvinorAlprApi from the container.
        obj.Register(Of IZalvinorAlprApi)(AppGlobals._alpr)
    End Sub

    Private Sub OnFrameworkStart(obj As IContainer)
        ' Kept globally for FormClosing, which publishes the shutdown event only when this has
        ' been set.
        AppGlobals._container = obj
    End Sub

    ''' <summary>
    ''' Order matters: the configuration is loaded, or replaced by defaults when it returns Nothing,
    ''' before initialize_view and UpdateButtonsStatus read AppGlobals._config.
    ''' </summary>
    Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.LabelLicense.Visible = _trial
        Panel2.Visible = _trial
        AppGlobals.SetView(Me)

        If _trial Then
            LabelLicense.Text = String.Format("Your trial expires in {0} days. Please contact your Dranetia Sales representative to obtain operational licenses", _trialDays)
        End If


        _timerVideoDisplay.Enabled = False
        _timerVideoDisplay.Interval = 100

        LVListAlpr.View = View.List
        LVListAlpr.SmallImageList = ImagesListVideoStatus
        LVListAlpr.HideSelection = False
        AppGlobals.ColorsLayout = ViewLayout.EnumViewLayout.LAYOUT_DARK


        ' Update app theme (dark or light)
        Me.SetLightMode(AppGlobals.ColorsLayout)

        ' Display starting status message
        _displayTechnicalView.DisplayMsgStatus("Starting. Please Wait...", False)

        ' View start configuration
        _appView = EnumAppView.VIEW_TECHNICAL
        PanelTechnicalView.BringToFront()
        Dim appName As String = "EvroNor Plates ALPR License Plate Recognition Software"
        ' AppGlobals._view is set by SetView at the top of this handler.
        Me.Text = AppGlobals.SetCaptionLeftAlign(AppGlobals._view, appName)

        AppGlobals._config = AppConfig.LoadMasterConfigFile(AppGlobals.GetVaxALPRConfigurationFile())

        If AppGlobals._config Is Nothing Then
            AppGlobals._config = New AppConfig
        End If

        _displayTechnicalView.initialize_view()
        If AppGlobals._config.TotalGroups > 0 Then
            Me.LabelExtCamerasGroupTitle.Text = AppGlobals._config.GetCurrentGroup.Id
        Else
            Me.LabelExtCamerasGroupTitle.Text = "No Group"
        End If

        ' An Initialize result of 0 drops the GPS object, leaving AppGlobals._gps as Nothing.
        If AppGlobals._gps.Initialize() = 0 Then
            AppGlobals._gps = Nothing
        End If
        Me.WindowState = FormWindowState.Normal
        ' Processing pending messages lets the restored window paint before an auto-start blocks
        ' the UI thread.
        Application.DoEvents()
        If AppGlobals._config.AutoStart Then
            Thread.Sleep(250)
            start_vaxalpr()
        End If

        Me.UpdateButtonsStatus()

    End Sub

    ''' <summary>
    ''' Runners are stopped and their cameras cleared before the framework is told to shut down.
    ''' </summary>
    Private Sub MainForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.stop_vaxalpr()
        Thread.Sleep(500)
        If AppGlobals._container IsNot Nothing Then
            AppGlobals._container.Resolve(Of IEventAggregator).PublishEvent(Of ApplicationShutdownRequested)(New ApplicationShutdownRequested)
        End If

    End Sub

    Private Sub UpdateButtonsStatus()
        ' The camera count is the running flag: start_vaxalpr fills the list and stop_vaxalpr
        ' clears it.
        Dim videoRunning As Boolean = (AppGlobals._alprCameras.GetNumCameras > 0)

        ' Group switching needs at least two groups, configuration is editable only while stopped,
        ' and starting needs at least one ALPR file.
        ButtonNextGroup.Enabled = AppGlobals._config.TotalGroups > 1
        ButtonAlprConfig.Enabled = Not videoRunning
        ButtonStartStopAlpr.Enabled = AppGlobals._config.GetNumAlprFiles > 0
        ButtonSwitchVideo.Enabled = videoRunning

        If videoRunning = True Then
            ButtonStartStopAlpr.Image = My.Resources.Resources.alpr_stop
        Else
            ButtonStartStopAlpr.Image = My.Resources.Resources.alpr_start
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when res is positive after the loop; res starts at 0 and changes only
    ''' through StartRunner, so a duplicate-ID abort or an InitAlpr failure returns False.
    ''' </summary>
    Private Function start_vaxalpr() As Boolean
        Dim res As Integer
        Dim percValue As Integer = 10


        ShowBanner("Launching EvroNor Plates ALPR. Please wait...")
        Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor
        _displayTechnicalView.DisplayMsgStatus("Initializing EvroNor Plates ALPR...", False)

        ' Duplicate ALPR IDs stop the start before InitAlpr, since cameras are looked up by
        ' AlprId.
        If CheckRepeatedAlprId() Then
            _displayTechnicalView.DisplayMsgStatus("Repeated ALPR ID found in configuration files", True)
        Else
            Try
                UpdateBanner(percValue)
                InitAlpr()
            Catch exp As Exception
                ' Partial initialization is undone, then the jump reaches the shared cleanup that
                ' restores buttons and cursor and closes the banner.
                ExitAlpr()
                _displayTechnicalView.DisplayMsgStatus("EvroNor Plates ALPR initialization failed", True)
                GoTo CloseAndExit
            End Try

            AppGlobals._tAppStart = AppGlobals.GetTime()
            AppGlobals._alprCameras.Clear()

            Dim numAlprFiles As Integer = AppGlobals._config.GetNumAlprFiles()
            ' InitAlpr takes the first 10% and the rest is split evenly; 3 files give 30 per file
            ' (40, 70, 100), and 7 give 12 (ends at 94 before the forced 100). Math.Max avoids
            ' dividing by zero when there are no files.
            Dim perc As Integer = ((100 - percValue) \ Math.Max(numAlprFiles, 1))
            Dim allStarted As Boolean = True


            For i As Integer = 0 To (numAlprFiles - 1)
                _displayTechnicalView.DisplayMsgStatus("Initializing OCR Runner from file " & Path.GetFileName(AppGlobals._config.Item(i)), False)
                ' A return of -1 marks a failed runner, whose error code is shown as tStartError;
                ' the camera is still added below so it appears in the list with its queried
                ' status.
                If StartRunner(AppGlobals._config.Item(i), AppGlobals._config.HiddenMode, res, AppGlobals._config.ReconnectVideo) = -1 Then
                    _displayTechnicalView.DisplayMsgStatus(String.Format("Cannot start OCR Runner from file {0}. Error: {1}", Path.GetFileName(AppGlobals._config.Item(i)), CType(res, tStartError)), True)
                    allStarted = False
                End If
                Dim configFile As String = AppGlobals._config.Item(i)
                Dim AlprId As Integer = GetAlprId(configFile)
                Dim AlprDescription As String = GetAlprDescription(configFile)

                Dim status2 As InfoCameraAlpr.tCameraStatus = GetVideoAlprStatus(AlprId)
                AppGlobals._alprCameras.AddCamera(AlprId, AlprDescription, status2)
                UpdateBanner(Math.Min(percValue + ((i + 1) * perc), 100))
            Next

            If allStarted Then _displayTechnicalView.DisplayMsgStatus("All ALPR camera processes are running", False)
            ' The timer starts even when some runners failed, and the first row is selected so the
            ' tick has a selected camera to draw.
            _timerVideoDisplay.Start()
            _displayTechnicalView.select_listview_item(0)
            UpdateBanner(100)
            ' Holds the banner at 100% for a second before it is closed.
            System.Threading.Thread.Sleep(1000)
        End If
CloseAndExit:

        Me.UpdateButtonsStatus()
        Me.Cursor = Cursors.Default
        CloseBanner()
        Return If(res > 0, True, False)
    End Function

    ''' <summary>
    ''' The timer stops before ExitAlpr, so no tick reads frames while the runners shut down;
    ''' clearing the cameras then puts the buttons in the stopped state.
    ''' </summary>
    Private Sub stop_vaxalpr()
        Me.Cursor = Cursors.WaitCursor

        _timerVideoDisplay.Stop()
        ExitAlpr()
        AppGlobals._alprCameras.Clear()
        _displayTechnicalView.initialize_view()
        Me.UpdateButtonsStatus()
        _displayTechnicalView.DisplayMsgStatus("EvroNor Plates ALPR is off", False)
        Application.DoEvents()
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub _timerVideoDisplay_Tick(sender As System.Object, e As System.EventArgs) Handles _timerVideoDisplay.Tick
        Dim fps_value As Single = 0.0F
        Dim display_fps_value As Single = 0.0F
        Dim new_interval As Integer = 1

        ' Computed once per tick so the measurement block and the chrono reset below follow the
        ' same decision.
        Dim update_fps_values As Boolean = _chrono.GetElapsedTime() >= REFRESH_VIDEO_INFO

        If _trial Then
            ' A trial licence is re-checked on every tick, so a failed login ends the program even
            ' while it is running.
            Me.CheckLicense()
        End If
        If update_fps_values Then
            fps_value = ModAlpr.GetVideoFps(AppGlobals._selected_alpr_id, Me._display_alpr_video)
            display_fps_value = AppGlobals.calculate_display_fps(fps_value)
            ' The interval follows the display frame rate: 25 fps gives 40 ms, and 30 fps gives 33
            ' after CInt rounds 33.3.
            new_interval = CInt((1000.0F / display_fps_value))
            If new_interval <> _timerVideoDisplay.Interval Then
                _timerVideoDisplay.Interval = new_interval  ' now change the interval dynamically
            End If
        End If

        ' Frames are drawn only while the minimal panel is hidden.
        If (Not AppGlobals._view.PanelMinimalist.Visible) Then
            Me._displayTechnicalView.DisplayVideoFrames(AppGlobals._alprCameras.GetAlprCamera(AppGlobals._selected_alpr_id, -1), Me._display_alpr_video, update_fps_values, fps_value, display_fps_value)
        End If

        If update_fps_values Then
            ' The chrono restarts only after a measurement, which starts the next three-second
            ' window.
            _chrono.CheckTime()
        End If

    End Sub


    Private Sub LVListAlpr_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles LVListAlpr.SelectedIndexChanged
        Dim selectedIndex As Integer = -1

        If LVListAlpr.SelectedItems.Count > 0 Then
            selectedIndex = LVListAlpr.SelectedIndices.Item(0)
        End If

        If selectedIndex > -1 Then
            ' The row index is mapped to an ALPR ID; history is rebuilt only when the ID differs
            ' from the previous one, so reselecting the same camera keeps the display as it is.
            AppGlobals._selected_alpr_id = AppGlobals._alprCameras.GetAlprIdFromIndex(selectedIndex)

            If AppGlobals._selected_alpr_id <> AppGlobals._prev_selected_alpr_id Then
                Dim cam As InfoCameraAlpr = AppGlobals._alprCameras.GetAlprCamera(AppGlobals._selected_alpr_id, -1)
                Me._displayTechnicalView.RebuildPlatesHistory(cam)
                Me._displayTechnicalView.ProcDisplayNewPlate(cam)

                AppGlobals._prev_selected_alpr_id = AppGlobals._selected_alpr_id
            End If
        End If
    End Sub

    ''' <summary>
    ''' A click on empty space clears the selection, so the last row is selected again to keep a
    ''' camera selected; before any selection the stored index is -1.
    ''' </summary>
    Private Sub LVListAlpr_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles LVListAlpr.MouseUp
        If LVListAlpr.SelectedItems.Count > 0 Then
            _selectedRowIndex = LVListAlpr.SelectedItems.Item(0).Index
        Else
            _displayTechnicalView.select_listview_item(_selectedRowIndex)

        End If
    End Sub

#Region "Interface Methods IMainFrame"


    ' Implement this method to receive the new OCR data from VaxALPR library
    Public Sub OnDisplayNewPlate(alpr_plate As SyriRen.AlprPlate)
        Dim cam As InfoCameraAlpr

        ' Every plate is stored whatever camera is selected, so switching cameras can rebuild that
        ' camera's history from stored data.
        AppGlobals._alprCameras.AddPlate(alpr_plate)

        If AppGlobals._config.BeepOnPlateRead Then
            My.Computer.Audio.Play(My.Resources.plate_scanned_bell, AudioPlayMode.Background)
        End If

        cam = AppGlobals._alprCameras.GetAlprCamera(alpr_plate.AlprId, -1)
        ' Only plates from the selected camera update the on-screen plate and history.
        If AppGlobals._selected_alpr_id = alpr_plate.AlprId Then
            _displayTechnicalView.ProcDisplayNewPlate(cam)

            _displayTechnicalView.AddPlateToPlatesHistory(cam.GetLastTuplaPlate())
        End If
    End Sub
#End Region

#Region "controls events Buttons "
    Private Sub ButtonSmallView_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSmallView.Click
        SwitchView(EnumAppView.VIEW_MINIMAL)
    End Sub

    Private Sub ButtonRestoreView_Click(sender As System.Object, e As System.EventArgs) Handles ButtonRestoreView.Click
        SwitchView(EnumAppView.VIEW_TECHNICAL)
    End Sub

    Private Sub ButtonStartStopAlpr_Click(sender As System.Object, e As System.EventArgs) Handles ButtonStartStopAlpr.Click
        ' No registered cameras means stopped, so the click starts; otherwise it stops.
        If AppGlobals._alprCameras.GetNumCameras() = 0 Then
            Me.start_vaxalpr()
        Else
            Me.stop_vaxalpr()
        End If
        Me.Focus()
    End Sub

    Private Sub ButtonExit_Click(sender As System.Object, e As System.EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub

    Private Sub ButtonSwitchVideo_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSwitchVideo.Click
        ' The icon is chosen from the value before the flip, then the flag is inverted.
        If _display_alpr_video = True Then
            Me.ButtonSwitchVideo.Image = My.Resources.ocr_camera
        Else
            Me.ButtonSwitchVideo.Image = My.Resources.env_camera
        End If
        _display_alpr_video = Not (_display_alpr_video)
    End Sub

    Private Sub ButtonNextGroup_Click(sender As System.Object, e As System.EventArgs) Handles ButtonNextGroup.Click
        ' Runners are stopped before the group changes; if LoadNextGroup returns Nothing,
        ' recognition stays stopped.
        stop_vaxalpr()
        Dim nextGroup As CamerasGroup = AppGlobals._config.LoadNextGroup()
        If nextGroup IsNot Nothing Then
            LabelExtCamerasGroupTitle.Text = nextGroup.Id
            _displayTechnicalView.initialize_view()
            start_vaxalpr()
        End If
    End Sub

    Private Sub ButtonAlprConfig_Click(sender As System.Object, e As System.EventArgs) Handles ButtonAlprConfig.Click
        Dim dlg As FormConfig

        dlg = New FormConfig
        dlg.Initialize(AppGlobals._config)
        If (dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
            ' A clone of the dialog's configuration becomes the global one and is saved; runners
            ' are not restarted, because this button is enabled only while no camera is running.
            AppGlobals._config = CType(dlg.GetConfig().Clone(), AppConfig)
            AppGlobals._config.SaveConfigFile(AppGlobals.GetVaxALPRConfigurationFile())
            _displayTechnicalView.DisplayMsgStatus("Loading configuration...", False)
            Dim firstGroup As CamerasGroup = AppGlobals._config.LoadFirstGroup()
            If firstGroup IsNot Nothing Then
                LabelExtCamerasGroupTitle.Text = firstGroup.Id
            End If
            AppGlobals._alprCameras.Clear()
            Me._displayTechnicalView.initialize_view()
            Me.UpdateButtonsStatus()
        End If
    End Sub

#End Region
#Region "Views switch"
    ''' <summary>
    ''' Minimal view is a small always-on-top window showing only PanelMinimalist; technical view
    ''' restores the full 1280x699 layout. The timer tick checks PanelMinimalist.Visible to skip
    ''' frame drawing.
    ''' </summary>
    Private Sub SwitchView(value As EnumAppView)
        Select Case value
            Case EnumAppView.VIEW_TECHNICAL

                Me.AutoScroll = True
                Me.TopMost = False
                Me.Size = New Size(1280, 699)
                Me.PanelTechnicalView.Visible = True
                Me.PanelMinimalist.Visible = False
                Me.PanelStats.Visible = True
                Me.PanelButtons.Visible = True

            Case EnumAppView.VIEW_MINIMAL
                Me.AutoScroll = False
                Me.PanelTechnicalView.Visible = False
                Me.PanelStats.Visible = False
                Me.PanelButtons.Visible = False
                Me.Size = New Size(445, 263)
                Me.PanelMinimalist.Size = New Size(435, 223)

                Me.PanelMinimalist.Visible = True
                Me.TopMost = True
        End Select
        _appView = value
    End Sub
#End Region
#Region "Layout Interface"

    ''' <summary>
    ''' The icon shows the mode a click switches to, moon in light layout and sun in dark, and the
    ''' layout is applied to the whole form from AppGlobals.ColorsLayout.
    ''' </summary>
    Private Sub SetLightMode(light_mode As ViewLayout.EnumViewLayout)
        If AppGlobals.ColorsLayout = ViewLayout.EnumViewLayout.LAYOUT_LIGHT Then
            ButtonLightMode.Image = My.Resources.Resources.moon
            PBBanner.BackgroundImage = My.Resources.banner_light
        Else
            ButtonLightMode.Image = My.Resources.Resources.sun
            PBBanner.BackgroundImage = My.Resources.banner_dark
        End If

        ViewLayout.ApplyLayout(AppGlobals.ColorsLayout, Me, 1)
    End Sub

    Private Sub ButtonLightMode_Click(sender As System.Object, e As System.EventArgs) Handles ButtonLightMode.Click
        If AppGlobals.ColorsLayout = ViewLayout.EnumViewLayout.LAYOUT_LIGHT Then
            AppGlobals.ColorsLayout = ViewLayout.EnumViewLayout.LAYOUT_DARK
        Else
            AppGlobals.ColorsLayout = ViewLayout.EnumViewLayout.LAYOUT_LIGHT
        End If
        SetLightMode(AppGlobals.ColorsLayout)
    End Sub

#End Region

    Public Shared Sub ShowBanner(msg As String)
        _dlgBanner = New FormBanner()
        _dlgBanner.Initialize(msg)
        _dlgBanner.Show()
    End Sub

    ''' <summary>
    ''' Does nothing when no banner is open; otherwise it also processes pending messages so the
    ''' progress shows during blocking work.
    ''' </summary>
    Public Shared Sub UpdateBanner(perc_completed As Integer)
        If _dlgBanner IsNot Nothing Then
            _dlgBanner.UpdateProgress(perc_completed)
            _dlgBanner.BringToFront()
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Expects a banner opened by ShowBanner and releases the shared reference afterwards.
    ''' </summary>
    Public Shared Sub CloseBanner()
        _dlgBanner.Close()
        _dlgBanner = Nothing
    End Sub

    ''' <summary>
    ''' Implements IUserAlert by showing the message in a critical message box.
    ''' </summary>
    Public Sub Alert(message As String) Implements IUserAlert.Alert
        MsgBox(message, MsgBoxStyle.Critical, "Error!")
    End Sub

End Class
