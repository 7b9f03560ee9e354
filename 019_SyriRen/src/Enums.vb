''' <summary>
''' Values do not follow severity: LOG_WARNING is 5, above LOG_FATAL. Compare levels by equality,
''' not by range.
''' </summary>
Public Enum ZalvinorLogLevel
    LOG_DEBUG = 1
    LOG_INFO = 2
    LOG_ERROR = 3
    LOG_FATAL = 4
    LOG_WARNING = 5
End Enum

Public Interface ILogger
    Sub Add(ByVal app_source As String, ByVal level As ZalvinorLogLevel, ByVal log_msg As String)
    Function IsDebug() As Boolean
End Interface

Public Enum TypeNetMessage
    ''' <summary>
    ''' Hex literals with the top bit set are negative Integer values in VB, for example
    ''' &amp;HCAFEBABE. Test codes by equality, not by range.
    ''' </summary>
    MSG_BEGIN_HEADER = &HCAFEBABE
    MSG_END_HEADER = &H42F87D89
    MSGOUT_ERROR = &HCA00CA00
    MSGOUT_MESSAGE = &H128B558F
    MSGIN_SIGNAL = &H1920BBA7
    MSGIN_PAUSE_ENGINE = &H81B48A93
    MSGIN_RESUME_ENGINE = &H88447F
    MSGIN_STOP_ENGINE = &HBF0012A9
    MSGIN_RUNNER_STATUS = &H1B1ABF88
    MSGOUT_PLATE_NOT_FOUND = &HBABE0
    MSGOUT_EXITING_ENGINE = &HFB00219A
    MSGIN_GET_VIDEO_ALPR_FPS = &H7A01234A
    MSGIN_GET_VIDEO_ENV_FPS = &H7A08651A
    MSG_GENERIC = &HA1BC9912
    MSGIN_REQ_FRAME = &H239BA212
    MSGOUT_REQ_FRAME = &H98D78F24
    MSGOUT_PLATE_RESULT = &HBABE10
End Enum

''' <summary>
''' Decode casts the received Int32 without validation, so values other than these can appear.
''' The value travels as an Int32 on the wire and is stored as a number; 3 is the stopped vehicle
''' in the plate records, so the lateral directions come after it.
''' </summary>
Public Enum TypeVehicleDirection
    UNKNOWN = 0
    GETTING_CLOSER = 1
    GETTING_FARTHER = 2
    R2L_OUTBOUND = 4
    L2R_OUTBOUND = 5
End Enum
