' Wraps a single VaxAlprOper engine behind an initialization flag, so that the engine is used only
' after it has started successfully. InitializeALPRSubSystem starts OCR with the global
' configuration and sets the flag only if that call returns. Frame submission, signaling and plate
' retrieval are forwarded to the engine only while the flag is set. ShutdownALPRSubSystem clears
' the flag, stops OCR and releases the engine reference.
Imports SyriRen
Imports System.Collections.Generic
Imports BeldeNix

Friend Class AlprSystem

    Private _bInited As Boolean = False
    Private _alprEngine As New VaxAlprOper

    Public Function InitializeALPRSubSystem(alpr_id As Integer, central_port_number As Integer) As Integer

        ' Code returned when a BeldeNix or unexpected exception aborts start-up; only a
        ' VaxAlprException replaces it with its own error code.
        Dim nError As Integer = 6

        Try

            ' A second call on a started instance returns 2 and leaves the running engine
            ' untouched.
            If _bInited Then

                Return 2

            End If

            RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "------------------------------------------------------------------------------------")
            RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "------------------------------------------------------------------------------------")
            RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Initializing VaxALPR... ")

            ' The flag becomes True only after InitializeOCR returns, so any exception leaves it
            ' False and leads to the failure path below.
            _bInited = False
            _alprEngine.InitializeOCR(RunnerGlobals.GetCfg)
            _bInited = True

        Catch vaxex As VaxAlprException

            nError = vaxex.GetErrorCode
            RunnerGlobals.AddLog(VaxLogLevel.LOG_ERROR,
                                 String.Format("Initialize[]: From VaxAlpr: Expected exception caught: {0}. Error code {1}", vaxex.Message, nError))

        Catch vaximgex As VxImageException

            RunnerGlobals.AddLog(VaxLogLevel.LOG_FATAL, "Initialize[]: From BeldeNix: Expected exception caught: " & vaximgex.Message)

        Catch ex As Exception

            RunnerGlobals.AddLog(VaxLogLevel.LOG_FATAL, "Initialize[]: From VaxAlpr: Unexpected exception caught: " & ex.Message)
            RunnerGlobals.AddLog(VaxLogLevel.LOG_FATAL, "TRAZA: " & ex.StackTrace)

        End Try

        ' Final status
        If Not _bInited Then

            RunnerGlobals.AddLog(VaxLogLevel.LOG_ERROR, "VaxALPR Engine start FAILED!. Error code: " & nError.ToString())
            ' A failed start is cleaned up at once, which also clears the engine reference.
            ShutdownALPRSubSystem()
            Return nError

        End If

        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "VaxALPR Engine started OK!")

        Return 0 ' Exit standard by default

    End Function

    Public Sub ShutdownALPRSubSystem()

        RunnerGlobals.AddLog(VaxLogLevel.LOG_INFO, "Shutting down VaxALPR")

        ' The flag is cleared first, so the forwarding methods stop reaching the engine before OCR
        ' is shut down.
        _bInited = False
        If _alprEngine IsNot Nothing Then

            _alprEngine.ShutdownOCR()
            _alprEngine = Nothing

        End If

    End Sub

    Public Function IsOn() As Boolean

        Return _bInited

    End Function

    Public Sub SendFrameAsynchro(vx_image As VxImage)

        If _bInited Then

            _alprEngine.FindPlateOCR(vx_image)

        End If

    End Sub

    Public Sub SignalAlpr()

        If _bInited Then

            _alprEngine.SignalAlpr()

        End If

    End Sub

    Public Function GetPlates() As List(Of AlprPlate)

        If _bInited Then

            Return _alprEngine.get_plates()

        End If

        ' Callers get Nothing, not an empty list, while the subsystem is off.
        Return Nothing

    End Function

End Class
