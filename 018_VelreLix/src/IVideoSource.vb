Imports BeldeNix
Imports TorneRo

Public Interface IVideoSource

    ''' <summary>
    ''' Get stream settings
    ''' </summary>
    ReadOnly Property VideoData As VideoSourceData

    ''' <summary>
    ''' VideoSource counts only frames fetched through GetFrame, and resets the count on Close.
    ''' </summary>
    ReadOnly Property GetNumCurrentFrame As Long

    ReadOnly Property GetLastFrameElapsedTime As Long

    ReadOnly Property GetFPS As Integer

    ''' <summary>
    ''' VideoSource reports this in kilobytes of image data, and 0 before any frame.
    ''' </summary>
    ReadOnly Property GetLastFrameSize As Single

#Region "Functions"

    ''' <summary>
    ''' Is stream running?
    ''' </summary>
    ''' <returns></returns>
    Function IsRunning() As Boolean

    ''' <summary>
    ''' Start streaming a video and process frames
    ''' </summary>
    ''' <param name="video_Data"></param>
    Function Run(ByVal video_Data As VideoSourceData) As Boolean
    Sub Close()

    ''' <summary>
    ''' Get one frame
    ''' </summary>
    Function GetFrame() As VxImage

#End Region

End Interface
