Imports SyriRen

''' <summary>
''' The library's log: hands each line to the caller's logger, if Initialize was given one.
''' </summary>
Public Class AlprTraceLog
    Implements IDisposable

    Private Const APP_SOURCE As String = "ZenviTec"
    Private _log As ILogger

    Public Sub New(ByVal my_log As ILogger)
        _log = my_log
    End Sub

    Public Sub AddLog(ByVal level As ZalvinorLogLevel, ByVal msg As String)
        If _log IsNot Nothing Then
            _log.Add(APP_SOURCE, level, msg)
        End If
    End Sub

    Public Sub DumpTrace(ByVal msg As String, ByVal stack_trace As String)
        AddLog(ZalvinorLogLevel.LOG_ERROR, msg)
        AddLog(ZalvinorLogLevel.LOG_ERROR, stack_trace)
    End Sub

    ''' <summary>
    ''' Lets the logger go: the caller owns it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _log = Nothing
    End Sub
End Class
