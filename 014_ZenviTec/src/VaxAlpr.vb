' Exposes the ALPR engine to the host through IVaxAlpr as a single shared instance. The metrics
' calls go to the metrics helpers and turn every exception into an optional debug log line, so
' callers see Nothing or no effect instead of an error. Every other interface call is routed to
' ModApiNew when _NEW_CODE is set and to ModApiOld otherwise; the flag is a per-instance field
' that starts False.
Option Strict On

Imports SyriRen
Imports BeldeNix

Public Class VaxAlpr
    Implements IVaxAlpr

    ''' <summary>
    ''' Created lazily by GetIVaxAlpr; the private constructor makes that the only way to get an
    ''' instance.
    ''' </summary>
    Private Shared _thisInstance As IVaxAlpr
    Private _NEW_CODE As Boolean = False

    Private Sub New()

    End Sub

    ''' <summary>
    ''' The first call creates the instance, and every later call returns that same object.
    ''' </summary>
    Public Shared Function GetIVaxAlpr() As IVaxAlpr
        If _thisInstance Is Nothing Then
            _thisInstance = New VaxAlpr()
        End If
        Return _thisInstance
    End Function

    ''' <summary>
    ''' When CloneMetrics yields Nothing, this is treated as the engine not running and raised as
    ''' error code 2. That exception, and any other one, is logged only when TraceLog exists, and
    ''' the caller receives Nothing.
    ''' </summary>
    Private Function GetMetrics() As AlprMetrics Implements IVaxAlpr.GetMetrics
        Try
            Dim _metrics As AlprMetrics = CloneMetrics()
            If (_metrics Is Nothing) Then
                Throw New VaxAlprException(2, "VaxALPR is not running, cannot retrieve metrics")
            End If
            Return _metrics
        Catch ex As VaxAlprException
            Dim ex_1 As VaxAlprException = ex
            If (TraceLog IsNot Nothing) Then
                TraceLog.AddLog(VaxLogLevel.LOG_DEBUG, "GetMetrics[]: From VaxAlpr: Expected exception caught: " & ex_1.Message)
            End If
        Catch err As VxImageException
            Dim err_1 As VxImageException = err
            If (TraceLog IsNot Nothing) Then
                TraceLog.AddLog(VaxLogLevel.LOG_DEBUG, "GetMetrics[]: From BeldeNix: Expected exception caught: " & err_1.Message)
            End If
        Catch ex_2 As Exception
            Dim ex_3 As Exception = ex_2
            If (TraceLog IsNot Nothing) Then
                TraceLog.AddLog(VaxLogLevel.LOG_DEBUG, "GetMetrics[]: From VaxAlpr: Unexpected exception caught: " & ex_3.Message)
            End If
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Failures are swallowed after an optional debug log, so a caller cannot tell whether the
    ''' reset happened.
    ''' </summary>
    Private Sub ResetMetrics() Implements IVaxAlpr.ResetMetrics
        Try
            GetMetricsMng.Reset()
        Catch ex As VaxAlprException
            Dim ex_1 As VaxAlprException = ex
            If (TraceLog IsNot Nothing) Then
                TraceLog.AddLog(VaxLogLevel.LOG_DEBUG, "ResetMetrics[]: From VaxAlpr: Expected exception caught: " & ex_1.Message)
            End If
        Catch err As VxImageException
            Dim err_1 As VxImageException = err
            If (TraceLog IsNot Nothing) Then
                TraceLog.AddLog(VaxLogLevel.LOG_DEBUG, "ResetMetrics[]: From BeldeNix: Expected exception caught: " & err_1.Message)
            End If
        Catch ex_2 As Exception
            Dim ex_3 As Exception = ex_2
            If (TraceLog IsNot Nothing) Then
                TraceLog.AddLog(VaxLogLevel.LOG_DEBUG, "ResetMetrics[]: From VaxAlpr: Unexpected exception caught: " & ex_3.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The interface members are declared Private, so they are reachable only through an IVaxAlpr
    ''' reference such as the one GetIVaxAlpr returns.
    ''' </summary>
    Private Function ProcessFrameAsynchro(ByVal vx_image As VxImage) As Boolean Implements IVaxAlpr.ProcessFrameAsynchro
        If (Me._NEW_CODE) Then
            Return ModApiNew.ProcessFrameAsynchroNew(vx_image)
        End If
        Return ModApiOld.ProcessFrameAsynchroOld(vx_image)
    End Function

    Private Function Initialize(ByVal config_file As String, ByVal my_log As ILogger) As Integer Implements IVaxAlpr.Initialize
        If (Me._NEW_CODE) Then
            Return ModApiNew.InitializeNew(config_file, my_log)
        End If
        Return ModApiOld.InitializeOld(config_file, my_log)
    End Function

    Private Sub Shutdown() Implements IVaxAlpr.Shutdown
        If (Me._NEW_CODE) Then
            ModApiNew.ShutdownNew()
            Return
        End If
        ModApiOld.ShutdownOld()
    End Sub

    Private Function IsOn() As Boolean Implements IVaxAlpr.IsOn
        If (Me._NEW_CODE) Then
            Return ModApiNew.IsOnNew()
        End If

        Return ModApiOld.IsOnOld()
    End Function

    Private Sub Signaled() Implements IVaxAlpr.Signaled
        If (Me._NEW_CODE) Then
            ModApiNew.SignaledNew()
            Return
        End If

        ModApiOld.SignaledOld()
    End Sub

    Private Function GetPlates() As List(Of AlprPlate) Implements IVaxAlpr.GetPlates
        If (Me._NEW_CODE) Then
            Return ModApiNew.GetPlatesNew()
        End If

        Return ModApiOld.GetPlatesOld()
    End Function

End Class
