Option Explicit On
Friend Class ResultsOutput

#Region "Constants"


#End Region

#Region "Private Members"
    Private _resTextFile As ResultsTextFile
    Private _resImages As ResultsImages
    Private _resRemote As ResultsRemote
    Private _rootDir As String
    Private _objCfg As AlprConfigDoc
#End Region

#Region "Public methods"

    Public Sub New()
        _resTextFile = Nothing
        _resImages = Nothing
        _resRemote = Nothing
        _rootDir = ""
        _objCfg = Nothing
    End Sub
    ''' <summary>
    ''' Initialize the results
    ''' </summary>
    ''' <param name="obj_cfg">Engine configuration</param>
    ''' <remarks></remarks>
    Public Sub Initialize(obj_cfg As AlprConfigDoc)
        Dim objCfg As AlprConfigParser
        objCfg = New AlprConfigParser()
        GlobalVars.AddLog(SyriRen.ZalvinorLogLevel.LOG_INFO, "Initializing output results manager...")
        _objCfg = obj_cfg
        ' The remote publisher exists only when network publishing is enabled. Otherwise
        ' SendResults does nothing.
        If (_objCfg.PublishToNetworkSocket = True) Then
            _resRemote = New ResultsRemote()
            If (_objCfg.PublishToNetworkSocket = True) Then
                _resRemote.InitializeSockets(_objCfg.PublishPortNumber, _objCfg.PublishComputerIpAddress, _objCfg.InstanceId)
            End If
        End If
        ' A failure resolving or creating the results root clears _rootDir and is rethrown
        ' carrying only the message. RunnerProcess.Initialize catches it.
        Try
            If (_objCfg.SavePlatesResults = True) Then
                ' A relative ResultsDirectoryPath is resolved against the current working
                ' directory.
                _rootDir = System.IO.Path.GetFullPath(_objCfg.ResultsDirectoryPath)
                If (System.IO.Directory.Exists(_rootDir) = False) Then
                    System.IO.Directory.CreateDirectory(_rootDir)
                End If
                _resTextFile = New ResultsTextFile()
                _resImages = New ResultsImages()
            End If
        Catch ex_io As Exception
            _rootDir = String.Empty
            Throw New Exception(ex_io.Message)
        End Try
        GlobalVars.AddLog(SyriRen.ZalvinorLogLevel.LOG_INFO, "OK")
    End Sub

    ''' <summary>
    ''' Save results from recognizer
    ''' </summary>
    ''' <param name="alpr_plate">The plate recognized from the video sequence for the current thread instance</param>
    ''' <remarks></remarks>
    Public Sub SaveResults(alpr_plate As SyriRen.AlprPlate)
        Try
            ' An empty _rootDir means saving was disabled or failed during Initialize, so nothing
            ' is written.
            If ((_objCfg.SavePlatesResults = True) And (_rootDir.Equals(String.Empty, StringComparison.InvariantCultureIgnoreCase) = False)) Then
                ' The text line is written before the images. An exception here skips the images
                ' and is only logged below.
                _resTextFile.SavePlateToHistory(_objCfg.InstanceId, GetResultsDirectory(alpr_plate), alpr_plate)
                _resImages.SaveImageToHistory(_objCfg.InstanceId, GetResultsDirectory(alpr_plate), alpr_plate)
            End If
        Catch ex As Exception
            GlobalVars.AddLog(SyriRen.ZalvinorLogLevel.LOG_ERROR, "Error saving results to file: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Send results to output location
    ''' </summary>
    ''' <param name="alpr_plate">The plate recognized from the video sequence for the current thread instance</param>
    ''' <remarks></remarks>
    Public Sub SendResults(alpr_plate As SyriRen.AlprPlate)
        ' This stays a no-op unless Initialize set up the remote publisher.
        If (Not _resRemote Is Nothing) Then
            _resRemote.SendPlate(alpr_plate)
        End If
    End Sub


#End Region

#Region "Private methods"


    ''' <summary>
    ''' Return the name of directory for the plate/image/thumbnail results
    ''' </summary>
    ''' <param name="alpr_plate">Current plate data</param>
    ''' <returns>The directory for the date requested, given by the daily array collection slot $(ROOT_RESULTS_PATH)/DDMMYYYY</returns>
    ''' <remarks>If today's directory does not exist, it is created automatically</remarks>
    Private Function GetResultsDirectory(alpr_plate As SyriRen.AlprPlate) As String

        Dim time_stamp As DateTime
        Dim str_dir As String

        'Get the current date, using the archive date time if available, or using the current date
        time_stamp = Now
        If Not alpr_plate Is Nothing Then
            time_stamp = New DateTime(alpr_plate.TimeStamp * 10000)
        End If

        ' The day folder is named DDMMYYYY from the plate time. Day 5 of month 3 gives "0503",
        ' followed by the four-digit year. The folder is created on first use.
        str_dir = System.IO.Path.Combine(_rootDir, String.Format("{0:00}{1:00}{2:0000}", time_stamp.Day, time_stamp.Month, time_stamp.Year))
        If System.IO.Directory.Exists(str_dir) = False Then
            System.IO.Directory.CreateDirectory(str_dir)
        End If
        Return str_dir

    End Function

#End Region

End Class
