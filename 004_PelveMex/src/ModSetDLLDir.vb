''' <summary>
''' The install folder of the runner program and its native libraries: the one the environment
''' variable VAXALPR_DIR names.
''' </summary>
Module ModSetDLLDir

    Private Declare Function SetDllDirectoryA Lib "kernel32" (ByVal lpPathName As String) As Long

    Public Function GetDllDirectory() As String
        Return Environment.GetEnvironmentVariable("VAXALPR_DIR")
    End Function

    ''' <summary>
    ''' Adds the install folder to the native library search path; False when VAXALPR_DIR is not
    ''' set or names no folder.
    ''' </summary>
    Public Function SetDirectoryDLL() As Boolean
        Dim dir As String = GetDllDirectory()
        Return Not String.IsNullOrEmpty(dir) AndAlso SetDllDirectoryA(dir) <> 0
    End Function

End Module
