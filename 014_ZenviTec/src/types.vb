''' <summary>
''' Error codes of the library: Initialize returns them, and ZalvinorAlprException carries them.
''' The four enums number one sequence, so each code means one thing whichever name it is given
''' under; the asynchronous thread's exit codes (0, 5, 6) are among them.
''' </summary>
Public Enum VaxAlprError
    Err_NoError = 0
    Err_UnexpectedError = 1
    Err_InvalidState = 2
End Enum

Public Enum ZalvinorAlprErrorCode
    ALPR_SUCCESS = 0
    ALPR_ERROR_GENERAL = 1
    ALPR_ERROR_ALREADY_INITIALIZED = 2
    ALPR_ERROR_ENGINE_NOT_INITIALIZED = 3
    ALPR_ERROR_ENGINE_CANT_INIT_THREAD = 4
End Enum

Public Enum EnumVaxAlprException
    ERROR_CANNOT_INIT_OCR = 5
    ERROR_UNKNOWN_EXCEPTION = 6
End Enum

''' <summary>
''' A configuration file with a missing, duplicated or invalid setting.
''' </summary>
Public Enum EnumCode
    INVALID_PARAMETER = 7
End Enum
