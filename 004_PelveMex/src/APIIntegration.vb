Imports System.Drawing

Imports SyriRen
Imports BeldeNix

''' <summary>
''' Host-facing contract for running plate-recognition worker processes. Instances come from
''' ZalvinorAlprApi.GetIZalvinorAlprMng, and its methods report failure through return values.
''' </summary>
Public Interface IZalvinorAlprApi

	''' <summary>
	''' Only stores its arguments and returns 1. Call it before StartZalvinorAlpr, which fails while
	''' no plate callback is stored.
	''' </summary>
	Function Initialize(ByVal client_appname As String, ByVal log_directory As String, ByVal log_ndays_history As Integer, ByVal on_new_plate As ZalvinorAlprApi.OnNewPlateDelegate, ByVal on_system_message As ZalvinorAlprApi.OnNewSystemMessage, ByVal debug_mode As Boolean) As Integer
	''' <summary>
	''' Returns the config's InstanceId, which the runner-scoped methods below take as vaxalpr_id.
	''' On failure it returns -1 and sets error_code.
	''' </summary>
	Function StartZalvinorAlpr(ByVal config_file As String, ByVal hidden_mode As Boolean, ByRef error_code As Integer, Optional video_reconnect As Boolean = True) As Integer
	Function StopZalvinorAlpr(ByVal vaxalpr_id As Integer) As Integer
	Sub AddLog(ByVal log_level As Integer, ByVal log_message As String)
	Function GetNumZalvinorAlprProcesses() As Integer
	Function GetZalvinorALPRProcessId(ByVal index_list As Integer) As Integer
	''' <summary>
	''' The runner's video status as 016 gives it: 0 both cameras connected, 1 only the ALPR camera,
	''' 2 only the scene camera, 3 none; -1 for a runner that is unknown, has exited or does not answer.
	''' </summary>
	Function IsVideoRunning(ByVal vaxalpr_id As Integer) As Integer
	Sub Shutdown()
	Sub ResumeAlpr(ByVal vaxalpr_id As Integer)
	Sub PauseAlpr(ByVal vaxalpr_id As Integer)
	Function GetConfigFileParamValue(ByVal config_file As String, ByVal param_tag As String) As String
	Function SetConfigFileParamValue(ByVal config_file As String, ByVal param_tag As String, ByVal param_value As String) As Boolean
	Function GetVideoFrame(ByVal vaxalpr_id As Integer, ByVal alpr_camera As Boolean, ByVal compression_quality As Integer, ByVal time_stamp As Long) As VxImage
	Sub SignalAlpr(ByVal vaxalpr_id As Integer)
	Function GetVideoFPS(ByVal vaxalpr_id As Integer, ByVal alpr_video As Boolean) As Single
	Function ExtractPlateIsolated(ByVal img_source As VxImage, ByVal plate_rect() As Integer) As VxImage
	Function DrawTextOverlay(ByVal img_source As VxImage, ByVal text_overlay As String, ByVal text_position As Point, ByVal text_font As Font, ByVal text_fore_color As Color, ByVal text_background_color As Color) As VxImage
	Function DrawRectangleOverlay(ByVal img_source As VxImage, ByVal plate_rect() As Integer, ByVal rect_color As Color, ByVal rect_stroke_pixels As Integer) As VxImage

End Interface

Public Enum FrameFormat
    FRAME_JPEG = 0
    FRAME_RGB = 1
End Enum

''' <summary>
''' These values reach the host as msg_type of OnNewSystemMessage.
''' </summary>
Public Enum tSystemMsg
    MSG_WARNING = 1
    MSG_ERROR = 2
End Enum

''' <summary>
''' Levels of IZalvinorAlprApi.AddLog, numbered as Logger.GetLogLevel reads them.
''' </summary>
Public Enum tLogLevel
    LOG_VERBOSE = 1
    LOG_BASIC = 2
    LOG_EXCEPTION = 3
    LOG_CRITICAL = 4
End Enum

''' <summary>
''' error_code of StartZalvinorAlpr.
''' </summary>
Public Enum tStartError
    ERROR_OK = 0
    ERROR_INITARGUMENT_NOT_VALID = 1
    ERROR_MAX_INSTANCES = 2
    ERROR_CANNOT_OPEN_NETWORKPORT = 3
    ERROR_CANNOT_FIND_VAXALPR_DLL = 4
    ERROR_EXCEPTION = 5
End Enum

''' <summary>
''' Result of StopZalvinorAlpr once the manager is initialized.
''' </summary>
Public Enum tStopError
    ERROR_SHUTDOWN_OK = 0
    ERROR_SHUTDOWN_FAIL = 1
End Enum
