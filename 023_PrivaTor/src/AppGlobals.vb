Imports System.Runtime.InteropServices

Module AppGlobals
    Public Const DISCONNECTION_TIMOUT As Integer = 5000
    Public Const PERIOD_UPDATE_VIDEO_PROPERTIES As Integer = 5000

    Public Const MAXIMUM_PLATES_HISTORY As Integer = 100

    ' The maximum number of plates to keep in memory
    Public Const MAX_NUM_PLATES_RECORDS As Integer = 100

    ' The application declares and instantiates the ALPR engine
    Public _alpr As PelveMex.IZalvinorAlprApi = PelveMex.ZalvinorAlprApi.GetIZalvinorAlprMng
    Public _viewLayout As ViewLayout.EnumViewLayout ' CONST APP COLORS: DARK AND BRIGHT
    Public _selected_alpr_id As Integer = -1
    Public _prev_selected_alpr_id As Integer = -1

    ''' <summary>
    ''' Set from GetTime, so GetUptimeString(GetTime() - _tAppStart) is in milliseconds.
    ''' </summary>
    Public _tAppStart As Long = 0 ' elapsed time in msec.
    Public _view As MainForm = Nothing

    Public _defaultCountry As String = "United States"

    Public _gps As CGps = New CGps
    Public _config As AppConfig = Nothing
    Public _alprCameras As New InfoSystemAlpr

    Public _container As Pelrarix.Common.Composition.IContainer = Nothing 'this will contain the composition container used by the application that will have all the components pluggable: Synchronization, Updating, etc

    Public Sub SetView(ByVal myView As MainForm)

        _view = myView

    End Sub
    ''' <summary>
    ''' 
    ''' Function to calculate the display frequency to display new frames. Like, if the camera is set at 30 FPS
    ''' We should display maximum 15 FPS instead. So it reads one of every 2 frames of all the ones sent by the controller.
    ''' 
    ''' </summary>
    ''' <returns></returns>
    Function calculate_display_fps(ByVal video_fps As Single) As Single

        Const DISPLAY_FPS_LOW As Single = 0.25F
        Const DISPLAY_FPS_MED As Single = 0.5F
        Const DISPLAY_FPS_HIGH As Single = 1.0F

        ' Any setting other than medium or high uses the low scale of 0.25.
        Dim scale As Single = DISPLAY_FPS_LOW

        ' _config must be assigned before this is called.
        If _config.DisplayFps = AppConfig.tDisplayFps.FPS_MEDIUM Then
            scale = DISPLAY_FPS_MED
        ElseIf _config.DisplayFps = AppConfig.tDisplayFps.FPS_HIGH Then
            scale = DISPLAY_FPS_HIGH
        End If

        ' Clamps the scaled rate to 1..50 FPS. For example, a 30 FPS stream gives 15 at medium and
        ' 7.5 at low, 200 FPS at high gives 50, and 2 FPS at low (0.5) is raised to 1.
        Dim display_video_fps As Single = Math.Max(1.0F, Math.Min(video_fps * scale, 50))

        Return display_video_fps

    End Function
    Public Property ColorsLayout() As ViewLayout.EnumViewLayout
        Get
            Return _viewLayout
        End Get

        Set(value As ViewLayout.EnumViewLayout)
            _viewLayout = CType(value, ViewLayout.EnumViewLayout)
        End Set
    End Property

    Public ReadOnly Property GetAppVersion As String
        Get
            Dim app_version As Version = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
            ' Only major.minor.build is shown; the revision is left out.
            Return String.Format("{0}.{1}.{2}", app_version.Major, app_version.Minor, app_version.Build)
        End Get
    End Property

    Public Function GetVaxALPRConfigurationFile() As String

        Return GetVaxALPRDir() & "\cfg\evronor_plates_alpr_files.bin"

    End Function

    Public Function GetVaxALPRDir() As String
        Dim alpr_dir As String = Environment.GetEnvironmentVariable("VAXALPR_DIR")

        ' For strings, "= Nothing" is also true for "", so an unset or empty variable falls back
        ' to the working directory.
        If alpr_dir = Nothing Then
            alpr_dir = Environment.CurrentDirectory()
        End If

        Return alpr_dir
    End Function

    Public Function SetCaptionLeftAlign(ByVal frm As Form, ByVal str_msg As String) As String
        'calculate left pad
        Dim g As Graphics = frm.CreateGraphics
        ' The padding is half the form width minus half the measured caption width.
        Dim totalpad As Double = frm.Width / 2 - g.MeasureString(frm.Text.Trim, frm.Font).Width / 2
        Dim padwidth As Double = g.MeasureString(" ", frm.Font).Width 'width of a space in caption font
        g.Dispose()
        Dim padstring As String = " "
        Dim locLen As Double = 0.0F
        ' The loop body runs at least once, so at least two spaces are always appended.
        Do
            padstring &= " " 'adding spaces to pad string
            locLen += padwidth
        Loop Until locLen + padwidth >= totalpad
        Return str_msg.Trim & padstring
    End Function

    Public Function GetTime() As Long

        ' Ticks are 100 ns units, so this gives local milliseconds since 1 January of year 1, with
        ' integer division truncating.
        Return DateTime.Now.Ticks \ 10000

    End Function

    Public Function GetUptimeString(elapsed_time As Long) As String

        Dim uptime As TimeSpan = TimeSpan.FromMilliseconds(elapsed_time)

        Dim days_uptime As Integer = uptime.Days
        Dim hours_uptime As Integer = uptime.Hours
        Dim min_uptime As Integer = uptime.Minutes


        ' Seconds are dropped. For example, 90061000 ms gives "1 days 1 hours 1 min", anything
        ' under 60000 ms gives "< 1 min", and with days > 0 the hours are shown even when zero.
        Return If(hours_uptime = 0 And days_uptime = 0, If(min_uptime = 0, "< 1 min", String.Format("{0} min", min_uptime)), If(hours_uptime > 0 AndAlso days_uptime = 0, String.Format("{0} hours {1} min", hours_uptime, min_uptime), String.Format("{0} days {1} hours {2} min", days_uptime, hours_uptime, min_uptime)))

    End Function

End Module
