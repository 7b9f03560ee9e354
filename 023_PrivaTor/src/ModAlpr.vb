' Wraps the shared ALPR engine held in AppGlobals._alpr and themes Windows Forms controls.
' InitAlpr starts the engine with OnNewPlate as its plate callback and binds the display delegate
' that OnNewPlate uses; ExitAlpr shuts the engine down and clears that delegate. Each recognized
' plate is shown through the view and then published on the event aggregator, with coordinates
' when a GPS fix is available. The other ALPR helpers read instance settings from config files and
' query video state per ALPR id. ViewLayout keeps shared colors chosen by light or dark layout and
' form level, and copies them onto a form's controls.
Imports System.Threading
Imports Pelrarix.Core.PlateReaders.Events
Imports Pelrarix.Core.Messaging.Events
Imports PelveMex
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelrarix.Core.PlateReaders
Imports Pelrarix.Core

Friend Module ModAlpr

    Private Delegate Sub OnDisplayNewPlateDelegate(ByVal dPlate As SyriRen.AlprPlate)
    ''' <summary>
    ''' Bound in InitAlpr to the view's OnDisplayNewPlate and cleared in ExitAlpr; OnNewPlate hands
    ''' it to _view.Invoke for each plate.
    ''' </summary>
    Private _onDisplayNewPlate As OnDisplayNewPlateDelegate = Nothing
#Region "Alpr process"

    Public Sub InitAlpr()
        ' Engine logs go to a logs folder next to the running executable.
        Dim director = IO.Path.GetDirectoryName(Application.ExecutablePath)
        Dim logs = director & "\logs"
        Dim success As Integer = AppGlobals._alpr.Initialize("VxPlates", logs, 30, AddressOf OnNewPlate,
                                                             AddressOf OnSystemMessage, False)

        ' Only -1 is treated as failure; any other return value lets initialization continue.
        If success = -1 Then Throw New Exception(String.Format("Cannot initialize VxPlates ALPR. Error code 0x{0:x4}", success))

        ' The Is Nothing guard keeps a repeated InitAlpr from rebinding; because ExitAlpr clears
        ' the delegate, the next InitAlpr binds it again.
        If _onDisplayNewPlate Is Nothing Then _onDisplayNewPlate = AddressOf AppGlobals._view.OnDisplayNewPlate
    End Sub

    Public Sub ExitAlpr()
        Try
            ' -1 is the same no-selection value for which GetVideoFrame returns Nothing without
            ' querying the engine.
            AppGlobals._selected_alpr_id = -1
            AppGlobals._alpr.AddLog(2, "Terminating all ALPR instances...")
            AppGlobals._alpr.Shutdown()

        Catch ex As Exception
            ' A failing Shutdown is logged, not rethrown, so the delegate below is still cleared.
            AppGlobals._alpr.AddLog(3, "Error shuting down VxPlates ALPR")
        End Try

        _onDisplayNewPlate = Nothing
    End Sub

    Public Function StartRunner(config_file As String, hidden_mode As Boolean, ByRef error_code As Integer, video_reconnect As Boolean) As Integer
        Return AppGlobals._alpr.StartZalvinorAlpr(config_file, hidden_mode, error_code, video_reconnect)
    End Function

    Public Function GetVideoFrame(alpr_id As Integer, b_alpr_frame As Boolean) As BeldeNix.VxImage
        ' An id of -1 means no instance, so the engine is not queried.
        If (alpr_id <> -1) Then Return AppGlobals._alpr.GetVideoFrame(alpr_id, b_alpr_frame, 90, 0L)
        Return Nothing
    End Function

    ''' <summary>
    ''' System messages from the engine are accepted and ignored.
    ''' </summary>
    Private Sub OnSystemMessage(ByVal type_msg As PelveMex.tSystemMsg, ByVal msg_str As String)

    End Sub

    Private Sub OnNewPlate(ByVal alpr_plate As SyriRen.AlprPlate)
        Try
            ' The plate is shown through the view's Invoke before any GPS read or publish.
            AppGlobals._view.Invoke(_onDisplayNewPlate, (alpr_plate))

            Dim lat = 0.0
            Dim lon = 0.0

            ' Coordinates are attached only when a GPS object exists and GetPosition returns True;
            ' otherwise the event goes out without them, so each plate produces one
            ' PlateReadedEvent unless an exception stops it.
            If AppGlobals._gps IsNot Nothing Then
                Dim speed = 0.0
                Dim alt = 0.0
                Dim heading = 0.0
                Dim time_stamp As Long = 0
                Dim ilat = 0.0, ilon = 0.0
                If AppGlobals._gps.GetPosition(time_stamp, ilat, ilon, speed, alt, heading) Then
                    lat = ilat
                    lon = ilon
                    AppGlobals._container.Resolve(Of IEventAggregator).PublishEvent(New PlateReadedEvent(alpr_plate, alpr_plate.AlprId, lat, lon))
                    ' Returning here skips the coordinate-less publish below.
                    Return
                End If
            End If
            AppGlobals._container.Resolve(Of IEventAggregator).PublishEvent(New PlateReadedEvent(alpr_plate, alpr_plate.AlprId))
        Catch ex As ThreadInterruptedException
        End Try
    End Sub
#End Region


    Public ReadOnly Property GetAlprId(config_file As String) As Integer
        Get
            ' CInt converts the parameter text, e.g. "7" gives 7; text that is not a number makes
            ' the conversion throw.
            Return CInt(AppGlobals._alpr.GetConfigFileParamValue(config_file, "InstanceId"))
        End Get
    End Property

    Public ReadOnly Property GetAlprDescription(config_file As String) As String
        Get
            Return AppGlobals._alpr.GetConfigFileParamValue(config_file, "InstanceDescription")
        End Get
    End Property

    Public Function GetVideoAlprStatus(alpr_id As Integer) As InfoCameraAlpr.tCameraStatus
        Dim dCameraStatus As Integer = AppGlobals._alpr.IsVideoRunning(alpr_id)

        ' -1 means off; the runner's 0 (both cameras) or 1 (only the ALPR camera) mean running, 2 or 3
        ' (ALPR camera not connected) disconnected.
        If dCameraStatus = -1 Then
            Return InfoCameraAlpr.tCameraStatus.CAMERA_OFF
        ElseIf dCameraStatus = 0 Or dCameraStatus = 1 Then
            Return InfoCameraAlpr.tCameraStatus.CAMERA_ON
        Else
            ' Any other value, not only 2 or 3, is reported as disconnected.
            Return InfoCameraAlpr.tCameraStatus.CAMERA_DISCONNECTED
        End If
    End Function

    Public Function GetVideoFps(alpr_id As Integer, b_alpr_video As Boolean) As Single
        Return AppGlobals._alpr.GetVideoFPS(alpr_id, b_alpr_video)
    End Function

    ''' <summary>
    ''' Returns True as soon as two ALPR config files share an InstanceId; with no config files it
    ''' returns False.
    ''' </summary>
    Public Function CheckRepeatedAlprId() As Boolean
        Dim num_config_files As Integer = AppGlobals._config.GetNumAlprFiles
        If (num_config_files > 0) Then
            Dim aprIds(num_config_files - 1) As Integer

            ' Unfilled slots start at -1 and the inner loop compares against every slot, so an
            ' InstanceId of -1 counts as repeated even in a single file.
            For i = 0 To num_config_files - 1
                aprIds(i) = -1
            Next

            For i = 0 To num_config_files - 1
                Dim alpr_id As Integer = GetAlprId(AppGlobals._config(i))

                ' Example: ids 3, 5, 3 fill slots 0 and 1 with 3 and 5, then the third id matches
                ' slot 0 and returns True.
                For j = 0 To num_config_files - 1
                    If (alpr_id = aprIds(j)) Then Return True
                Next

                aprIds(i) = alpr_id
            Next
        End If

        Return False
    End Function

End Module

''' <summary>
''' Holds the current layout and its colors in shared fields, so one theme applies across all forms
''' at a time and each ApplyLayout call overwrites it.
''' </summary>
Public Class ViewLayout

    Public Enum EnumViewLayout As Integer
        LAYOUT_LIGHT = 1
        LAYOUT_DARK = 2
    End Enum

    Private Shared _formBackColor As Color
    Private Shared _controlBackColor As Color
    Private Shared _labelColor As Color
    Private Shared _valueColor As Color
    Private Shared _statusForeColor As Color
    Private Shared _statusBackColor As Color

    Private Shared _layout As EnumViewLayout

    ''' <summary>
    ''' Serves as a template holding the current layout's button colors, which
    ''' apply_layout_to_control copies onto each Button.
    ''' </summary>
    Private Shared _dummnyButton As New Button()

    ''' <summary>
    ''' The background helpers branch on _layout, so it must already be set, as ApplyLayout does
    ''' before calling this.
    ''' </summary>
    Private Shared Sub apply_light_layout(form_level As Integer)
        _formBackColor = get_background(form_level)
        _controlBackColor = get_control_background(form_level)
        _labelColor = Color.Black
        _valueColor = Color.FromArgb(&H11, &H11, &H11)
        _statusForeColor = Color.FromArgb(&H22, &H22, &H22)
        _statusBackColor = Color.AliceBlue
        _dummnyButton.FlatAppearance.BorderColor = Color.FromArgb(&H66, &H66, &H66)
        _dummnyButton.BackColor = Color.FromArgb(&HCC, &HCC, &HCC)
        _dummnyButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(&HFF, &HFF, &HFF)
        _dummnyButton.FlatAppearance.MouseOverBackColor = Color.FromArgb(&HBB, &HBB, &HBB)
    End Sub

    Private Shared Sub apply_dark_layout(form_level As Integer)
        _formBackColor = get_background(form_level)
        _controlBackColor = get_control_background(form_level)
        _labelColor = Color.FromArgb(&HAA, &HAA, &HAA)
        _valueColor = Color.White
        _statusForeColor = Color.Yellow
        _statusBackColor = get_control_background(form_level)
        _dummnyButton.FlatAppearance.BorderColor = Color.Black
        _dummnyButton.BackColor = Color.FromArgb(&H33, &H33, &H33)
        _dummnyButton.FlatAppearance.MouseDownBackColor = Color.FromArgb(&H11, &H11, &H11)
        _dummnyButton.FlatAppearance.MouseOverBackColor = Color.FromArgb(&H44, &H44, &H44)
    End Sub

    ''' <summary>
    ''' Depth-first: each child is styled before its own children, at every depth.
    ''' </summary>
    Private Shared Sub apply_layout_recursive(ByVal objParentControl As Control)
        For Each objChildControl As Control In objParentControl.Controls
            apply_layout_to_control(objChildControl)
            apply_layout_recursive(objChildControl)
        Next
    End Sub

    Private Shared Sub apply_layout_to_control(ByVal obj_control As Control)

        ' Name tests are substring matches, so any control whose name contains PanelAlprView gets
        ' the form color.
        If (obj_control.Name.Contains("PanelAlprView")) Then
            obj_control.BackColor = _formBackColor
        Else
            obj_control.BackColor = _controlBackColor
        End If

        ' Type tests compare exact runtime types, so subclasses of Label, CheckBox, TextBox and
        ' the others are not matched by these rules.
        If (obj_control.GetType() Is GetType(Label) And Not obj_control.Name.Contains("LabelLastPlateNumber")) Or (obj_control.GetType() Is GetType(CheckBox)) Then
            obj_control.BackColor = Color.Transparent
        End If

        If (obj_control.GetType() Is GetType(TextBox) Or obj_control.GetType() Is GetType(CheckBox) Or obj_control.GetType() Is GetType(ListView) Or obj_control.GetType() Is GetType(ListBox)) Then
            obj_control.ForeColor = _valueColor
        End If

        If (obj_control.GetType() Is GetType(Label)) Then
            Dim lbl As Label = CType(obj_control, Label)

            ' Labels whose names contain LabelLicense keep their ForeColor; LabelStatus is checked
            ' last and wins, e.g. a label named LabelResStatus ends with the status color.
            If Not lbl.Name.Contains("LabelLicense") Then
                If lbl.Name.Contains("LabelRes") Then
                    obj_control.ForeColor = _valueColor
                Else
                    obj_control.ForeColor = _labelColor
                End If

                If lbl.Name.Contains("LabelStatus") Then obj_control.ForeColor = _statusForeColor
            End If
        End If

        If (obj_control.GetType() Is GetType(Button)) Then
            Dim btn As Button = CType(obj_control, Button)
            ' Buttons copy the template's colors, so they follow whichever layout was applied
            ' last.
            btn.FlatAppearance.BorderColor = _dummnyButton.FlatAppearance.BorderColor
            btn.BackColor = _dummnyButton.BackColor
            btn.FlatAppearance.MouseDownBackColor = _dummnyButton.FlatAppearance.MouseDownBackColor
            btn.FlatAppearance.MouseOverBackColor = _dummnyButton.FlatAppearance.MouseOverBackColor
        End If
    End Sub

    Public Shared Sub ApplyLayout(ByVal view_layout As EnumViewLayout, ByVal obj_form As Form, form_level As Integer)
        ' _layout is set first because the color helpers called next branch on it.
        _layout = view_layout
        If _layout = EnumViewLayout.LAYOUT_DARK Then
            apply_dark_layout(form_level)
        Else
            apply_light_layout(form_level)
        End If

        _formBackColor = get_background(form_level)
        _controlBackColor = get_control_background(form_level)
        obj_form.BackColor = _formBackColor

        ' A top-level control without children is styled directly; one with children goes to
        ' apply_layout_recursive, which styles its descendants but not the container itself.
        For Each objControl As Control In obj_form.Controls
            If Not objControl.HasChildren Then
                apply_layout_to_control(objControl)
            Else
                apply_layout_recursive(objControl)
            End If
        Next
    End Sub

    ''' <summary>
    ''' form_level 1 to 3 selects a shade one step off the form background, e.g. dark level 2 gives
    ''' form &amp;H44 and controls &amp;H55; any other level returns White.
    ''' </summary>
    Private Overloads Shared Function get_control_background(form_level As Integer) As Color
        If _layout = EnumViewLayout.LAYOUT_DARK Then
            Select Case form_level
                Case 1
                    Return Color.FromArgb(&H44, &H44, &H44)
                Case 2
                    Return Color.FromArgb(&H55, &H55, &H55)
                Case 3
                    Return Color.FromArgb(&H66, &H66, &H66)
            End Select
        Else
            Select Case form_level
                Case 1
                    Return Color.FromArgb(&HDD, &HDD, &HDD)
                Case 2
                    Return Color.FromArgb(&HCC, &HCC, &HCC)
                Case 3
                    Return Color.FromArgb(&HBB, &HBB, &HBB)
            End Select
        End If
        Return Color.White
    End Function

    ''' <summary>
    ''' Light shades darken and dark shades lighten as form_level rises, e.g. light level 1 gives
    ''' &amp;HEE and level 3 gives &amp;HCC; other levels fall back to White.
    ''' </summary>
    Private Overloads Shared Function get_background(form_level As Integer) As Color
        If _layout = EnumViewLayout.LAYOUT_DARK Then
            Select Case form_level
                Case 1
                    Return Color.FromArgb(&H33, &H33, &H33)
                Case 2
                    Return Color.FromArgb(&H44, &H44, &H44)
                Case 3
                    Return Color.FromArgb(&H55, &H55, &H55)
            End Select
        Else
            Select Case form_level
                Case 1
                    Return Color.FromArgb(&HEE, &HEE, &HEE)
                Case 2
                    Return Color.FromArgb(&HDD, &HDD, &HDD)
                Case 3
                    Return Color.FromArgb(&HCC, &HCC, &HCC)
            End Select
        End If
        Return Color.White
    End Function

End Class
