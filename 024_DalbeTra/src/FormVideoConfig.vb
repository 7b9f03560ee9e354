' Provides a dialog for editing a list of video source settings and previewing the selected source
' live, with adjustable guide bands and a zoom tool on a paused frame. Initialize copies the
' caller's entries into _videoLocal, and the two entries shown by the context selector are indexes
' 0 and 1 of that list. VideoDocToForm and VideoFormToDoc move one entry between the list and the
' controls, and VideoFormToDoc also validates. Play starts a VideoLoop whose last frame a timer
' copies into the picture box. While paused, a dragged rectangle is mapped from screen to image
' pixels through the same scale used to draw the bands.
Imports System.ComponentModel
Imports vaxocr_api_dotnet
Imports Pelrarix.Host
Imports Pelrarix.Core
Imports BeldeNix
Imports TorneRo
Imports VelreLix

''' <summary>
''' Keeps an edited copy of the caller's video entries and returns it through GetVideoSources;
''' DialogResult is set to OK only by ButtonOk after the current entry validates.
''' </summary>
Public Class FormVideoConfig
    Private Const DISPLAY_VIDEO_FPS As Integer = 10
    Private Const TIMEOUT_UPDATE_LABELS As Integer = 3000 ' three seconds
    ''' <summary>
    ''' Working list edited by the dialog; the context combo's positions index into it, so it needs
    ''' at least two entries before the form is shown.
    ''' </summary>
    Private _videoLocal As New List(Of VideoDoc)()
    ''' <summary>
    ''' Context index whose form data was last loaded, so that a context switch can save the
    ''' controls back into the right entry.
    ''' </summary>
    Private _prevSelectedIndex As Integer = 0
    ''' <summary>
    ''' Set to False just before the context combo is reverted in code, so the re-fired change
    ''' handler skips itself once and then re-arms the flag.
    ''' </summary>
    Private _bCheckParams As Boolean = True
    Private Enum VideContext
        VIDEO_ALPR = 0
        VIDEO_ENVIRONMENT
    End Enum

    ''' <summary>
    ''' Polls the video loop; start_stop_video_loop sets a 100 ms interval, which gives ten
    ''' refreshes per second.
    ''' </summary>
    Private WithEvents _timer_video As New Timer
    Private _config As New ConfigDoc()
    Private _video As VideoLoop = Nothing
    ''' <summary>
    ''' Guards the timer's frame copy so that overlapping ticks skip the frame instead of waiting.
    ''' </summary>
    Private _lock_video As New Object
    ''' <summary>
    ''' GetTime value at the last status label refresh, compared with TIMEOUT_UPDATE_LABELS.
    ''' </summary>
    Private _tPrevFrame As Long = 0
    ''' <summary>
    ''' Frame currently displayed; the timer replaces it during play, and ZoomSelection replaces it
    ''' with a cropped region while paused.
    ''' </summary>
    Private _imageFrame As VxImage = Nothing
    ''' <summary>
    ''' Copy of the frame taken at the moment of pausing, which ButtonRestoreZoom copies back after
    ''' a zoom.
    ''' </summary>
    Private _originalFrame As VxImage = Nothing
    ''' <summary>
    ''' Screen row of the bottom guide band line; the bands are drawn upward from it.
    ''' </summary>
    Private _lineBaseY As Integer = 0

    Private Enum VideoPlayStatus
        VIDEO_STOP
        VIDEO_PLAY
        VIDEO_PAUSE
    End Enum
    Private _videoPlayStatus As VideoPlayStatus

    Private _zoomFactor As Double = 1.0
    Public Enum EnumMouseOperation
        OPER_HEIGH_BANDS = 1
        OPER_ZOOM_SELECTION
    End Enum
    ''' <summary>
    ''' Defaults to 0, which is neither member, so mouse drags move the bands until zoom selection
    ''' is chosen.
    ''' </summary>
    Private _mouseOperation As EnumMouseOperation
    Private _zoomRectangle As Rectangle
    ''' <summary>
    ''' Anchor corner of the zoom drag; (0,0) means that no drag has started yet.
    ''' </summary>
    Private _mouseSelectionPoint As Point

    ' This function operates in "parameter mode" and cannot accept central configuration document changes
    ' after invoking this initializer, cancel operation has no influence over passed configuration
    Public Sub Initialize(ByVal obj_video As List(Of VideoDoc))
        ' Initial configuration is stored locally
        _videoLocal.Clear()
        ' Each entry is wrapped in a new VideoDoc built from the passed one before it is stored in
        ' the working list.
        For Each video As VideoDoc In obj_video
            _videoLocal.Add(New VideoDoc(video))
        Next
    End Sub

    Private Sub FormVideoConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        _timer_video.Enabled = False

        ' The combos hold the descriptor objects themselves, so VideoDocToForm can select by
        ' descriptor and VideoFormToDoc can read the selected one back.
        For Each itm In VideoSourceData.VideoSourceDescriptors
            CBVideoSource.Items.Add(itm)
        Next

        CBVideoContext.Items.Add("ALPR")
        CBVideoContext.Items.Add("ENVIRONMENT")

        For Each itm In VideoSourceData.StreamProtocolDescriptors
            CBVideoStreamProtocol.Items.Add(itm)
        Next

        ' Adds the heights 10 through 30, which is 21 items; index 10 selects "20".
        For nBand As Integer = DISPLAY_VIDEO_FPS To DISPLAY_VIDEO_FPS * 3
            CBBandHeight.Items.Add(nBand.ToString())
        Next
        CBBandHeight.SelectedIndex = DISPLAY_VIDEO_FPS

        ' Adds the counts 1 through 10; index 4 selects "5".
        For nBand As Integer = 1 To DISPLAY_VIDEO_FPS
            CBNumBands.Items.Add(nBand.ToString())
        Next
        CBNumBands.SelectedIndex = 4

        CBEnableBands.Checked = True
        ButtonBandColor.BackColor = FuncsGlobal._liteProperties._colorVideoBands

        ' Starts the band base at the vertical middle of the picture box, using integer division.
        _lineBaseY = PBVideoLive.Height \ 2

        ButtonStopVideo.Enabled = False
        ButtonZoomSelection.Enabled = False
        ButtonRestoreZoom.Enabled = False
        _videoPlayStatus = VideoPlayStatus.VIDEO_STOP

        _zoomRectangle = New Rectangle(0, 0, 0, 0)
        _mouseSelectionPoint = New Point(0, 0)
    End Sub

    Private Sub FormVideoConfig_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Loads entry 0 into the controls before the context combo is set. The change handler that
        ' follows saves those same values back into entry 0 and then reloads it.
        VideoDocToForm(_videoLocal(0))
        CBVideoContext.SelectedIndex = 0
    End Sub

    Private Sub FormVideoConfig_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        _timer_video.Stop()
        start_stop_video_loop(False)
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub

    Public ReadOnly Property GetVideoSources As List(Of VideoDoc)
        Get
            Return _videoLocal
        End Get
    End Property

    Private Sub VideoDocToForm(ByVal new_video As VideoDoc)
        CBVideoEnabled.Checked = new_video.VideoEnabled
        ' Finds the descriptor whose SourceType matches; with no match the selection becomes
        ' Nothing.
        CBVideoSource.SelectedItem = VideoSourceData.VideoSourceDescriptors.Where(Function(x) x.SourceType = new_video.VideoSource).FirstOrDefault
        TBVideoDescription.Text = new_video.VideoDescription
        TBVideoFileName.Text = new_video.VideoFileName
        TBVideoID.Text = new_video.CameraID
        TBCameraIP.Text = new_video.CameraIP
        TBPortNumber.Text = new_video.CameraPortNumber.ToString()
        TBVideoUser.Text = new_video.CameraUser
        TBVideoPassword.Text = new_video.CameraPassword
        TBImageWidth.Text = new_video.VideoResolutionX.ToString()
        TBImageHeight.Text = new_video.VideoResolutionY.ToString()
        TBVideoFPS.Text = new_video.VideoFPS.ToString()
        CBVideoStreamProtocol.SelectedItem = VideoSourceData.StreamProtocolDescriptors.Where(Function(x) x.StreamProtocol = new_video.VideoStreamProtocol).FirstOrDefault
        TBVideoCodecChannel.Text = new_video.VideoCodecChannel.ToString()
    End Sub

    ''' <summary>
    ''' Writes the controls into new_video field by field and stops at the first invalid value.
    ''' Fields before that value are already updated when it returns False.
    ''' </summary>
    Private Function VideoFormToDoc(ByRef new_video As VideoDoc) As Boolean
        new_video.VideoEnabled = CBVideoEnabled.Checked
        Dim sd_selected_item As VideoSourceDescriptor = CBVideoSource.SelectedItem
        new_video.VideoSource = sd_selected_item.SourceType
        If String.IsNullOrWhiteSpace(TBVideoDescription.Text) Then
            MsgBox("Please provide a valid camera description", MsgBoxStyle.Exclamation)
            Return False
        Else
            new_video.VideoDescription = TBVideoDescription.Text
        End If
        new_video.VideoFileName = TBVideoFileName.Text
        ' The file must exist only while its text box is enabled, which depends on the selected
        ' source type.
        If TBVideoFileName.Enabled Then
            If Not IO.File.Exists(TBVideoFileName.Text) Then
                MsgBox("Video file: " + TBVideoFileName.Text + " cannot be found", MsgBoxStyle.Exclamation)
                Return False
            End If
        End If
        new_video.CameraID = TBVideoID.Text
        new_video.CameraIP = TBCameraIP.Text
        If TBCameraIP.Enabled Then
            ' The address passes if it matches either the IP format or the RTSP format test.
            If Not FuncsGlobal.TestIPAddressFormat(new_video.CameraIP) And Not FuncsGlobal.TestRTSPAddressFormat(new_video.CameraIP) Then
                MsgBox("Invalid IP address", MsgBoxStyle.Exclamation)
                Return False
            End If
        End If
        ' Each proc_integer_value call stores the parsed value into the target field and returns
        ' False when the text falls outside the given range. The codec channel below accepts -1 as
        ' its lower bound.
        If Not FuncsGlobal.proc_integer_value(new_video.CameraPortNumber, TBPortNumber.Text, 1, 65535, "Port Number") Then Return False
        new_video.CameraUser = TBVideoUser.Text
        new_video.CameraPassword = TBVideoPassword.Text
        If Not FuncsGlobal.proc_integer_value(new_video.VideoResolutionX, TBImageWidth.Text, 1, Integer.MaxValue, "Image Width") Then Return False
        If Not FuncsGlobal.proc_integer_value(new_video.VideoResolutionY, TBImageHeight.Text, 1, Integer.MaxValue, "Image Height") Then Return False
        If Not FuncsGlobal.proc_integer_value(new_video.VideoFPS, TBVideoFPS.Text, 1, Integer.MaxValue, "FPS") Then Return False
        ' Stores the combo position, not the descriptor's StreamProtocol value used when loading.
        new_video.VideoStreamProtocol = CBVideoStreamProtocol.SelectedIndex
        If Not FuncsGlobal.proc_integer_value(new_video.VideoCodecChannel, TBVideoCodecChannel.Text, -1, Integer.MaxValue, "Code Channel") Then Return False

        Return True
    End Function

    Private Sub CBVideoSource_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBVideoSource.SelectedIndexChanged
        ' Each array is read by position 1 through 11, and each position enables one input control
        ' in the order assigned below.
        Dim UNCOMPRESSED_SOURCE_IFACE_FLAGS As Boolean() = {False, False, False, True, True, True, True, True, True, True, True, True}
        Dim FILE_SOURCE_IFACE_FLAGS As Boolean() = {False, True, False, False, False, False, False, False, False, True, False, False}
        Dim RTSP_CAMERA_SOURCE_IFACE_FLAGS As Boolean() = {False, False, True, False, False, False, False, True, True, True, False, False}
        Dim CAM_LINK_SOURCE_IFACE_FLAGS As Boolean() = {True, False, False, False, False, False, False, False, False, True, False, False}
        Dim IP_ICAMERA_SOURCE_IFACE_FLAGS As Boolean() = {False, False, True, True, True, True, True, True, True, True, True, True}
        Dim source_iface_flags As Boolean() = Nothing

        Dim sd_selected_item As VideoSourceDescriptor = CBVideoSource.SelectedItem
        ' With no selected descriptor, the enabled states are left unchanged.
        If sd_selected_item IsNot Nothing Then
            Select Case sd_selected_item.InputConfig
                Case EnumSourceInputConfig.NONE
                    source_iface_flags = CAM_LINK_SOURCE_IFACE_FLAGS
                Case EnumSourceInputConfig.VIDEOFILE
                    source_iface_flags = FILE_SOURCE_IFACE_FLAGS
                Case EnumSourceInputConfig.IPCAMERA
                    source_iface_flags = UNCOMPRESSED_SOURCE_IFACE_FLAGS
                Case EnumSourceInputConfig.CAMERAID
                    source_iface_flags = RTSP_CAMERA_SOURCE_IFACE_FLAGS
                Case EnumSourceInputConfig.VMS
                    source_iface_flags = IP_ICAMERA_SOURCE_IFACE_FLAGS
            End Select

            TBVideoFileName.Enabled = source_iface_flags(1)
            ButtonVideoFile.Enabled = source_iface_flags(1)
            TBVideoID.Enabled = source_iface_flags(2)
            TBCameraIP.Enabled = source_iface_flags(3)
            TBPortNumber.Enabled = source_iface_flags(4)
            TBVideoUser.Enabled = source_iface_flags(5)
            TBVideoPassword.Enabled = source_iface_flags(6)
            TBImageWidth.Enabled = source_iface_flags(7)
            TBImageHeight.Enabled = source_iface_flags(8)
            TBVideoFPS.Enabled = source_iface_flags(9)
            CBVideoStreamProtocol.Enabled = source_iface_flags(10)
            TBVideoCodecChannel.Enabled = source_iface_flags(11)
        End If
    End Sub

    Private Sub CBVideoContext_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBVideoContext.SelectedIndexChanged
        ' The enabled check box is editable only for the second context, ENVIRONMENT.
        CBVideoEnabled.Enabled = CBVideoContext.SelectedIndex > 0
        If Not _bCheckParams Then
            _bCheckParams = True
            Return
        End If

        ' Save previous form data if necessary
        If Not VideoFormToDoc(_videoLocal(_prevSelectedIndex)) Then
            _bCheckParams = (CBVideoContext.SelectedIndex = _prevSelectedIndex)
            CBVideoContext.SelectedIndex = _prevSelectedIndex
        End If

        ' Load current data
        VideoDocToForm(_videoLocal(CBVideoContext.SelectedIndex))
        _prevSelectedIndex = CBVideoContext.SelectedIndex
    End Sub

    Private Sub ButtonPlayPauseVideo_Click(sender As Object, e As EventArgs) Handles ButtonPlayPauseVideo.Click
        ' Settings are validated and saved into the current entry first, because the video loop is
        ' initialized from that entry.
        If VideoFormToDoc(_videoLocal(CBVideoContext.SelectedIndex)) Then
            ' With no loop running this starts one; otherwise the button toggles between play and
            ' pause.
            If IsNothing(_video) Then
                MainForm.ShowBanner("Connecting Video. Please wait...")
                If start_stop_video_loop(True) Then
                    _videoPlayStatus = VideoPlayStatus.VIDEO_PLAY
                    ButtonPlayPauseVideo.Image = My.Resources.Pause_32x32
                    ButtonStopVideo.Enabled = True
                Else
                    _videoPlayStatus = VideoPlayStatus.VIDEO_STOP
                    ButtonStopVideo.Enabled = False
                End If
                MainForm.CloseBanner()
            Else
                If _videoPlayStatus = VideoPlayStatus.VIDEO_PLAY Then
                    ButtonPlayPauseVideo.Image = My.Resources.Play_32x32
                    _videoPlayStatus = VideoPlayStatus.VIDEO_PAUSE
                    ' Snapshots the frame at pause so that zooms can later be undone; the timer
                    ' stops replacing _imageFrame while paused.
                    If _imageFrame IsNot Nothing Then _originalFrame = New VxImage(_imageFrame) Else _originalFrame = Nothing
                Else
                    ButtonPlayPauseVideo.Image = My.Resources.Pause_32x32
                    _videoPlayStatus = VideoPlayStatus.VIDEO_PLAY
                End If
            End If

            _zoomFactor = 1.0
            ' Zoom tools are usable only while paused, because during play the timer would
            ' overwrite a cropped frame.
            ButtonZoomSelection.Enabled = (_videoPlayStatus = VideoPlayStatus.VIDEO_PAUSE)
            ButtonRestoreZoom.Enabled = ButtonZoomSelection.Enabled
        End If
    End Sub

    Private Sub ButtonStopVideo_Click(sender As Object, e As EventArgs) Handles ButtonStopVideo.Click
        start_stop_video_loop(False)
        PBVideoLive.Image = Nothing
        _videoPlayStatus = VideoPlayStatus.VIDEO_STOP
        ButtonStopVideo.Enabled = False
        _imageFrame = Nothing
        ButtonPlayPauseVideo.Image = My.Resources.Play_32x32
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        If VideoFormToDoc(_videoLocal(CBVideoContext.SelectedIndex)) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Function start_stop_video_loop(ByVal b_start As Boolean) As Boolean
        LabelVideoLive.Text = "No video available"

        If b_start Then
            _video = New VideoLoop()
            ' On a failed initialize the half-built loop is shut down and cleared, so that _video
            ' being Nothing still means "not running".
            If Not _video.initialize(_videoLocal(CBVideoContext.SelectedIndex)) Then
                _video.shutdown()
                _video = Nothing
                MsgBox("Cannot initialize video stream", vbExclamation)
                Return False
            Else
                _timer_video.Interval = 100
                _timer_video.Start()
                Return True
            End If
        Else
            _timer_video.Stop()
            ' Stopping always succeeds and is harmless when no loop exists, which lets Closing
            ' call it unconditionally.
            If _video IsNot Nothing Then _video.shutdown()
            _video = Nothing
            Return True
        End If
    End Function

    Private Sub _timer_video_Tick(sender As Object, e As EventArgs) Handles _timer_video.Tick
        Dim preview_fps As Chrono = New Chrono()
        ' A zero timeout means a tick that cannot get the lock returns at once without drawing.
        If Threading.Monitor.TryEnter(_lock_video, 0) Then
            Try
                If (_video IsNot Nothing) And (_videoPlayStatus = VideoPlayStatus.VIDEO_PLAY) Then
                    _imageFrame = _video.LastFrame
                    If _imageFrame IsNot Nothing Then
                        ' The previous bitmap is disposed only after the picture box holds the new
                        ' one, so the control never paints a disposed image.
                        Dim oldImage As Image = PBVideoLive.Image
                        PBVideoLive.Image = _imageFrame.CreateBitmapWrapper()
                        If oldImage IsNot Nothing Then oldImage.Dispose()

                        ' Limits the resolution and FPS text to one refresh per
                        ' TIMEOUT_UPDATE_LABELS interval.
                        If (preview_fps.GetTime() - _tPrevFrame > TIMEOUT_UPDATE_LABELS) Then
                            LabelVideoLive.Text = String.Format("Video stream: {0}x{1} pixels at {2:0.0} FPS", _imageFrame.Width, _imageFrame.Height, _video.FPS)
                            _tPrevFrame = preview_fps.GetTime()
                        End If
                    End If
                End If
            Finally
                Threading.Monitor.Exit(_lock_video)
            End Try
        End If
    End Sub

    Private Sub ButtonDirectory_Click(sender As Object, e As EventArgs) Handles ButtonVideoFile.Click
        Dim o As New OpenFileDialog()

        Try
            ' GetDirectoryName can throw on malformed or overlong text; those cases fall back to
            ' the dialog's default folder. In VB, a Nothing result also compares equal to
            ' String.Empty.
            Dim path As String = System.IO.Path.GetDirectoryName(TBVideoFileName.Text)
            If path <> String.Empty Then
                If IO.Directory.Exists(path) Then
                    o.InitialDirectory = path
                End If
            End If
        Catch ex As Exception When (TypeOf ex Is System.ArgumentException OrElse TypeOf ex Is System.IO.PathTooLongException)
            ' We don't care
        End Try

        If o.ShowDialog() = Windows.Forms.DialogResult.OK Then
            TBVideoFileName.Text = o.FileName
        End If
    End Sub

    Private Sub PBVideoLive_Paint(sender As Object, e As PaintEventArgs) Handles PBVideoLive.Paint
        Dim deltaX As Double
        Dim deltaY As Double

        MyBase.OnPaint(e)

        Dim grf As Graphics = e.Graphics

        ' Bands are drawn only when a frame with a positive size exists, which also keeps
        ' get_world_coords_delta from reading a missing frame.
        If CheckEnabledBandsDisplay() Then
            Dim pen As New Pen(FuncsGlobal._liteProperties._colorVideoBands)
            Dim currentBase As Integer = 0

            grf.DrawLine(pen, 0, _lineBaseY, PBVideoLive.Width, _lineBaseY)

            get_world_coords_delta(deltaX, deltaY)

            For i As Integer = 0 To CInt(CBNumBands.Text) - 1
                currentBase += CInt(CBBandHeight.Text)

                Dim screenPosY1 As Integer = _lineBaseY - CInt(currentBase / deltaY)
                Dim screenPosY2 As Integer = _lineBaseY - CInt(currentBase / deltaY)

                If (screenPosY2 > 0) And (screenPosY2 < PBVideoLive.Height) Then
                    grf.DrawLine(pen, 0, screenPosY1, PBVideoLive.Width, screenPosY2)
                End If
            Next
            pen.Dispose()
        End If

        ' The rectangle is drawn only when all four values are positive, so a selection touching
        ' the left or top edge at 0 is not shown.
        If (_zoomRectangle.X > 0) And (_zoomRectangle.Y > 0) And (_zoomRectangle.Width > 0) And (_zoomRectangle.Height > 0) Then
            Dim pen As New Pen(FuncsGlobal._liteProperties._colorVideoBands, 4)
            pen.DashPattern = {4.0F, 2.0F, 1.0F, 3.0F}
            grf.DrawRectangle(pen, _zoomRectangle)
            pen.Dispose()
        End If
    End Sub

    Private Sub PBVideoLive_MouseDown(sender As Object, e As MouseEventArgs) Handles PBVideoLive.MouseDown
        If (_mouseOperation = EnumMouseOperation.OPER_ZOOM_SELECTION) Then
            ' A drag starts only from the (0,0) "no anchor" state, so repeated presses during one
            ' selection keep the first anchor.
            If (_mouseSelectionPoint.X = 0) And (_mouseSelectionPoint.Y = 0) Then
                _mouseSelectionPoint.X = e.X
                _mouseSelectionPoint.Y = e.Y

                calculate_zoom_rectangle(e.X, e.Y)
            End If
        End If
    End Sub

    Private Sub PBVideoLive_MouseUp(sender As Object, e As MouseEventArgs) Handles PBVideoLive.MouseUp
        If (_mouseOperation = EnumMouseOperation.OPER_ZOOM_SELECTION) Then
            If (_mouseSelectionPoint.X > 0) And (_mouseSelectionPoint.Y > 0) Then
                ' Selections narrower than 50 or shorter than 20 screen pixels are rejected, and
                ' selection mode stays active for another try.
                If (_zoomRectangle.Width < 50) Or (_zoomRectangle.Height < 20) Then
                    MsgBox("Invalid zoom selection", vbExclamation)
                    ResetZoom()
                    DisplayZoomSelectionInfo()
                Else
                    calculate_zoom_rectangle(e.X, e.Y)
                    ZoomSelection()
                    ResetZoom()

                    ' After a successful zoom, mouse drags return to moving the bands.
                    _mouseOperation = EnumMouseOperation.OPER_HEIGH_BANDS
                End If
            End If
        End If
    End Sub

    Private Sub PBVideoLive_MouseMove(sender As Object, e As MouseEventArgs) Handles PBVideoLive.MouseMove
        If _imageFrame IsNot Nothing Then
            Dim mousePos As Point = convert_screen_to_image(e.X, e.Y)

            ' Outside the image area the handler returns early, so dragging there updates neither
            ' the zoom rectangle nor the band base.
            If (mousePos.X > 0) And (mousePos.X < _imageFrame.Width) And (mousePos.Y > 0) And (mousePos.Y < _imageFrame.Height) Then
                LabelMousePos.Text = String.Format("Cursor: {0},{1}", mousePos.X, mousePos.Y)
                PBVideoLive.Cursor = Cursors.Cross
            Else
                LabelMousePos.Text = ""
                PBVideoLive.Cursor = Cursors.Default
                Return
            End If

            Select Case _mouseOperation
                Case EnumMouseOperation.OPER_ZOOM_SELECTION
                    If e.Button = Windows.Forms.MouseButtons.Left Then
                        calculate_zoom_rectangle(e.X, e.Y)
                        PBVideoLive.Invalidate()
                    End If

                Case Else
                    If CheckEnabledBandsDisplay() Then
                        If e.Button = Windows.Forms.MouseButtons.Left Then
                            _lineBaseY = e.Y
                            PBVideoLive.Invalidate()
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Normalizes the anchor and the current point into a rectangle with a non-negative size,
    ''' whichever direction the drag goes.
    ''' </summary>
    Private Sub calculate_zoom_rectangle(ByVal X As Integer, ByVal Y As Integer)
        If X >= _mouseSelectionPoint.X Then
            _zoomRectangle.X = _mouseSelectionPoint.X
        Else
            _zoomRectangle.X = X
        End If

        If Y >= _mouseSelectionPoint.Y Then
            _zoomRectangle.Y = _mouseSelectionPoint.Y
        Else
            _zoomRectangle.Y = Y
        End If

        _zoomRectangle.Width = Math.Abs(_mouseSelectionPoint.X - X)
        _zoomRectangle.Height = Math.Abs(_mouseSelectionPoint.Y - Y)
    End Sub

    ''' <summary>
    ''' Returns image pixels per screen pixel on each axis. For a 640x480 control showing a 1280x720
    ''' frame, resizeRatio is 1.333/1.778, or 0.75, so deltaX is 1280/640 = 2 and deltaY is
    ''' 720/(480*0.75) = 2. The image fills 360 of the 480 rows.
    ''' </summary>
    Private Sub get_world_coords_delta(ByRef deltaX As Double, ByRef deltaY As Double)
        Dim controlWidth As Double = PBVideoLive.Width
        Dim controlHeight As Double = PBVideoLive.Height
        ' Divides the control's aspect by the image's aspect; a value below 1 means the image
        ' leaves empty rows above and below it.
        Dim resizeRatio As Double = (controlWidth / controlHeight) / (_imageFrame.Width / _imageFrame.Height)

        If (_imageFrame.Width >= _imageFrame.Height) Then
            deltaX = _imageFrame.Width / controlWidth
            deltaY = _imageFrame.Height / (controlHeight * resizeRatio)
        Else
            deltaX = _imageFrame.Width / (controlWidth * resizeRatio)
            deltaY = _imageFrame.Height / controlHeight
        End If
    End Sub

    Private Function convert_screen_to_image(ByVal X As Integer, ByVal Y As Integer) As Point
        Dim deltaX As Double
        Dim deltaY As Double
        Dim originX As Double = 0
        Dim originY As Double = 0
        Dim controlWidth As Double = PBVideoLive.Width
        Dim controlHeight As Double = PBVideoLive.Height

        get_world_coords_delta(deltaX, deltaY)

        Dim resizeRatio As Double = (controlWidth / controlHeight) / (_imageFrame.Width / _imageFrame.Height)

        If (_imageFrame.Width >= _imageFrame.Height) Then
            ' The offset is half the unused screen space converted to image pixels. In the 640x480
            ' example it is 0.5*480*0.25*2 = 120, so screen (100,100) maps to image (200,80).
            originY = 0.5 * controlHeight * (1 - resizeRatio) * deltaY
        Else
            originX = 0.5 * controlWidth * (1 - resizeRatio) * deltaX
        End If

        ' The Double results are converted implicitly to Integer when the Point is built.
        Return New Point(X * deltaX - originX, Y * deltaY - originY)
    End Function

    Private Sub CBBandHeight_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBBandHeight.SelectedIndexChanged
        PBVideoLive.Invalidate()
    End Sub

    Private Sub CBNumBands_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBNumBands.SelectedIndexChanged
        PBVideoLive.Invalidate()
    End Sub

    Private Sub ButtonBandColor_Click(sender As Object, e As EventArgs) Handles ButtonBandColor.Click
        Dim colorDlg As New ColorDialog()

        If (colorDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            FuncsGlobal._liteProperties._colorVideoBands = colorDlg.Color
            ButtonBandColor.BackColor = FuncsGlobal._liteProperties._colorVideoBands

            PBVideoLive.Invalidate()
        End If
    End Sub

    Private Sub CBEnableBands_CheckedChanged(sender As Object, e As EventArgs) Handles CBEnableBands.CheckedChanged
        ' The returned value is not used here; the repaint below evaluates the check again.
        CheckEnabledBandsDisplay()
        PBVideoLive.Invalidate()
    End Sub

    Private Function CheckEnabledBandsDisplay() As Boolean
        If _imageFrame IsNot Nothing Then
            ' True only when a frame with a positive size exists and the band check box is ticked.
            Return (_imageFrame.Width > 0) And (_imageFrame.Height > 0) And CBEnableBands.Checked
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Clears the anchor and the rectangle back to the "no selection" state without changing
    ''' _mouseOperation, so selection mode stays active.
    ''' </summary>
    Private Sub ResetZoom()
        _mouseSelectionPoint = New Point(0, 0)
        _zoomRectangle = New Rectangle(0, 0, 0, 0)

        DisplayBandsInfo()

        PBVideoLive.Invalidate()
    End Sub

    Private Sub ButtonZoomSelection_Click(sender As Object, e As EventArgs) Handles ButtonZoomSelection.Click
        _mouseOperation = EnumMouseOperation.OPER_ZOOM_SELECTION

        ResetZoom()
        DisplayZoomSelectionInfo()
    End Sub

    Private Sub ZoomSelection()
        If _imageFrame IsNot Nothing Then
            ' Both rectangle corners are mapped to image pixels; the + 1 makes the crop include
            ' the end pixel.
            Dim startPos As Point = convert_screen_to_image(_zoomRectangle.X, _zoomRectangle.Y)
            Dim endPos As Point = convert_screen_to_image(_zoomRectangle.X + _zoomRectangle.Width, _zoomRectangle.Y + _zoomRectangle.Height)

            ' The cropped region replaces the displayed frame as an 8-bit grey image, so a later
            ' zoom crops the already zoomed frame.
            _imageFrame = _imageFrame.CreateImageRegion(New Rectangle(startPos.X, startPos.Y, endPos.X - startPos.X + 1, endPos.Y - startPos.Y + 1), VxImage.ImageType.VX_GRAY8)
            PBVideoLive.Image = _imageFrame.CreateBitmapWrapper()

            LabelVideoLive.Text = String.Format("Image Resolution: {0}x{1} pixels", _imageFrame.Width, _imageFrame.Height)
            PBVideoLive.Invalidate()
        End If
    End Sub

    Private Sub FormVideoConfig_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If (_mouseOperation = EnumMouseOperation.OPER_ZOOM_SELECTION) Then
            ' Escape clears only the selection in progress; selection mode itself stays on.
            If e.KeyChar = Convert.ToChar(Keys.Escape) Then
                ResetZoom()
            End If
        End If
    End Sub

    Private Sub ButtonRestoreZoom_Click(sender As Object, e As EventArgs) Handles ButtonRestoreZoom.Click
        ' Nothing is restored unless a frame was captured at the last pause.
        If _originalFrame Is Nothing Then Return
        ' Copies the snapshot, so later crops of _imageFrame leave _originalFrame intact for the
        ' next restore.
        _imageFrame = New VxImage(_originalFrame)
        PBVideoLive.Image = _imageFrame.CreateBitmapWrapper()

        LabelVideoLive.Text = String.Format("Image Resolution: {0}x{1} pixels", _imageFrame.Width, _imageFrame.Height)
        ResetZoom()
    End Sub

    Private Sub DisplayBandsInfo()
        LabelInfoOper.Text = "Mouse left click and drag to slide guide bands along the image"
    End Sub

    Private Sub DisplayZoomSelectionInfo()
        LabelInfoOper.Text = "Left click and drag the mouse to set the zoom region. Press ESC to cancel"
    End Sub
End Class
