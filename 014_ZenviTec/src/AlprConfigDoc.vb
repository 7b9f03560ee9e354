' Holds the settings of one plate-recognition engine instance, starting from built-in defaults
' that a text configuration file can override. The file holds "Tag : value" lines plus ROI,
' country, US state and user sections. Load(config_file) resets the lists and parameter tables,
' then runs four steps in a fixed order, each reading what the one before it wrote. ParseFile
' reads the file twice, first counting tags and then storing raw strings in _params and filling
' the lists; ExtractVariables converts those strings into typed fields; CheckVariableValues checks
' their ranges. Errors found while parsing or validating raise an exception with
' EnumCode.INVALID_PARAMETER, or a conversion error from the Extract helpers. Callers read the
' results through read-only properties and can map a plate rectangle to a 1-based ROI with
' GetRoiID.
Imports System.Text.RegularExpressions
Imports SyriRen
Imports System.Globalization
Imports System.IO
Imports System.Drawing

''' <summary>
''' Private fields are written only by the two Load methods and their helpers, but the list
''' properties hand out the live lists.
''' </summary>
Public Class AlprConfigDoc
    ''' <summary>
    ''' Exact number of comma-separated SpeedCalibrationValues that CheckVariableValues requires
    ''' when vehicle speed calculation is enabled.
    ''' </summary>
    Public Const NUM_PARAMS_SPEED_CALIBRATION As Integer = 30
    ''' <summary>
    ''' CheckVariableValues accepts TypeROI only from ROI_NONE (0) to ROI_ALL (3); ExtractVariables
    ''' keeps ROI_NONE unless the file defined a usable ROI.
    ''' </summary>
    Public Enum EnumTypeROI
        ROI_NONE = 0
        ROI_ALPR = 1
        ROI_MOTION = 2
        ROI_ALL = 3
    End Enum

    ''' <summary>
    ''' The file gives AlprSynchroMode as an integer, and CheckVariableValues accepts it only from
    ''' SYNCHRO_FREE_FLOW (0) to SYNCHRO_BOTH (2).
    ''' </summary>
    Public Enum EnumSynchroMode
        SYNCHRO_FREE_FLOW = 0
        SYNCHRO_SIGNALED = 1
        SYNCHRO_BOTH = 2
    End Enum


    ''' <summary>
    ''' Shared by every instance: the Load methods use it to resolve country names, and
    ''' GetSupportedCountries hands out this same object.
    ''' </summary>
    Private Shared _countries As Countries = New Countries()
    ''' <summary>
    ''' Path given to Load(config_file); stays empty when only the built-in defaults have been
    ''' loaded.
    ''' </summary>
    Private _alprConfigFile As String = ""
    ''' <summary>
    ''' Each section tag array holds the begin marker at index 0 and the end marker at index 1.
    ''' </summary>
    Private _roiTag() As String
    Private _countryTag() As String
    Private _usStateTag() As String
    Private _userTag() As String
    ''' <summary>
    ''' Raw string value per tag from the second pass of ParseFile; a key still holding Nothing
    ''' tells the Extract helpers to keep the field's current value.
    ''' </summary>
    Private _params As Hashtable = New Hashtable
    ''' <summary>
    ''' Occurrences of each known tag outside sections, counted in the first pass; a count of 0 for
    ''' a mandatory tag, or above 1 for any tag, makes ParseFile throw.
    ''' </summary>
    Private _paramsCounter As Hashtable = New Hashtable
    ''' <summary>
    ''' Tags that must appear exactly once in a loaded file.
    ''' </summary>
    Private _mandatoryTags() As String
    ''' <summary>
    ''' Every tag name ParseFile counts; InitializeInternal seeds _params and _paramsCounter from
    ''' this list.
    ''' </summary>
    Private _tagNames() As String
    'Parameters stored:
    Private _instanceId As Integer
    Private _instanceDescription As String
    Private _minGlobalConfidence As Integer
    Private _minCharacterConfidence As Integer
    ''' <summary>
    ''' The four bounds start as a 640 by 480 box at the origin, and CreateOSD replaces them with
    ''' the bounding box of all ROI polygons when the file defines any.
    ''' </summary>
    Private _nTop As Integer 'ROI Top
    Private _nLeft As Integer 'ROI Left
    Private _nHeight As Integer 'ROI Height
    Private _nWidth As Integer 'ROI Width
    ''' <summary>
    ''' Kept in milliseconds, although the file gives this value in seconds.
    ''' </summary>
    Private _duplicatedTimeOut As Integer
    Private _minimumPlateHeight As Integer
    Private _maximumPlateHeight As Integer
    Private _alprSynchroMode As EnumSynchroMode
    Private _multiPlateRecognitionPeriod As Integer
    Private _maxNumOccurrences As Integer
    Private _minNumOccurrences As Integer
    ''' <summary>
    ''' One polygon per BeginROI/EndROI block, in file order; GetRoiID numbers them from 1.
    ''' </summary>
    Private _roiList As List(Of PointsList) = New List(Of PointsList)
    Private _alprCountries As List(Of Country) = New List(Of Country)
    Private _alprStatesUSA As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Holds an EnumTypeROI value as an Integer; the TypeROI property converts it back.
    ''' </summary>
    Private _roiType As Integer 'EnumTypeROI
    Private _thresholdMotionDetection As Double
    Private _savePlatesResults As Boolean
    Private _resultsDirectoryPath As String
    Private _publishToNetworkSocket As Boolean
    Private _publishComputerIpAddress As String
    Private _publishPortNumber As Integer
    Private _singleVehicleMode As Boolean = False
    Private _basePortNumber As Integer = 7999
    Private _publishToHttp As Boolean = False
    Private _publishUrl As String 'The HTTP server to publish data (if set)
    Private _backgroundMode As Integer
    Private _minNumCharacters As Integer
    Private _maxNumCharacters As Integer
    Private _maxSlopAngle As Integer
    Private _enableReadDoubleLinePlate As Boolean
    Private _multiplateImageReport As Integer
    Private _countryGrammarStrict As Boolean = True
    Private _differentPlatesDistance As Integer
    Private _ocrComplexity As Integer
    Private _findPlateDepth As Integer
    Private _enableVehicleSpeedCalculation As Boolean
    ''' <summary>
    ''' Refilled from the file only while speed calculation is enabled, and must then hold exactly
    ''' NUM_PARAMS_SPEED_CALIBRATION values.
    ''' </summary>
    Private _speedCalibrationValues As List(Of Double) = New List(Of Double)
    Private _speedCorrectionValue As Double = 1.0
    Private _enableVehicleMMC As Boolean = False 'Enable/Disable vehicle MMC
    Private _mmcCode As String = "" 'MMC code to use in MMC web service
    Private _mmcURL As String = "" 'MMC web service URL
    Private _mmcBestImageZone As Integer = 2 'Image zone for best MMC results


    ''' <summary>
    ''' The tag arrays must be assigned before Load() runs, because InitializeInternal iterates
    ''' _tagNames to seed the parameter tables and a For Each over Nothing would throw.
    ''' </summary>
    Public Sub New()
        _roiTag = {"BeginROI", "EndROI"}
        _countryTag = {"BeginCountries", "EndCountries"}
        _usStateTag = {"BeginStatesUSA", "EndStatesUSA"}
        _userTag = {"BeginUserParameters", "EndUserParameters"}
        _mandatoryTags = {"InstanceId", "BasePortNumber"}
        _tagNames = {"InstanceId",
                    "InstanceDescription",
                    "AlprConfidence",
                    "AlprMinCharConfidence",
                    "RemoveFromDuplicateListTimeOut",
                    "MinimumHeight",
                    "MaximumHeight",
                    "MPRecognitionPeriod",
                    "AlprSynchroMode",
                    "MaxNumOccurrences",
                    "MinNumOccurrences",
                    "TypeROI",
                    "ThresholdMotionDetection",
                    "SavePlatesResults",
                    "ResultsDirectoryPath",
                    "PublishToNetworkSocket",
                    "PublishComputerIpAddress",
                    "PublishPortNumber",
                    "SingleVehicleMode",
                    "BasePortNumber",
                    "PublishToHttp",
                    "PublishURL",
                    "BackgroundMode",
                    "MinNumberCharacters",
                    "MaxNumberCharacters",
                    "MaxSlopAngle",
                    "EnableReadDoubleLinePlate",
                    "MultiPlateImageReport",
                    "CountryGrammarStrict",
                    "DifferentPlatesDistance",
                    "AnalyticsComplexity",
                    "EnableVehicleSpeedCalculation",
                    "SpeedCalibrationValues",
                    "SpeedCorrectionValue",
                    "EnableVehicleMMC",
                    "MMCCode",
                    "MMCURL",
                    "MMCBestImageZone"
                    }
        ' Applies the built-in defaults so a new instance is usable before any file is read;
        ' Load(config_file) later overlays file values on them.
        Load()
    End Sub

    ''' <summary>
    ''' Returns the shared catalogue itself, so every caller and every instance see the same object.
    ''' </summary>
    Public Shared Function GetSupportedCountries() As Countries
        Return _countries
    End Function


    ' Properties:
    Public ReadOnly Property [GetAlprConfigFile] As String
        Get
            Return _alprConfigFile
        End Get
    End Property

    Public ReadOnly Property InstanceId As Integer
        Get
            Return _instanceId
        End Get
    End Property

    Public ReadOnly Property InstanceDescription As String
        Get
            Return _instanceDescription
        End Get
    End Property

    ''' <summary>
    ''' Minimum global confidence from the AlprConfidence tag; a file load accepts it only from 0 to
    ''' 100.
    ''' </summary>
    Public ReadOnly Property [NumericUpDownMinConf] As Integer
        Get
            Return _minGlobalConfidence
        End Get
    End Property

    Public ReadOnly Property [AlprMinCharConfidence] As Integer
        Get
            Return _minCharacterConfidence
        End Get
    End Property

    Public ReadOnly Property [MaxNumOccurrences] As Integer
        Get
            Return _maxNumOccurrences
        End Get
    End Property

    Public ReadOnly Property [MinNumOccurrences] As Integer
        Get
            Return _minNumOccurrences
        End Get
    End Property

    Public ReadOnly Property [Ntop] As Integer
        Get
            Return _nTop
        End Get
    End Property

    Public ReadOnly Property [NLeft] As Integer
        Get
            Return _nLeft
        End Get
    End Property

    Public ReadOnly Property [NHeight] As Integer
        Get
            Return _nHeight
        End Get
    End Property

    Public ReadOnly Property [NWidth] As Integer
        Get
            Return _nWidth
        End Get
    End Property

    ''' <summary>
    ''' Returns milliseconds, while the matching tag in the file is given in seconds.
    ''' </summary>
    Public ReadOnly Property [RemoveFromDuplicateListTimeOut] As Integer
        Get
            Return _duplicatedTimeOut
        End Get
    End Property

    Public ReadOnly Property [MinimumHeight] As Integer
        Get
            Return _minimumPlateHeight
        End Get
    End Property

    Public ReadOnly Property [MaximumHeight] As Integer
        Get
            Return _maximumPlateHeight
        End Get
    End Property

    Public ReadOnly Property [AlprSynchroMode] As EnumSynchroMode
        Get
            Return _alprSynchroMode
        End Get
    End Property

    Public ReadOnly Property [MPRecognitionPeriod] As Integer
        Get
            Return _multiPlateRecognitionPeriod
        End Get
    End Property

    ''' <summary>
    ''' Returns the internal list, not a copy, so changes made by a caller alter what GetRoiID
    ''' tests.
    ''' </summary>
    Public ReadOnly Property [GetROICollection] As List(Of PointsList)
        Get
            Return _roiList
        End Get
    End Property

    Public ReadOnly Property [GetAlprCountries] As List(Of Country)
        Get
            Return _alprCountries
        End Get
    End Property

    Public ReadOnly Property [GetNumAlprCountries] As Integer
        Get
            Return _alprCountries.Count
        End Get
    End Property

    Public ReadOnly Property [GetAlprStatesUSA] As List(Of String)
        Get
            Return _alprStatesUSA
        End Get
    End Property

    Public ReadOnly Property [GetNumAlprStatesUSA] As Integer
        Get
            Return _alprStatesUSA.Count
        End Get
    End Property

    ''' <summary>
    ''' The stored Integer is converted to the enum here; it is range-checked only when a file is
    ''' loaded.
    ''' </summary>
    Public ReadOnly Property [TypeROI] As EnumTypeROI
        Get
            Return _roiType
        End Get
    End Property

    Public ReadOnly Property [ThresholdMotionDetection] As Double
        Get
            Return _thresholdMotionDetection
        End Get
    End Property

    Public ReadOnly Property [SavePlatesResults] As Boolean
        Get
            Return _savePlatesResults
        End Get
    End Property

    Public ReadOnly Property [ResultsDirectoryPath] As String
        Get
            Return _resultsDirectoryPath
        End Get
    End Property

    Public ReadOnly Property [PublishToNetworkSocket] As Boolean
        Get
            Return _publishToNetworkSocket
        End Get
    End Property

    Public ReadOnly Property [PublishComputerIpAddress] As String
        Get
            Return _publishComputerIpAddress
        End Get
    End Property

    Public ReadOnly Property [PublishPortNumber] As Integer
        Get
            Return _publishPortNumber
        End Get
    End Property

    Public ReadOnly Property [SingleVehicleMode] As Boolean
        Get
            Return _singleVehicleMode
        End Get
    End Property
    ''' <summary>
    ''' Mandatory in a loaded file and must then be a port from 1 to 65535.
    ''' </summary>
    Public ReadOnly Property [BasePortNumber] As Integer
        Get
            Return _basePortNumber
        End Get
    End Property

    Public ReadOnly Property [PublishToHttp] As Boolean
        Get
            Return _publishToHttp
        End Get
    End Property

    Public ReadOnly Property [PublishURL] As String
        Get
            Return _publishUrl
        End Get
    End Property

    Public ReadOnly Property [BackgroundMode] As Integer
        Get
            Return _backgroundMode
        End Get
    End Property

    Public ReadOnly Property [MinNumberCharacters] As Integer
        Get
            Return _minNumCharacters
        End Get
    End Property

    Public ReadOnly Property [MaxNumberCharacters] As Integer
        Get
            Return _maxNumCharacters
        End Get
    End Property

    Public ReadOnly Property [MaxSlopAngle] As Integer
        Get
            Return _maxSlopAngle
        End Get
    End Property

    Public ReadOnly Property [EnableReadDoubleLinePlate] As Boolean
        Get
            Return _enableReadDoubleLinePlate
        End Get
    End Property

    'Variables previously kept in engine
    Public ReadOnly Property [MultiPlateImageReport] As Integer
        Get
            Return _multiplateImageReport
        End Get
    End Property


    Public ReadOnly Property [CountryGrammarStrict] As Boolean
        Get
            Return _countryGrammarStrict
        End Get
    End Property

    Public ReadOnly Property [DifferentPlatesDistance] As Integer
        Get
            Return _differentPlatesDistance
        End Get
    End Property

    ''' <summary>
    ''' OcrComplexity and FindPlateDepth both come from the single AnalyticsComplexity tag, written
    ''' as "ocr" or "ocr,depth", and each is accepted from 1 to 3.
    ''' </summary>
    Public ReadOnly Property [OcrComplexity] As Integer
        Get
            Return _ocrComplexity
        End Get
    End Property

    Public ReadOnly Property [FindPlateDepth] As Integer
        Get
            Return _findPlateDepth
        End Get
    End Property

    Public ReadOnly Property EnableVehicleSpeedCalculation As Boolean
        Get
            Return _enableVehicleSpeedCalculation
        End Get
    End Property
    ''' <summary>
    ''' Live list; after a file load with speed calculation enabled it holds exactly 30 values.
    ''' </summary>
    Public ReadOnly Property SpeedCalibrationValues As List(Of Double)
        Get
            Return _speedCalibrationValues
        End Get
    End Property
    Public ReadOnly Property SpeedCorrectionValue As Double
        Get
            Return _speedCorrectionValue
        End Get
    End Property

    Public ReadOnly Property EnableVehicleMMC As Boolean
        Get
            Return _enableVehicleMMC
        End Get
    End Property
    Public ReadOnly Property MMCCode As String
        Get
            Return _mmcCode
        End Get
    End Property
    Public ReadOnly Property MMCURL As String
        Get
            Return _mmcURL
        End Get
    End Property
    ''' <summary>
    ''' A file load accepts 1 to 3; the parameterless Load sets it to 1.
    ''' </summary>
    Public ReadOnly Property MMCBestImageZone As Integer
        Get
            Return _mmcBestImageZone
        End Get
    End Property


    ' Public interface:

    ' Load alpr config file:
    Public Sub Load(config_file As String)
        'Overwrite the previous settings with the information of the new alpr config file
        _alprConfigFile = config_file
        ' Only the three lists and the two parameter tables are reset, not the scalar fields, so a
        ' tag absent from the file keeps whatever value the object already held (the defaults or
        ' an earlier file's values).
        InitializeInternal()
        'Extract the information of the config file:
        ParseFile()
        ' Reads the _params that ParseFile filled; tags still holding Nothing keep the current
        ' field values.
        ExtractVariables()
        ' Runs last so it checks the final combined values; when it throws, the fields already
        ' hold the new values.
        CheckVariableValues()
    End Sub

    ''' <summary>
    ''' Resets the lists and tables, then writes a default for each setting; the only country
    ''' selected by default is the catalogue entry named Spain.
    ''' </summary>
    Public Sub Load()
        InitializeInternal()
        'Instance Identification
        _instanceId = 1
        _instanceDescription = "ZalvinorALPR Instance"
        _minGlobalConfidence = 70
        _minCharacterConfidence = 50
        _nTop = 0
        _nLeft = 0
        _nHeight = 480
        _nWidth = 640

        'Alpr Configuration
        _duplicatedTimeOut = 60000
        _minimumPlateHeight = 14
        _maximumPlateHeight = 70
        _alprSynchroMode = EnumSynchroMode.SYNCHRO_BOTH
        _multiPlateRecognitionPeriod = 1000
        _maxNumOccurrences = 20
        _minNumOccurrences = 2

        'Alpr Countries
        _alprCountries.Add(_countries.GetCountry("Spain"))

        'Requirements on Motion Detection
        _roiType = EnumTypeROI.ROI_NONE
        _thresholdMotionDetection = 0.0

        'Results File Management:
        _savePlatesResults = False
        _resultsDirectoryPath = "c:\temp\vaxalpr"
        _publishComputerIpAddress = "127.0.0.1"
        _publishPortNumber = 7998
        _singleVehicleMode = False
        _basePortNumber = 7999
        _publishToHttp = False
        _publishUrl = "http://mytest.alpr/myesult.isp"


        'Additional Advanced Configuration
        _backgroundMode = 1
        _minNumCharacters = 5
        _maxNumCharacters = 8
        _maxSlopAngle = 35
        _enableReadDoubleLinePlate = True
        _multiplateImageReport = 2
        _countryGrammarStrict = False
        _differentPlatesDistance = 2
        _ocrComplexity = 2
        _findPlateDepth = 2
        _enableVehicleSpeedCalculation = False
        _speedCalibrationValues.Clear()
        _speedCorrectionValue = 1.0
        _enableVehicleMMC = False
        _mmcCode = ""
        _mmcURL = ""
        _mmcBestImageZone = 1
    End Sub

    ''' <summary>
    ''' The test point is the integer midpoint of elements 0 and 2 for X and of elements 1 and 3 for
    ''' Y, so {10, 20, 50, 40} gives (30, 30). ROIs are tested in list order and the first polygon
    ''' containing the point wins, so overlapping ROIs resolve to the lower ID. An empty ROI list
    ''' returns 0.
    ''' </summary>
    Public Function GetRoiID(rect_plate As Integer()) As Integer
        'The ID is the index in the ROI collection (index start by 1)
        'ID = 0 means not in ROI (or not running in ROI Mode)
        Dim roi_index As Integer

        For roi_index = 0 To _roiList.Count - 1
            If _roiList(roi_index).TestPointInside((rect_plate(0) + rect_plate(2)) \ 2, (rect_plate(1) + rect_plate(3)) \ 2) Then
                Return roi_index + 1
            End If
        Next
        Return 0
    End Function

    'Extra methods
    Public Shared Function StringToDouble(str_number As String) As Double
        '/** It handles automatically the decimal symbol '.' ',  **/
        '/**  but uses the local thousand seperator             **/
        Dim decimal_separator As Char
        Dim double_string As String = ""

        ' Only the first character of the culture's decimal separator is used.
        decimal_separator = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator(0)
        ' In a culture using "." the text "1,5" becomes "1.5", and in a culture using "," the text
        ' "1.5" becomes "1,5"; either way Double.Parse then reads 1.5 under the current culture.
        If decimal_separator = "."c Then
            double_string = str_number.Trim.Replace(","c, decimal_separator)
        Else
            double_string = str_number.Trim.Replace("."c, decimal_separator)
        End If
        ' Throws FormatException for text that still is not a number, including an empty string.
        Return Double.Parse(double_string)
    End Function

    ' Private members:
    '
    Private Function TestPortNumber(port_number As Integer) As Boolean
        ' Accepts 1 through 65535; zero and negative numbers fail.
        Return port_number > 0 And port_number < 65536
    End Function

    Private Function TestIPAddressFormat(ip_address As String) As Boolean
        Dim regExp As String
        Dim regex As Regex
        Dim str_out As Boolean

        regExp = "^([1-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])(\.([0-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])){3}$"
        regex = New Regex(regExp)
        str_out = regex.IsMatch(ip_address, 0)
        Return str_out
    End Function

    ''' <summary>
    ''' Accepts exactly three characters, each "0" or "1": "101" passes, while "102" and "10" fail.
    ''' </summary>
    Private Function TestCodeImagesType(code_type As String) As Boolean
        Dim strLen As Integer
        Dim index As Integer

        strLen = code_type.Length
        If strLen <> 3 Then
            Return False
        End If

        If Not IsNumeric(code_type) Then
            Return False
        End If

        For index = 0 To strLen - 1
            If code_type(index) <> "0"c And code_type(index) <> "1"c Then
                Return False
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' Pairs each checked tag name with whether its field is in range, and the first failing entry
    ''' met while enumerating raises INVALID_PARAMETER naming that tag. For example, InstanceId must
    ''' lie in 0..65535 and both confidences in 0..100, and MaximumHeight must exceed MinimumHeight,
    ''' so 14 and 14 fails.
    ''' </summary>
    Private Sub CheckVariableValues()
        Dim tags_parameter As Dictionary(Of String, Boolean) = New Dictionary(Of String, Boolean)

        tags_parameter.Add("InstanceId", (_instanceId > -1) And (_instanceId < 65536))
        tags_parameter.Add("AlprConfidence", (_minGlobalConfidence >= 0) And (_minGlobalConfidence <= 100))
        tags_parameter.Add("AlprMinCharConfidence", (_minCharacterConfidence >= 0) And (_minCharacterConfidence <= 100))
        ' Only the order of the two heights is checked, not their sign.
        tags_parameter.Add("MaximumHeight", _maximumPlateHeight > _minimumPlateHeight)
        tags_parameter.Add("AlprSynchroMode", (_alprSynchroMode >= EnumSynchroMode.SYNCHRO_FREE_FLOW) And (_alprSynchroMode <= EnumSynchroMode.SYNCHRO_BOTH))
        tags_parameter.Add("MPRecognitionPeriod", _multiPlateRecognitionPeriod >= 0)
        tags_parameter.Add("MinNumOccurrences", _minNumOccurrences > 0)
        ' Judged against the minimum: min 2 with max 20 passes, min 5 with max 3 fails.
        tags_parameter.Add("MaxNumOccurrences", _maxNumOccurrences >= _minNumOccurrences)
        tags_parameter.Add("TypeROI", _roiType >= EnumTypeROI.ROI_NONE And _roiType <= EnumTypeROI.ROI_ALL)
        tags_parameter.Add("ThresholdMotionDetection", _thresholdMotionDetection >= 0.0 And _thresholdMotionDetection <= 100.0)
        tags_parameter.Add("PublishComputerIpAddress", TestIPAddressFormat(_publishComputerIpAddress))
        tags_parameter.Add("PublishPortNumber", TestPortNumber(_publishPortNumber))
        tags_parameter.Add("BasePortNumber", TestPortNumber(_basePortNumber))
        tags_parameter.Add("BackgroundMode", _backgroundMode >= 1 And _backgroundMode <= 3)
        tags_parameter.Add("MinNumberCharacters", _minNumCharacters > 0)
        tags_parameter.Add("MaxNumberCharacters", _maxNumCharacters > 0)
        tags_parameter.Add("MaxSlopAngle", _maxSlopAngle >= 0)
        tags_parameter.Add("MultiPlateImageReport", _multiplateImageReport >= 1 And _multiplateImageReport <= 3)
        tags_parameter.Add("DifferentPlatesDistance", _differentPlatesDistance >= 0)
        ' Both values of AnalyticsComplexity share one entry, so either value outside 1..3 reports
        ' that tag.
        tags_parameter.Add("AnalyticsComplexity", (_ocrComplexity > 0 And _ocrComplexity < 4) And (_findPlateDepth > 0 And _findPlateDepth < 4))
        tags_parameter.Add("MMCBestImageZone", (_mmcBestImageZone > 0) And (_mmcBestImageZone < 4))

        ' The speed entries are added only when the feature is on, so an incomplete calibration
        ' list goes unchecked while speed calculation is disabled.
        If _enableVehicleSpeedCalculation Then
            tags_parameter.Add("SpeedCalibrationValues", _speedCalibrationValues.Count = NUM_PARAMS_SPEED_CALIBRATION)
            tags_parameter.Add("SpeedCorrectionValue", _speedCorrectionValue >= 0.0)
        End If

        For Each item As KeyValuePair(Of String, Boolean) In tags_parameter
            If Not item.Value Then
                Throw New ZalvinorAlprException(EnumCode.INVALID_PARAMETER, "Invalid parameter found <" & item.Key & "> Param: " & item.Value.ToString)
            End If
        Next


    End Sub
    ''' <summary>
    ''' Reads one "x, y" line inside a ROI block, allowing spaces around the comma. Anything but
    ''' exactly two tokens, or a negative coordinate, throws INVALID_PARAMETER, and a non-numeric
    ''' token makes CInt throw, so whenever the function returns it returns True.
    ''' </summary>
    Private Function ParseRoiLine(linestr As String, ByRef x As Integer, ByRef y As Integer) As Boolean
        Dim tokenArray() As String
        Dim bResult As Boolean = False

        tokenArray = Regex.Split(linestr, "\s*,\s*")
        If tokenArray.Length = 2 Then
            x = CInt(tokenArray(0))
            y = CInt(tokenArray(1))
            bResult = x > -1 And y > -1
        End If

        If Not bResult Then
            Throw New ZalvinorAlprException(EnumCode.INVALID_PARAMETER, "Invalid ROI coordinates")
        End If
        Return True
    End Function
    ''' <summary>
    ''' Splits on every colon together with its surrounding spaces, then rejoins the tokens after
    ''' the first with ":" so values holding colons survive: "ResultsDirectoryPath : c:\data" yields
    ''' tag "ResultsDirectoryPath" and value "c:\data". Spaces beside an inner colon are dropped by
    ''' the split. Returns False for a line without a colon and for a line whose tag part contains
    ''' "#".
    ''' </summary>
    Private Function parseFileLine(ByVal linestr As String, ByRef tagstr As String, ByRef valuestr As String) As Boolean
        'Init result variables:'
        Dim tokenArray() As String

        tagstr = ""
        valuestr = ""

        tokenArray = Regex.Split(linestr, "\s*:\s*")
        If tokenArray.Length < 2 Then
            'BAD FORMAT
            Return False
        Else
            If tokenArray.Length >= 2 Then
                tagstr = tokenArray(0)
                valuestr = tokenArray(1)
            End If
            If tokenArray.Length > 2 Then
                'HANDLE full path (i.e. a value containing a drive letter)
                For i = 2 To tokenArray.Length - 1
                    valuestr += ":" + tokenArray(i)
                Next
            End If
        End If

        'Check if it is true or is a commented line:
        Return Not tokenArray(0).Contains("#")


    End Function

    'Extract engine global variables for the gui
    Private Function ExtractString(value As Object, current As String) As String
        ' Nothing means the tag was not in the file, so the caller's current value is kept;
        ' otherwise CStr converts the stored text.
        If value Is Nothing Then
            Return current
        Else
            Return CStr(value)
        End If
    End Function
    Private Function ExtractInt(value As Object, current As Integer) As Integer
        ' CInt throws on non-numeric text and rounds fractional text to a whole number.
        If value Is Nothing Then
            Return current
        Else
            Return CInt(value)
        End If
    End Function
    Private Function ExtractBool(value As Object, current As Boolean) As Boolean
        ' CBool accepts text such as "True" or "False"; other text can make it throw.
        If value Is Nothing Then
            Return current
        Else
            Return CBool(value)
        End If
    End Function

    ''' <summary>
    ''' Converts each raw string in _params to its field, falling back to the current value when a
    ''' tag was absent; conversion failures throw from the Extract helpers. For the duplicate
    ''' time-out, a file value of 60 becomes 60000 ms, and when the tag is absent the current 60000
    ''' is divided to 60 and multiplied back unchanged. Must follow ParseFile and precede
    ''' CheckVariableValues.
    ''' </summary>
    Private Function ExtractVariables() As Boolean
        Dim number_string As String
        Dim tokenArray() As String

        'Instance Identification
        _instanceId = ExtractInt(_params("InstanceId"), _instanceId)
        _instanceDescription = ExtractString(_params("InstanceDescription"), _instanceDescription)
        _minGlobalConfidence = ExtractInt(_params("AlprConfidence"), _minGlobalConfidence)
        _minCharacterConfidence = ExtractInt(_params("AlprMinCharConfidence"), _minCharacterConfidence)

        'Temporal Filter
        _duplicatedTimeOut = 1000 * ExtractInt(_params("RemoveFromDuplicateListTimeOut"), CInt(_duplicatedTimeOut / 1000))

        'Plates Geometry
        _minimumPlateHeight = ExtractInt(_params("MinimumHeight"), _minimumPlateHeight)
        _maximumPlateHeight = ExtractInt(_params("MaximumHeight"), _maximumPlateHeight)

        'Camera Synchronization
        _alprSynchroMode = CType(ExtractInt(_params("AlprSynchroMode"), CInt(_alprSynchroMode)), EnumSynchroMode)
        _multiPlateRecognitionPeriod = ExtractInt(_params("MPRecognitionPeriod"), _multiPlateRecognitionPeriod)

        'Occurrences
        _maxNumOccurrences = ExtractInt(_params("MaxNumOccurrences"), _maxNumOccurrences)
        _minNumOccurrences = ExtractInt(_params("MinNumOccurrences"), _minNumOccurrences)

        'ROI information
        _roiType = EnumTypeROI.ROI_NONE
        ' TypeROI is honoured only when at least one ROI was read and its bounding box starts at x
        ' >= 0 and y >= 0. Otherwise the type stays ROI_NONE whatever the file says. CreateOSD must
        ' run after ParseFile has filled _roiList, and it also overwrites _nLeft, _nTop, _nWidth
        ' and _nHeight.
        If CreateOSD() Then
            ' The file value is only stored here; its 0..3 range is checked later.
            _roiType = ExtractInt(_params("TypeROI"), _roiType)
        End If

        'Requirements on motion detection
        number_string = ExtractString(_params("ThresholdMotionDetection"), _thresholdMotionDetection.ToString)
        ' When the tag is absent, the current value is formatted in the current culture and parsed
        ' back, so it round-trips; the file may use either decimal symbol.
        _thresholdMotionDetection = StringToDouble(number_string)

        'Results File Management
        _savePlatesResults = ExtractBool(_params("SavePlatesResults"), _savePlatesResults)
        _resultsDirectoryPath = ExtractString(_params("ResultsDirectoryPath"), _resultsDirectoryPath)
        _publishToNetworkSocket = ExtractBool(_params("PublishToNetworkSocket"), _publishToNetworkSocket)
        _publishComputerIpAddress = ExtractString(_params("PublishComputerIpAddress"), _publishComputerIpAddress)
        _publishPortNumber = ExtractInt(_params("PublishPortNumber"), _publishPortNumber)
        _singleVehicleMode = ExtractBool(_params("SingleVehicleMode"), _singleVehicleMode)
        _basePortNumber = ExtractInt(_params("BasePortNumber"), _basePortNumber)
        _publishToHttp = ExtractBool(_params("PublishToHttp"), _publishToHttp)
        _publishUrl = ExtractString(_params("PublishURL"), _publishUrl)


        'Available Advanced Controls:
        _backgroundMode = ExtractInt(_params("BackgroundMode"), _backgroundMode)
        _minNumCharacters = ExtractInt(_params("MinNumberCharacters"), _minNumCharacters)
        _maxNumCharacters = ExtractInt(_params("MaxNumberCharacters"), _maxNumCharacters)
        _maxSlopAngle = ExtractInt(_params("MaxSlopAngle"), _maxSlopAngle)
        _enableReadDoubleLinePlate = ExtractBool(_params("EnableReadDoubleLinePlate"), _enableReadDoubleLinePlate)
        _multiplateImageReport = ExtractInt(_params("MultiPlateImageReport"), _multiplateImageReport)
        _countryGrammarStrict = ExtractBool(_params("CountryGrammarStrict"), _countryGrammarStrict)
        _differentPlatesDistance = ExtractInt(_params("DifferentPlatesDistance"), _differentPlatesDistance)

        ' The fallback text is built from both current values, so an absent tag reparses them
        ' unchanged; "3" sets only the OCR complexity, while "3, 1" sets both values.
        number_string = ExtractString(_params("AnalyticsComplexity"),
                                            String.Format("{0},{1}", _ocrComplexity, _findPlateDepth))
        tokenArray = Regex.Split(number_string, "\s*,\s*")

        Select Case tokenArray.Length
            Case 1
                _ocrComplexity = ExtractInt(tokenArray(0), _ocrComplexity)
            Case 2
                _ocrComplexity = ExtractInt(tokenArray(0), _ocrComplexity)
                _findPlateDepth = ExtractInt(tokenArray(1), _findPlateDepth)
            Case Else
                ' More than two comma-separated values make the file invalid.
                Throw New ZalvinorAlprException(EnumCode.INVALID_PARAMETER, "Invalid parameter found <AnalyticsComplexity>")
        End Select

        '/*
        ' *   Enable/disable vehicle speed on multi plate processing
        ' */
        _enableVehicleSpeedCalculation = ExtractBool(_params("EnableVehicleSpeedCalculation"), _enableVehicleSpeedCalculation)
        ' The calibration and correction tags are read only when speed calculation is on;
        ' otherwise the existing list and correction value are left as they are.
        If _enableVehicleSpeedCalculation Then
            '/*
            ' *   Speed computation parameters
            ' */
            number_string = ExtractString(_params("SpeedCalibrationValues"), "")
            ' An absent tag yields an empty string, which splits into one empty token that
            ' StringToDouble cannot parse, so the tag is required while speed calculation is on.
            tokenArray = Regex.Split(number_string, "\s*,\s*")

            ' Cleared first so values from the defaults or an earlier file do not mix with the new
            ' ones; the count of 30 is enforced in CheckVariableValues.
            _speedCalibrationValues.Clear()
            For i As Integer = 0 To tokenArray.Length - 1
                _speedCalibrationValues.Add(StringToDouble(tokenArray(i)))
            Next

            number_string = ExtractString(_params("SpeedCorrectionValue"), _speedCorrectionValue.ToString)
            _speedCorrectionValue = StringToDouble(number_string)
        End If

        ' *   Enable/disable vehicle MMC on multi plate processing
        ' */
        _enableVehicleMMC = ExtractBool(_params("EnableVehicleMMC"), _enableVehicleMMC)

        ' *   MMC code to use in MMC web service */
        _mmcCode = ExtractString(_params("MMCCode"), _mmcCode)

        ' *   MMC web service URL */
        _mmcURL = ExtractString(_params("MMCURL"), _mmcURL)

        ' *   MMC images to be analized */
        _mmcBestImageZone = ExtractInt(_params("MMCBestImageZone"), _mmcBestImageZone)

        ExtractVariables = True
    End Function

    'Create the OSD
    Private Function CreateOSD() As Boolean
        ' Computes the bounding box of every point in every ROI into _nLeft, _nTop, _nWidth and
        ' _nHeight, with width and height counted inclusively: points (10,20), (110,20) and
        ' (60,80) give left 10, top 20, width 101 and height 61. With no ROI it returns False and
        ' leaves the four bounds untouched.
        Dim max_x, max_y As Integer

        If _roiList.Count > 0 Then
            ' Starting from the Integer extremes guarantees the first point replaces all four
            ' values.
            max_x = Integer.MinValue
            max_y = Integer.MinValue
            _nTop = Integer.MaxValue
            _nLeft = Integer.MaxValue
            For Each roi As PointsList In _roiList
                For Each point As Point In roi
                    If point.X < _nLeft Then
                        _nLeft = point.X
                    End If
                    If point.Y < _nTop Then
                        _nTop = point.Y
                    End If
                    If point.X > max_x Then
                        max_x = point.X
                    End If
                    If point.Y > max_y Then
                        max_y = point.Y
                    End If
                Next
            Next
            _nWidth = max_x - _nLeft + 1
            _nHeight = max_y - _nTop + 1

            ' A polygon touching the left or top image edge (column 0 or row 0) is accepted.
            Return _nLeft >= 0 And _nTop >= 0 And _nWidth > 0 And _nHeight > 0
        Else
            Return False
        End If
    End Function

    '
    ' Test if strLine is in or out a parsing section defined 
    ' by it's begin and end tags, based on Section + parsing results
    ' Return: bool resPar -> true in section but don't parse the tags
    '
    Private Function ParsingInsideSection(strLine As String, bPrevResultParsingInSection As Boolean) As Boolean
        ' Used by the first pass of ParseFile: a begin line for the ROI, country or user section
        ' turns the state on, any of those three end lines turns it off, and other lines keep the
        ' previous state. Matching is exact and case-sensitive. An end line returns False and so
        ' reaches parseFileLine, which rejects it for lacking a colon.
        Dim bNestedSection As Boolean

        'check begin (result NOT added to prev result, NESTED TAG!)
        bNestedSection = (strLine.Equals(_roiTag(0)) Or strLine.Equals(_countryTag(0)) Or strLine.Equals(_userTag(0)))

        'check END (result IS added to prev result, NESTED TAG END!)
        If strLine.Equals(_roiTag(1)) Or strLine.Equals(_countryTag(1)) Or strLine.Equals(_userTag(1)) Then
            Return False
        Else
            Return bNestedSection Or bPrevResultParsingInSection
        End If
    End Function

    ''' <summary>
    ''' The first pass only counts known tags outside sections, catching missing mandatory tags and
    ''' duplicates before any value is stored. The second pass, after rewinding, stores tag values
    ''' and fills the ROI, country and US state lists, matching section markers regardless of case.
    ''' After reading, the numbers of ROI begin and end markers must match, and each ROI needs at
    ''' least three points.
    ''' </summary>
    Private Sub ParseFile()
        Dim reader As StreamReader = Nothing
        Dim tag As String = ""
        Dim value As String = ""
        Dim insideRoiSection As Boolean = False
        Dim insideCountrySection As Boolean = False
        Dim insideUsStateSection As Boolean = False
        Dim insideUserSection As Boolean = False
        ' Index 0 counts BeginROI lines and index 1 counts EndROI lines; the ROI being filled is
        ' the last list entry, at numSections(0) - 1.
        Dim numSections(1) As Integer
        Dim line As String = Nothing
        Dim insideSection As Boolean

        ' Opened outside the Try, so a missing or unreadable file throws straight to the caller
        ' and leaves nothing to close.
        reader = New StreamReader(_alprConfigFile)
        Try

            ' Test for duplicated and missing keyword words  
            line = reader.ReadLine()
            insideSection = False
            Do While Not line Is Nothing
                insideSection = ParsingInsideSection(line, insideSection)
                If Not insideSection Then
                    If parseFileLine(line, tag, value) Then
                        ' Tag names are compared case-sensitively here.
                        If Array.IndexOf(_tagNames, tag) = -1 Then
                            'Unknown tag: ignored
                        Else
                            'Mark the number of occurreances of this variable: 
                            _paramsCounter(tag) = CInt(_paramsCounter(tag)) + 1
                        End If
                    End If
                End If
                line = reader.ReadLine()
            Loop

            'Check the tag occurrences:
            For Each item As DictionaryEntry In _paramsCounter
                ' InitializeInternal put every known tag into _paramsCounter with a count of 0, so
                ' tags absent from the file are visited here too.
                Select Case CInt(item.Value)
                    Case 1
                        'regular condition.
                    Case 0
                        'depends if mandatory.
                        If _mandatoryTags.Contains(item.Key.ToString) Then
                            Throw New ZalvinorAlprException(EnumCode.INVALID_PARAMETER, "Missing parameter found in configuration file: " & item.Key.ToString)
                        End If
                    Case Is > 1
                        Throw New ZalvinorAlprException(EnumCode.INVALID_PARAMETER, "Duplicated parameter found in configuration file: " & item.Key.ToString)
                End Select
            Next

            ' Rewinding the base stream alone is not enough: DiscardBufferedData drops text the
            ' reader already buffered, without which the second pass would continue from stale
            ' buffered lines.
            reader.BaseStream.Seek(0, SeekOrigin.Begin)
            reader.DiscardBufferedData()
            line = reader.ReadLine()
            Do While Not line Is Nothing
                ' Section flags change only after the current line is handled, and an end marker
                ' is detected on the newly read line before it is handled. Both marker lines
                ' therefore reach parseFileLine, which rejects them for lacking a colon.
                If insideRoiSection Then
                    Dim x2d = 0
                    Dim y2d = 0
                    ' ParseRoiLine throws on a bad line rather than returning False, so one
                    ' malformed coordinate aborts the whole load.
                    If ParseRoiLine(line, x2d, y2d) Then
                        _roiList(numSections(0) - 1).Add(New Point(x2d, y2d))
                    End If
                Else
                    If insideCountrySection Then
                        Dim country_name = Trim(line)
                        ' If GetCountry returns Nothing for a name, that line is skipped without
                        ' an error.
                        Dim country_instance As Country = _countries.GetCountry(country_name)
                        If Not country_instance Is Nothing Then
                            _alprCountries.Add(country_instance)
                        End If
                    Else
                        If insideUsStateSection Then
                            ' State lines are stored trimmed exactly as written, with no check
                            ' against a list of known states.
                            Dim country_name = Trim(line)
                            _alprStatesUSA.Add(country_name)
                        Else
                            ' Lines inside the user parameters block are passed over without being
                            ' stored.
                            If insideUserSection Then
                            Else
                                ' Unknown tags are stored here too but are never read; duplicates
                                ' of known tags were already rejected by the first pass.
                                If parseFileLine(line, tag, value) Then
                                    _params(tag) = value
                                End If
                            End If
                        End If
                    End If
                End If

                'Advance to next line:
                Dim linelower As String = line.ToLower()
                ' Each BeginROI line starts a new empty polygon, which the following coordinate
                ' lines fill.
                If linelower.Equals(_roiTag(0).ToLower()) Then
                    numSections(0) += 1
                    _roiList.Add(New PointsList())
                End If
                If linelower.Equals(_roiTag(1).ToLower()) Then
                    numSections(1) += 1
                End If
                insideRoiSection = insideRoiSection Or line.ToLower.Equals(_roiTag(0).ToLower())
                insideCountrySection = insideCountrySection Or line.ToLower.Equals(_countryTag(0).ToLower())
                insideUsStateSection = insideUsStateSection Or line.ToLower.Equals(_usStateTag(0).ToLower())
                insideUserSection = insideUserSection Or line.ToLower.Equals(_userTag(0).ToLower())
                line = reader.ReadLine()
                If line IsNot Nothing Then
                    If insideRoiSection Then
                        insideRoiSection = Not line.ToLower().Equals(_roiTag(1).ToLower())
                    End If
                    If insideCountrySection Then
                        insideCountrySection = Not line.ToLower().Equals(_countryTag(1).ToLower())
                    End If
                    If insideUsStateSection Then
                        insideUsStateSection = Not line.ToLower().Equals(_usStateTag(1).ToLower())
                    End If
                    If insideUserSection Then
                        ' The user section ends on any line that ends with the end tag, whereas
                        ' the other sections need the whole line to match.
                        insideUserSection = Not line.ToLower().EndsWith(_userTag(1).ToLower())
                    End If
                End If
            Loop

        Finally
            reader.Close()
        End Try

        ' Two BeginROI lines with one EndROI line give counts 2 and 1 and abort the load here,
        ' after the file is closed.
        If numSections(0) <> numSections(1) Then
            Throw New ZalvinorAlprException(EnumCode.INVALID_PARAMETER, "Error in configuration file: Incomplete ROI definition")
        End If
        For Each item As PointsList In _roiList
            ' Fewer than three points enclose no area for GetRoiID to test.
            If item.Count < 3 Then
                Throw New ZalvinorAlprException(EnumCode.INVALID_PARAMETER, "Error in configuration file: ROI shall contain at least 3 points")
            End If
        Next


    End Sub

    ''' <summary>
    ''' Gives every known tag a Nothing value and a zero count, so ExtractVariables and the
    ''' occurrence check can detect absent tags, and empties the three lists.
    ''' </summary>
    Private Sub InitializeInternal()
        'Initialize values:
        _params.Clear()
        For Each item In _tagNames
            _params.Add(item, Nothing)
        Next

        _paramsCounter.Clear()
        For Each item In _tagNames
            _paramsCounter(item) = 0
        Next

        _roiList.Clear()
        _alprCountries.Clear()
        _alprStatesUSA.Clear()
    End Sub
End Class
