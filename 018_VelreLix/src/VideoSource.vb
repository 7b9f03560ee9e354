' Wraps a video grabber behind the IVideoSource contract. Run loads the grabber carried by the
' given settings and starts playback, and Close disposes it. GetFrame pulls the grabber's latest
' frame into one reused VideoFrame buffer, records its size, timestamp and count, converts it to a
' VxImage by subtype, then clears the buffer. The open flag and the grabber reference together
' gate frame reads and FPS, so Run must succeed before frames or a nonzero FPS come back.
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing
Imports TorneRo
Imports BeldeNix

Imports NLog


Public Class VideoSource
    Implements IVideoSource

    Private Const FPS_CALCULATION_PERIOD As Single = 5000
    Protected Const TIME_CORRECTION_PERIOD As Long = 30 * 60 * 1000 ' 30min

    ''' <summary>
    ''' Seeded with the construction time in milliseconds, so elapsed time counts from creation
    ''' until the first frame arrives.
    ''' </summary>
    Private _timeStampLastFrame As Long = 0
    Private _nCurrentFrame As Long = 0

    Protected _deltaTimeCorrection As Long = 0
    Protected _lastTimeFrameCorrected As Long = 0

    Protected v_data As VideoSourceData = Nothing
    Protected v_isOpen As Boolean = False

    Protected _onNewFrameSize As Single = 0
    Protected _video_frame As VideoFrame = New VideoFrame

    Protected _stream As IVideoGrabber = Nothing

    Public Sub New()
        _timeStampLastFrame = GetTime()
    End Sub

    Public Sub New(ByVal video_data As VideoSourceData)
        Me.New()
        v_data = video_data
    End Sub

    Public Overridable Sub Close() Implements IVideoSource.Close
        v_isOpen = False
        _nCurrentFrame = 0

        ' The null-conditional call lets Close run before any Run, or twice in a row.
        _stream?.Dispose()
        _stream = Nothing
    End Sub

    ''' <summary>
    ''' Get from camera one frame
    ''' </summary>
    ''' <returns></returns>
    Public Overridable Function GetFrame() As VxImage Implements IVideoSource.GetFrame
        Try
            If CheckFrameCorrect() Then
                ' MJPEG frames use the default image type, Y800 becomes 8-bit gray, and every
                ' other subtype is treated as RGB.
                Select Case _video_frame.Subtype
                    Case VideoFormatGuid.MJPEG
                        Return VxImage.vxCreateFromVideoFrame(_video_frame, 100)
                    Case VideoFormatGuid.Y800
                        Return VxImage.vxCreateFromVideoFrame(_video_frame, 100, VxImage.ImageType.VX_GRAY8)
                    Case Else
                        Return VxImage.vxCreateFromVideoFrame(_video_frame, 100, VxImage.ImageType.VX_RGB)
                End Select
            End If
        Catch ex As Exception
            'Case: Stream object is deleted already and it was interrupted while processing.
        Finally
            ' Runs on every path, including when no frame was fetched, so the shared buffer is
            ' emptied while its subtype is kept for the next read.
            _video_frame.SetInfo(Nothing, 0, 0, 0, False, 0, _video_frame.Subtype, False) 'FREZING
        End Try
        Return Nothing
    End Function


    Protected Function CheckFrameCorrect() As Boolean
        If v_isOpen And _stream IsNot Nothing Then
            ' RecordTiming reads the buffer this call fills; a False result leaves the counters
            ' and sizes untouched.
            If _stream.GetLastFrame(_video_frame) Then
                RecordTiming(_video_frame.Timestamp)
                Return True
            End If
        End If
        Return False 'signal that it is dead, while we are still trying to show it
    End Function

    Public ReadOnly Property GetNumCurrentFrame As Long Implements IVideoSource.GetNumCurrentFrame
        Get
            Return _nCurrentFrame
        End Get
    End Property

    Public ReadOnly Property GetLastFrameElapsedTime As Long Implements IVideoSource.GetLastFrameElapsedTime
        Get
            Return GetTime() - _timeStampLastFrame
        End Get
    End Property

    Public ReadOnly Property GetLastFrameSize As Single Implements IVideoSource.GetLastFrameSize
        Get
            Return _onNewFrameSize
        End Get
    End Property

    Public ReadOnly Property GetFPS As Integer Implements IVideoSource.GetFPS
        Get
            If v_isOpen And _stream IsNot Nothing Then
                Return _stream.Fps
            End If
            Return 0
        End Get
    End Property

    Protected Sub RecordTiming(ByVal time_stamp As Long)
        v_data.ResolutionWidth = _video_frame.Width
        v_data.ResolutionHeight = _video_frame.Height
        ' Size in kilobytes; a 51200-byte image gives 50.0.
        _onNewFrameSize = _video_frame.Image.Length / 1024.0F

        _timeStampLastFrame = time_stamp
        _nCurrentFrame += 1
    End Sub

    Public ReadOnly Property VideoData As VideoSourceData Implements IVideoSource.VideoData
        Get
            Return v_data
        End Get
    End Property

    Private Function GetTime() As Long
        ' Ticks are 100 ns, so integer division by TicksPerMillisecond yields whole milliseconds.
        Return DateTime.Now.Ticks \ TimeSpan.TicksPerMillisecond
    End Function

    Public Function IsRunning() As Boolean Implements IVideoSource.IsRunning
        Return v_isOpen
    End Function

    ''' <summary>
    ''' Start streaming a video and process frames
    ''' </summary>
    ''' <param name="video_Data"></param>
    Public Overridable Function Run(ByVal video_Data As VideoSourceData) As Boolean Implements IVideoSource.Run
        ' A restart closes and disposes the previous grabber before the new one replaces it.
        If Me.IsRunning Or _stream IsNot Nothing Then Close()
        v_isOpen = False

        _stream = video_Data.VideoGrabber
        ' A Nothing grabber makes this expression Nothing, which If treats as False, so the source
        ' stays closed and Run returns False.
        If _stream?.Load(video_Data) Then
            _stream.Play()
            v_isOpen = True
        End If

        Return v_isOpen
    End Function

End Class
