Imports System.IO
Imports Pelrarix.Common.EnvironmentInfo
Imports Pelrarix.Core.Configuration
Imports TorneRo

''' <summary>
''' The program as the tests start it: its data folder (the user's application data, where the
''' framework keeps config.xml) in a temporary folder emptied at each run, naming the tests' own core
''' database on this machine.
''' </summary>
Friend Module Program
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "DalbeTra.Tests")

    Sub New()
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        Dim config As New ConfigFileProvider(New AppFolderInfo(New StartupContext("data=" & Path.Combine(Folder, "Pelrarix"))))
        config.SetValue("MainDBName", "dalbetra_tests")
        config.SetValue("PostgresDBHost", "127.0.0.1")
    End Sub

    ''' <summary>
    ''' The main window, loaded (container, database and plug-ins) and shown. It takes the test host's
    ''' first argument for a file to open, and says that it cannot.
    ''' </summary>
    Function Start() As MainForm
        Dim form As New MainForm()
        Using New Dialogs()
            form.Show()
        End Using
        Return form
    End Function

    ''' <summary>
    ''' A setup with every setting away from its default (camera ids of its own); its ALPR video is a
    ''' camera on this machine.
    ''' </summary>
    Function FullSetup() As ConfigDoc
        Dim config As New ConfigDoc() With {
            .InstanceID = 7, .MinGlobalConfidence = 60, .AlprMinCharConfidence = 50, .MinCharsHeight = 20, .MaxCharsHeight = 70,
            .BackgroundMode = 3, .MinNumberCharacters = 4, .MaxNumberCharacters = 9, .MaxSlopAngle = 30, .MultiPlateImageReport = 3,
            .CountryGrammarStrict = False, .DifferentPlatesDistance = 1, .OcrComplexity = 2, .FindPlateDepth = 3,
            .MaxNumOccurrences = 5, .MinNumOccurrences = 2, .RemoveFromDuplicateListTimeOut = 30, .MPRecognitionPeriod = 500,
            .OperatingMode = 2, .OcrCpuGreed = 50, .ImageRotation = 180, .EnableMotionDetection = True,
            .EnableImageContrastEnhancement = True, .EnableMultipleCountriesBalance = True, .EnableSlantCorrection = False,
            .EnableGPU = True, .OcrDebugMode = True}
        config.AlprCountries.AddRange({"Spain", "Uganda", "United States"})
        config.AlprStates.Add("Texas")
        Dim roi As New Roi() With {.RoiID = "4"}
        roi.Add(10, 20) : roi.Add(300, 20) : roi.Add(300, 200)
        config.RoiList.Add(roi)
        With config.AlprVideoSource
            .VideoSource = EnumSourceType.CAMERA_AXIS : .CameraIP = "127.0.0.1" : .CameraPortNumber = 8090 : .CameraUser = "user"
            .CameraPassword = "secret" : .VideoResolutionX = 800 : .VideoResolutionY = 600 : .VideoFPS = 12
            .VideoStreamProtocol = EnumStreamProtocol.STREAM_MJPEG : .VideoCodecChannel = 2 : .VideoDescription = "Gate"
            .CameraID = "cam" : .ConnectionURL = "url"
        End With
        With config.VideoSources(1)
            .VideoEnabled = True : .VideoSource = EnumSourceType.VIDEO_FILE : .VideoFileName = "/tmp/scene.mkv"
        End With
        With config.VideoAnalytics
            .EnableDangerousGoods = True : .EnableVehicleSpeedCalculation = True : .SpeedCorrectionValue = 1.25
            .SpeedCalibrationValues = Enumerable.Range(1, 30).Select(Function(i) i / 4).ToArray()
            .FilterByVehicleDirection = AnalyticsDoc.EncodeVehicleDirection(True, False, True)
        End With
        With config.ResultsPublish
            .EnableSaveResults = True : .ResultsDirectory = TempFile("results") : .VaxalprPortNumber = 17000
            .EnablePublishTcpIp = True : .TcpIpAddress = "127.0.0.1" : .TcpIpPortNumber = 9100
            .EnablehHttpXML = True : .CameraIdHttpXML = Guid.NewGuid().ToString("N") : .UrlHttpXML = "http://127.0.0.1:8081/plates/xml?k=1"
            .EnablehHttpJSON = True : .CameraIdHttpJSON = Guid.NewGuid().ToString("N") : .UrlHttpJSON = "http://127.0.0.1:8082/json"
        End With
        Return config
    End Function

    Function TempFile(name As String) As String
        Directory.CreateDirectory(Folder)
        Return Path.Combine(Folder, name)
    End Function
End Module
