' Runs the ALPR recognition loop on its own thread and hands the plates it finds to callers on
' other threads. Initialize starts OnLoopAlprAsynchro, which initializes the OCR process and sets
' _eventStartCheck. It then repeatedly pulls a video frame, runs OCR and feeds multi-plate
' accumulation in free-flow, signaled or combined mode. Frames extracted by those handlers are
' queued under _locker by AddPlateResults and drained by GetPlatesResult. The loop stops when
' Destroy clears _bRunning, when a handler records an exit error, or when more than 25 plates are
' waiting; it then shuts down OCR and sets _bExited, which Destroy waits on.
Imports System.Threading
Imports SyriRen
Friend Class ThreadAlprAsynchro
    Public Const JOIN_THREAD_TIMEOUT As Integer = 5000 ' 5 seconds
    ''' <summary>
    ''' Written by the worker from the initialization result and cleared by Destroy; the loop checks
    ''' it once per pass, so a stop request takes effect at the start of the next iteration.
    ''' </summary>
    Private _bRunning As Boolean = False
    ''' <summary>
    ''' Set only as the last step of the worker, after ShutdownOCRProc, so a true value means the
    ''' OCR shutdown call has already returned.
    ''' </summary>
    Private _bExited As Boolean = False
    Private _thread As Thread = Nothing
    Private _threadExitError As Integer = 0 ' 0=No_error, 6=UnknownException, other values->types.vb EnumVaxAlprExceptions
    ''' <summary>
    ''' Pending plates produced by the worker and not yet taken by GetPlatesResult; every access is
    ''' guarded by _locker.
    ''' </summary>
    Private _result_plates As List(Of AlprPlate) = New List(Of AlprPlate)()
    ''' <summary>
    ''' Shared, so every instance of this class serializes its queue access on the same lock.
    ''' </summary>
    Private Shared _locker As New Object()
    ''' <summary>
    ''' Timestamp of the frame that opened the current signaled window; each later frame's timestamp
    ''' is compared with it to decide whether the window is still open.
    ''' </summary>
    Private _tBeginSignaled As Int64 = 0
    ''' <summary>
    ''' Set by the worker once initialization has finished, whether it succeeded or not, so a waiter
    ''' must still check IsRunning or GetThreadExitCode to learn the outcome. As an AutoResetEvent
    ''' it releases one waiter per Set.
    ''' </summary>
    Public Shared _eventStartCheck As AutoResetEvent = New AutoResetEvent(False)
    ''' <summary>
    ''' Holds the window state of the previous pass, so a change of _bProcSynchro from true to false
    ''' marks the pass on which the signaled window closes and its plates are extracted.
    ''' </summary>
    Private _bPrevProcSynchro As Boolean = False
    Private _bProcSynchro As Boolean = False

    Public Function Initialize() As Boolean
        ' Cleared before the thread starts so HasExited does not report a true value left over
        ' from an earlier run.
        Me._bExited = False
        Me._thread = New Thread(New ThreadStart(AddressOf Me.OnLoopAlprAsynchro))
        Me._thread.Start()

    End Function

    ''' <summary>
    ''' Asks the loop to stop by clearing _bRunning, then waits up to JOIN_THREAD_TIMEOUT for
    ''' _bExited; if JoinEx does not report the exit in time, the thread is aborted. With no thread
    ''' started this does nothing.
    ''' </summary>
    Public Function Destroy() As Boolean
        If Me._thread IsNot Nothing Then
            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "ALPR thread marked to die...")
            Me._bRunning = False
            If (Not JoinEx(Me._bExited, JOIN_THREAD_TIMEOUT)) Then
                Me._thread.Abort()
            End If
            Me._thread = Nothing
        End If
    End Function

    Public Sub New()
    End Sub

    Public Function GetThreadExitCode() As Integer
        Return Me._threadExitError
    End Function

    ''' <summary>
    ''' With no thread object, because it was never started or was already destroyed, this reports
    ''' the thread as exited.
    ''' </summary>
    Public Function HasExited() As Boolean
        If (Me._thread Is Nothing) Then
            Return True
        End If
        Return Me._bExited
    End Function

    Public Function IsRunning() As Boolean
        If Me._thread Is Nothing Then
            Return False
        End If
        Return Me._bRunning
    End Function

    ''' <summary>
    ''' Drains the queue under the lock: each pending plate is cloned into a new list, its slot is
    ''' cleared and the queue is emptied, so each plate is handed out once. Returns Nothing, not an
    ''' empty list, when nothing is pending; the clones let the caller use the plates outside the
    ''' lock.
    ''' </summary>
    Public Function GetPlatesResult() As List(Of AlprPlate)
        Dim alpr_plates As List(Of AlprPlate) = Nothing
        Dim new_plate As AlprPlate = Nothing

        SyncLock _locker
            If (Me._result_plates.Count > 0) Then
                alpr_plates = New List(Of AlprPlate)(Me._result_plates.Count)
                For idx As Integer = 0 To Me._result_plates.Count - 1
                    new_plate = CType(Me._result_plates(idx).Clone(), AlprPlate)
                    alpr_plates.Add(new_plate)
                    Me._result_plates(idx) = Nothing
                Next
                Me._result_plates.Clear()
            End If
        End SyncLock

        GetPlatesResult = alpr_plates
    End Function

    ''' <summary>
    ''' Plates are appended before the size check, so an overflow still keeps them. For example, 20
    ''' pending plus 6 new gives 26, which is above 25, so the call returns False and the loop
    ''' exits.
    ''' </summary>
    Private Function AddPlateResults(ByVal alpr_plates As List(Of AlprPlate)) As Boolean
        SyncLock _locker
            For idx As Integer = 0 To alpr_plates.Count - 1
                Me._result_plates.Add(alpr_plates(idx))
            Next
            If (Me._result_plates.Count > 25) Then
                TraceLog.AddLog(VaxLogLevel.LOG_DEBUG, "No process is retrieving plates from VaxALPR SDK... Pending results above 25 plates")
                Return False
            End If
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Runs on the worker thread. It creates the OCR process, builds the shared _alprProcess,
    ''' initializes the OCR engine and resets metrics. On failure it stores the VaxAlprException
    ''' code, or ERROR_UNKNOWN_EXCEPTION for any other exception, in _threadExitError and returns
    ''' False, so the loop is never entered.
    ''' </summary>
    Private Function InitAlprAsynchro() As Boolean
        Try
            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Making CreateOCRProc()...")
            CreateOCRProc()

            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Create ALPR asynchronous process")
            _alprProcess = New ProcPlateAsynchro()

            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Initializing VaxOCR")
            If (Not VaxAlprMod.InitializeOCRProc()) Then
                Throw New VaxAlprException(5, "Cannot initialize VaxALPR OCR Engine")
            End If

            GetMetricsMng.Reset()
            Return True
        Catch ex As VaxAlprException
            Dim ex_1 As VaxAlprException = ex
            AlprGlobal.TraceLog.DumpTrace("OnLoopAlprAsynchro[] thread: InitAlprAsynchro() => Expected exception caught: " & ex_1.Message, "Stack-Trace: " & ex_1.StackTrace)
            Me._threadExitError = ex_1.GetErrorCode
        Catch ex_2 As Exception
            Dim ex_3 As Exception = ex_2
            AlprGlobal.TraceLog.DumpTrace("OnLoopAlprAsynchro[] thread: InitAlprAsynchro() => Unexpected exception caught: " & ex_3.Message, "Stack-Trace: " & ex_3.StackTrace)
            Me._threadExitError = EnumVaxAlprException.ERROR_UNKNOWN_EXCEPTION
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Signaled-only mode. A pending signal opens a window at the current frame's timestamp; if a
    ''' window is already open, the signal is consumed without extending it. Example: a signal on a
    ''' frame stamped 1000 with MPRecognitionPeriod 500 keeps frames up to 1500 in the window, and
    ''' the first frame after that closes it and triggers extraction into sync_frame.
    ''' </summary>
    Private Sub ProcPlatesSynchro(ByRef sync_frame As AlprFrame)
        Try
            Dim alprImage As BeldeNix.VxImage = _alprProcess.GetVideoFrame

            If (alprImage IsNot Nothing) Then
                If (_alprProcess.Signaled) Then
                    If Not _bProcSynchro Then
                        Me._tBeginSignaled = alprImage.GetTimeStamp
                    End If
                    _alprProcess.Signaled = False
                End If

                ' TGate
                Me._bProcSynchro = (alprImage.GetTimeStamp - Me._tBeginSignaled) <= GetCfg.MPRecognitionPeriod

                ' Only frames inside the window are OCRed, so outside a window this mode does no
                ' recognition work.
                If (Me._bProcSynchro) Then
                    ' We add a new multiplate sample
                    Dim alpr_plates As List(Of AlprPlate) = _alprProcess.ProcessOcr(alprImage)

                    If (alpr_plates IsNot Nothing) Then
                        _alprProcess.AddToMultiPlate(alprImage, alpr_plates, AlprConfigDoc.EnumSynchroMode.SYNCHRO_SIGNALED)
                    End If
                End If
            End If

            ' TGate has been closed?
            If (Not Me._bProcSynchro And Me._bPrevProcSynchro) Then
                ' We extract multi-plate results and egress gate closed => Extract
                sync_frame = _alprProcess.ExtractMultiplePlates(AlprConfigDoc.EnumSynchroMode.SYNCHRO_SIGNALED, Me._tBeginSignaled)
            End If

            ' Next iteration
            Me._bPrevProcSynchro = Me._bProcSynchro
        Catch ex As Exception
            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "OnLoopAlprAsynchro[] thread: ProcPlatesSynchro() => Unexpected exception caught: " & ex.Message)
            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Stack-Trace: " & ex.StackTrace)
            Me._threadExitError = EnumVaxAlprException.ERROR_UNKNOWN_EXCEPTION
        End Try
    End Sub

    ''' <summary>
    ''' Free-flow mode: each available frame is OCRed and added as a SYNCHRO_FREE_FLOW sample, and
    ''' extraction is requested on every pass, even on a pass where no frame arrived.
    ''' </summary>
    Private Sub ProcessPlatesAsynchro(ByRef async_frame As AlprFrame)
        Try
            Dim alprImage As BeldeNix.VxImage = _alprProcess.GetVideoFrame

            If (alprImage IsNot Nothing) Then
                ' We add a new multiplate sample
                Dim alpr_plates As List(Of AlprPlate) = _alprProcess.ProcessOcr(alprImage)

                If (alpr_plates IsNot Nothing) Then
                    _alprProcess.AddToMultiPlate(alprImage, alpr_plates, AlprConfigDoc.EnumSynchroMode.SYNCHRO_FREE_FLOW)
                End If
            End If

            ' We extract multi-plate results and we will have a plate-frame
            async_frame = _alprProcess.ExtractMultiplePlates(AlprConfigDoc.EnumSynchroMode.SYNCHRO_FREE_FLOW, 0)

        Catch ex As Exception
            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "OnLoopAlprAsynchro[] thread: ProcessPlatesAsynchro() => Unexpected exception caught: " & ex.Message)
            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Stack-Trace: " & ex.StackTrace)
            Me._threadExitError = EnumVaxAlprException.ERROR_UNKNOWN_EXCEPTION
        End Try
    End Sub

    ''' <summary>
    ''' Combined mode: free-flow handling runs on every frame, and the signaled-window logic of
    ''' ProcPlatesSynchro runs alongside it. A frame inside the window is added to both accumulators
    ''' from a single OCR result. Free-flow extraction happens on every pass; signaled extraction
    ''' happens only on the pass where the window closes.
    ''' </summary>
    Private Sub ProcessPlatesAsyncSync(ByRef async_frame As AlprFrame, ByRef sync_frame As AlprFrame)
        Try
            ' If signaled or in a syncrhonized plate then motion detection is set to off to guarantee to capture vehicles when gate is closed
            _alprProcess.ForceMotionDetectionOff = _alprProcess.Signaled Or Me._bProcSynchro

            ' The motion-detection override above is computed before the frame is fetched, so it
            ' combines the signal pending now with the window state left by the previous pass.
            Dim alprImage As BeldeNix.VxImage = _alprProcess.GetVideoFrame

            If (alprImage IsNot Nothing) Then
                If (_alprProcess.Signaled) Then
                    If Not _bProcSynchro Then
                        Me._tBeginSignaled = alprImage.GetTimeStamp
                    End If
                    _alprProcess.Signaled = False
                End If

                ' TGate
                Me._bProcSynchro = (alprImage.GetTimeStamp - Me._tBeginSignaled) <= GetCfg.MPRecognitionPeriod

                ' We add a new multiplate sample
                Dim alpr_plates As List(Of AlprPlate) = _alprProcess.ProcessOcr(alprImage)

                If (alpr_plates IsNot Nothing) Then
                    _alprProcess.AddToMultiPlate(alprImage, alpr_plates, AlprConfigDoc.EnumSynchroMode.SYNCHRO_FREE_FLOW)
                    If Me._bProcSynchro Then
                        _alprProcess.AddToMultiPlate(alprImage, alpr_plates, AlprConfigDoc.EnumSynchroMode.SYNCHRO_SIGNALED)
                    End If
                End If
            End If  ' VxImage is NOT NULL

            ' We extract multi-plate results and we will have a plate-frame
            async_frame = _alprProcess.ExtractMultiplePlates(AlprConfigDoc.EnumSynchroMode.SYNCHRO_FREE_FLOW, 0)
            ' TGate has been closed?
            If (Not Me._bProcSynchro And Me._bPrevProcSynchro) Then
                ' We extract multi-plate results and egress gate closed => Extract
                sync_frame = _alprProcess.ExtractMultiplePlates(AlprConfigDoc.EnumSynchroMode.SYNCHRO_SIGNALED, Me._tBeginSignaled)
            End If

            ' Next iteration
            Me._bPrevProcSynchro = Me._bProcSynchro
        Catch ex As Exception
            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "OnLoopAlprAsynchro[] thread: ProcessPlatesAsyncSync() => Unexpected exception caught: " & ex.Message)
            TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Stack-Trace: " & ex.StackTrace)
            Me._threadExitError = EnumVaxAlprException.ERROR_UNKNOWN_EXCEPTION
        End Try
    End Sub

    ''' <summary>
    ''' Worker thread body. The initialization result decides whether the loop runs at all, and the
    ''' synchro mode is read once, so a configuration change applies only to a new thread. Each pass
    ''' resets the error and frames, dispatches to the mode handler, stops on a recorded error,
    ''' queues non-empty frames, then sleeps 1 ms to yield the CPU.
    ''' </summary>
    Private Sub OnLoopAlprAsynchro()
        Dim async_frame As AlprFrame = Nothing
        Dim sync_frame As AlprFrame = Nothing

        Me._threadExitError = 0
        Me._bRunning = False

        TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Entering asynchronous ALPR loop!")

        Me._bRunning = InitAlprAsynchro()

        Dim synchro_mode As AlprConfigDoc.EnumSynchroMode = GetCfg.AlprSynchroMode
        If (synchro_mode = AlprConfigDoc.EnumSynchroMode.SYNCHRO_SIGNALED) And Me._bRunning Then
            ' In signaled-only mode motion detection stays off for the whole run. A failed
            ' initialisation has no run, and may have no process object.
            _alprProcess.ForceMotionDetectionOff = True
        End If
        _eventStartCheck.Set()

        While (Me._bRunning)
            ' Reset on each pass so only an error raised by this pass's handler ends the loop; the
            ' value that caused the exit stays set for GetThreadExitCode.
            Me._threadExitError = 0
            async_frame = Nothing
            sync_frame = Nothing

            ' A mode other than the three listed runs no handler, so the loop only sleeps on each
            ' pass until it is stopped.
            Select Case synchro_mode
                Case AlprConfigDoc.EnumSynchroMode.SYNCHRO_FREE_FLOW
                    ProcessPlatesAsynchro(async_frame)
                Case AlprConfigDoc.EnumSynchroMode.SYNCHRO_SIGNALED
                    ProcPlatesSynchro(sync_frame)
                Case AlprConfigDoc.EnumSynchroMode.SYNCHRO_BOTH
                    ProcessPlatesAsyncSync(async_frame, sync_frame)
            End Select

            If (Me._threadExitError <> 0) Then
                TraceLog.AddLog(VaxLogLevel.LOG_DEBUG, "Exception caught in VaxALPR loop: ")
                Exit While
            End If

            ' Report gathered plates from ALPR loop
            If (async_frame IsNot Nothing) Then
                If (async_frame.GetNumPlates > 0) Then
                    If Not Me.AddPlateResults(async_frame.GetPlates) Then
                        TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Exiting asynchronous ALPR loop because nobody is retrieving plates...")
                        Exit While
                    End If
                End If
            End If
            If (sync_frame IsNot Nothing) Then
                If (sync_frame.GetNumPlates > 0) Then
                    If Not Me.AddPlateResults(sync_frame.GetPlates) Then
                        TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Exiting synchronous ALPR loop because nobody is retrieving plates...")
                        Exit While
                    End If
                End If
            End If

            Thread.Sleep(1)
        End While

        TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Exiting asynchronous ALPR loop...")
        TraceLog.AddLog(VaxLogLevel.LOG_INFO, "Stopping OCR...")
        ' Reached on every exit path, including failed initialization, so OCR shutdown is
        ' attempted even when initialization did not complete.
        ShutdownOCRProc()
        Me._bExited = True

    End Sub

End Class
