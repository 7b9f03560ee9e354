' Runs a background thread that opens a video source described by a VideoDoc, keeps the most
' recent frame in LastFrame and the source's frame rate in FPS, and closes the source when the
' loop ends. initialize and the worker share _b_runnning and an AutoResetEvent: the worker signals
' once after its start attempt and clears the flag when that start throws. shutdown clears the
' flag and then waits for the thread to stop.
Imports System.Threading
Imports VelreLix
Imports BeldeNix

Public Class VideoLoop

  Private _thread As Thread = Nothing
  Private _ptr_video As VideoDoc = Nothing
  Private _b_runnning As Boolean = False

  Private _fps As Single = 0
  Private _eventCheckStatus As AutoResetEvent

  Private Shared _locker As New Object
  Private _lastFrame As VxImage = Nothing

  ''' <summary>
  ''' Blocks until the worker has tried to start the video subsystem. Returns False when that start
  ''' threw ZalvinorVideoException.
  ''' </summary>
  Public Function initialize(ByVal obj_video As VideoDoc) As Boolean
    ' Set before the thread starts, so the loop runs unless the worker clears the flag during
    ' start-up.
    _b_runnning = True
    _fps = 0
    _ptr_video = obj_video
    _eventCheckStatus = New AutoResetEvent(False)
    _thread = New Thread(AddressOf OnVideoLoop)
    _thread.Start()
    _eventCheckStatus.WaitOne()
    Return _b_runnning
  End Function

  Public Sub shutdown()
    If _b_runnning Then
      _b_runnning = False
      ' Each wait lasts up to 3 seconds; Interrupt wakes the worker out of Thread.Sleep, and its
      ' handler ends the loop before Abort is tried.
      If Not _thread.Join(3000) Then
        _thread.Interrupt()
        If Not _thread.Join(3000) Then
          _thread.Abort()
        End If
      End If
    End If
    If _eventCheckStatus IsNot Nothing Then
      _eventCheckStatus.Dispose()
      _eventCheckStatus = Nothing
    End If
    If _thread IsNot Nothing Then
      _thread = Nothing
    End If
  End Sub

  Public Property LastFrame() As VxImage
    Get
      Return _lastFrame
    End Get
    Set(ByVal value As VxImage)
      _lastFrame = value
    End Set
  End Property

  Public ReadOnly Property FPS() As Single
    Get
      Return _fps
    End Get
  End Property

  Private Sub OnVideoLoop()
    Dim vsys As New VideoManager()
    Dim idx As Integer = 0
    Dim video_data As TorneRo.VideoSourceData = VelreLix.VideoManager.CreateVideoDataObject(_ptr_video.VideoSource, _ptr_video.VideoFileName, _ptr_video.CameraID, _ptr_video.CameraIP, _ptr_video.VideoFPS, _ptr_video.VideoResolutionX, _ptr_video.VideoResolutionY, _ptr_video.CameraPortNumber, _ptr_video.CameraUser,
                                                                        _ptr_video.CameraPassword, _ptr_video.VideoStreamProtocol, _ptr_video.VideoCodecChannel, True)
    Try
      vsys.InitializeVideoSubSystem(video_data, True)
    Catch ex As ZalvinorVideoException
      _b_runnning = False
    End Try

    _eventCheckStatus.Set()
    ' Sleeps half a frame period. Example: 10 fps gives 1000 \ 10 \ 2 = 50 ms, and 30 fps gives 16
    ' ms. A VideoFPS below 1 (unset) is taken as 1, so the loop still sleeps between frames.
    idx = 1000 \ Math.Max(1, _ptr_video.VideoFPS) \ 2
    While _b_runnning
      Try
        ' When the video source is Nothing the null-conditional yields Nothing, so no frame is
        ' stored and the loop just sleeps.
        Dim img As VxImage = vsys.GetVideoSource?.GetFrame()
        If img IsNot Nothing Then
          LastFrame = img
          ' FPS is refreshed only when a frame arrives, and a missing source gives 0.
          Dim f As Integer? = vsys.GetVideoSource?.GetFPS
          If f.HasValue Then
            _fps = f.Value
          Else
            _fps = 0
          End If
        End If
        Thread.Sleep(idx)
      Catch ex As ThreadInterruptedException
        _b_runnning = False
      End Try
    End While

    ' Runs after the loop ends, including when start-up failed and the loop body never ran.
    vsys.ShutdownVideoSubSystem()

  End Sub

End Class
