' Holds the settings of one plate-recognition instance, filled either with built-in defaults or
' from a line-based text file of "Tag: value" entries and Begin/End sections. The constructor
' calls Load() for defaults. Load(config_file, error) then overlays the file by running ParseFile,
' ExtractVariables and CheckVariableValues in that order, and stops at the first one that fails.
' ParseFile reads the file twice: the first pass counts the known tags to reject duplicates and
' missing mandatory ones, and the second pass stores raw values in _params and collects ROI
' points, countries and US states. ExtractVariables turns the raw strings into typed fields, and
' CheckVariableValues checks their ranges before read-only properties expose them.
Imports System.Text.RegularExpressions
Imports System.IO
Imports SyriRen

Public Class AlprConfigDoc
    ''' <summary>
    ''' Values run from 0 to 2, and CheckVariableValues accepts exactly this range for
    ''' AlprSynchroMode.
    ''' </summary>
    Public Enum EnumSynchroMode
        ''' <summary>
        ''' Recognize plates asynchronously to the signal
        ''' </summary>
        ''' <remarks></remarks>
        SYNCHRO_FREE_FLOW = 0
        ''' <summary>
        ''' Recognize plates synchronously to the signal
        ''' </summary>
        ''' <remarks></remarks>
        SYNCHRO_SIGNALED = 1
        ''' <summary>
        ''' Recognizes plates both synchronously and asynchronously of the signal
        ''' </summary>
        ''' <remarks></remarks>
        SYNCHRO_BOTH = 2
    End Enum
    ''' <summary>
    ''' Defines the MMC constraint to search for vehicles.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumTypeMMC
        ''' <summary>
        ''' No filtering by MMC
        ''' </summary>
        ''' <remarks></remarks>
        MMC_DISABLED = 0
        ''' <summary>
        ''' Filtering by detection of vehicles with frontal plate.
        ''' </summary>
        ''' <remarks></remarks>
        MMC_FRONTAL = 1
        ''' <summary>
        ''' Filtering by detection of vehicles with rear plate.
        ''' </summary>
        ''' <remarks></remarks>
        MMC_REAR = 2
        ''' <summary>
        ''' Filtering by automatic detection of vehicles with frontal or rear plate.
        ''' </summary>
        ''' <remarks></remarks>
        MMC_AUTOMATIC = 3
    End Enum

    ''' <summary>
    ''' Stored as 1 or 2, and the RoiKind check rejects any other integer read from the file.
    ''' </summary>
    Public Enum EnumRoiKind
        ROI_INCLUSION = 1
        ROI_EXCLUSION = 2
    End Enum

    ' definicions de constants, codis, etc.
    Public Const NUM_PARAMS_SPEED_CALIBRATION As Int32 = 30
    ''' <summary>
    ''' One catalogue is shared by every instance; default setup and the Countries section both
    ''' resolve country names through it.
    ''' </summary>
    Private Shared _countries As New Countries()

    ''' <summary>
    ''' Set by Load before the existence check; ParseFile opens this path for both of its passes.
    ''' </summary>
    Private _alprConfigFile As String = ""
    ''' <summary>
    ''' Maps tag name to raw value text. InitializeInternal seeds every name in _tagNames with
    ''' Nothing, which the Extract helpers read as "keep the current value". The second pass may
    ''' also add tags outside _tagNames, such as EnableReadingPlateRegion or OcrDebugMode.
    ''' </summary>
    Private _params As New Hashtable()
    ''' <summary>
    ''' Counts, per known tag, how often the first pass saw it outside a section; 1 is valid, 0 is
    ''' allowed only for optional tags, and more than 1 is rejected.
    ''' </summary>
    Private _paramsCounter As New Hashtable()
    ''' <summary>
    ''' Holds the message of the last failure; Load copies it into its ByRef argument only when it
    ''' returns False.
    ''' </summary>
    Private _error_code As String

    ' Declaracio de atributs
    Private _instanceId As Int32
    Private _instanceDescription As String
    Private _minGlobalConfidence As Int32 ' confiança que exigeix lidentificació
    Private _minCharacterConfidence As Int32
    Private _nTop As Int32
    ''' <summary>
    ''' With _nLeft, _nHeight and _nWidth this forms a bounding rectangle. Load() sets it to 0,0 and
    ''' 480 by 640, and CreateOSD replaces it with the box around all ROI points when ROIs are
    ''' loaded.
    ''' </summary>
    Private _nLeft As Int32
    Private _nHeight As Int32
    Private _nWidth As Int32
    Private _duplicatedTimeOut As Int32 ' no accepta 2 plagues repetides si treunen menys de n segons 
    Private _minimumPlateHeight As Int32
    Private _maximumPlateHeight As Int32
    Private _alprSynchroMode As EnumSynchroMode
    Private _multiPlateRecognitionPeriod As Int32
    Private _maxNumOccurrences As Int32
    Private _minNumOccurrences As Int32

    ''' <summary>
    ''' One PointsList per BeginROI/EndROI section, each tagged with the Id parsed from its begin
    ''' line; ParseFile requires at least 3 points per list.
    ''' </summary>
    Private _roiList As New List(Of PointsList)
    Private _roiKind As EnumRoiKind

    ''' <summary>
    ''' Load() puts the default country here, but InitializeInternal empties the list. After a file
    ''' load it therefore holds only the names from the Countries section that the catalogue
    ''' recognises.
    ''' </summary>
    Private _alprCountries As List(Of Country) = New List(Of Country)()
    ' Aqui podem afegir altres paisos i mirem que amb cada cp que marquem apareguin al txt desa

    Private _alprStatesUSA As List(Of String) = New List(Of String)()

    Private _savePlatesResults As Boolean
    Private _resultsDirectoryPath As String

    Private _publishToNetworkSocket As Boolean
    Private _publishComputerIpAddress As String
    Private _publishPortNumber As Int32

    ''' <summary>
    ''' Mandatory in the file and valid only from 1 to 65535; the default is 7999.
    ''' </summary>
    Private _basePortNumber As Int32 = 7999
    Private _backgroundMode As Int32

    Private _minNumCharacters As Int32
    Private _maxNumCharacters As Int32
    Private _maxSlopAngle As Int32

    Private _multiplateImageReport As Int32
    ''' <summary>
    ''' The constructor's call to Load() sets this to False, so False is the effective default, not
    ''' this initializer.
    ''' </summary>
    Private _countryGrammarStrict As Boolean = True
    Private _differentPlatesDistance As Int32

    Private _ocrComplexity As Int32
    Private _findPlateDepth As Int32

    Private _imageRotation As Int32
    Private _enableMotionDetection As Boolean
    Private _enableImageContrastEnhancement As Boolean
    Private _enableMultipleCountriesBalance As Boolean
    Private _enableSlantCorrection As Boolean

    Private _enableVehicleSpeedCalculation As Boolean
    ''' <summary>
    ''' When speed calculation is enabled, this list must end up holding exactly
    ''' NUM_PARAMS_SPEED_CALIBRATION (30) values or validation fails.
    ''' </summary>
    Private _speedCalibrationValues As New List(Of Double)()
    Private _speedCorrectionValue As Double = 1.0

    Private _analyticMMC As EnumTypeMMC = AlprConfigDoc.EnumTypeMMC.MMC_DISABLED

    Private _enableReadingPlateRegion As Boolean = False
    Private _enabledADR As Boolean = False
    Private _enableGPU As Boolean = False
    Private _ocrDebugMode As Boolean = False

    ' Filters
    Private _filterVehiclesDirectionMovingAway As Boolean
    Private _filterVehiclesDirectionMovingApproaching As Boolean
    Private _filterVehiclesDirectionUnknown As Boolean

    ''' <summary>
    ''' Validation accepts 1 to 100.
    ''' </summary>
    Private _ocrCpuGreed As Int32 = 80

    ' Identificadors de tags
    Dim _roiTag As String() = New String() {"BeginROI", "EndROI"}
    ''' <summary>
    ''' Each tag pair holds the begin marker at index 0 and the end marker at index 1.
    ''' </summary>
    Dim _countryTag As String() = New String() {"BeginCountries", "EndCountries"}
    Dim _usStateTag As String() = New String() {"BeginStatesUSA", "EndStatesUSA"}
    Dim _userTag As String() = New String() {"BeginUserParameters", "EndUserParameters"}
    ''' <summary>
    ''' Only these tags make the first pass fail when they never appear; other tags may be absent
    ''' and keep their current values.
    ''' </summary>
    Dim _mandatoryTags As String() = New String() {"InstanceId", "BasePortNumber"}
    ''' <summary>
    ''' These are the tags counted for duplicates and pre-seeded in _params. Tags read by
    ''' ExtractVariables but not listed here are neither counted nor seeded, so when one repeats the
    ''' later value silently wins.
    ''' </summary>
    Dim _tagNames As String() = New String() {"InstanceId", _
                                              "InstanceDescription", _
                                              "AlprConfidence", _
                                              "AlprMinCharConfidence", _
                                              "RemoveFromDuplicateListTimeOut", _
                                              "MinimumHeight", _
                                              "MaximumHeight", _
                                              "MPRecognitionPeriod", _
                                              "AlprSynchroMode", _
                                              "MaxNumOccurrences", _
                                              "MinNumOccurrences", _
                                              "ImageRotation", _
                                              "EnableImageContrastEnhancement", _
                                              "SavePlatesResults", _
                                              "ResultsDirectoryPath", _
                                              "PublishToNetworkSocket", _
                                              "PublishComputerIpAddress", _
                                              "PublishPortNumber", _
                                              "EnableMultipleCountriesBalance", _
                                              "BasePortNumber", _
                                              "BackgroundMode", _
                                              "MinNumberCharacters", _
                                              "MaxNumberCharacters", _
                                              "MaxSlopAngle", _
                                              "EnableMotionDetection", _
                                              "MultiPlateImageReport", _
                                              "CountryGrammarStrict", _
                                              "DifferentPlatesDistance", _
                                              "AnalyticsComplexity", _
                                              "EnableVehicleSpeedCalculation", _
                                              "SpeedCalibrationValues", _
                                              "SpeedCorrectionValue", _
                                              "EnableVehicleMMC", _
                                              "EnableSlantCorrection", _
                                              "EnableADR", _
                                              "EnableGPU", _
                                              "RoiKind", _
                                              "FilterVehiclesDirectionMovingAway", _
                                              "FilterVehiclesDirectionMovingApproaching", _
                                              "FilterVehiclesDirectionUnknown", _
                                              "OcrCpuGreed"}

    Public Shared Function GetSupportedCountries() As Countries
        Return _countries
    End Function

    ''' <summary>
    ''' Fills defaults, so a later Load(config_file, ...) only overrides the tags the file contains.
    ''' </summary>
    Public Sub New()
        Load()
    End Sub

#Region "Accessors"
    ' Property que retornarà el fitxer de configuració de ALPR
    Public ReadOnly Property GetAlprConfigFile As String
        Get
            Return _alprConfigFile
        End Get
    End Property
    Public ReadOnly Property InstanceId As Int32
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
    ''' Returns the global confidence threshold, which a file load validates to 0..100.
    ''' </summary>
    Public ReadOnly Property NumericUpDownMinConf As Int32
        Get
            Return _minGlobalConfidence
        End Get
    End Property
    Public ReadOnly Property AlprMinCharConfidence As Int32
        Get
            Return _minCharacterConfidence
        End Get
    End Property
    Public ReadOnly Property MaxNumOccurrences As Int32
        Get
            Return _maxNumOccurrences
        End Get
    End Property
    ' acumular reconeiximents de la mateixa placa
    Public ReadOnly Property MinNumOccurrences As Int32 ' mínim
        Get
            Return _minNumOccurrences
        End Get
    End Property
    Public ReadOnly Property Ntop As Int32
        Get
            Return _nTop
        End Get
    End Property
    Public ReadOnly Property NLeft As Int32
        Get
            Return _nLeft
        End Get
    End Property
    Public ReadOnly Property NHeight As Int32
        Get
            Return _nHeight
        End Get
    End Property
    Public ReadOnly Property NWidth As Int32
        Get
            Return _nWidth
        End Get
    End Property
    Public ReadOnly Property RemoveFromDuplicateListTimeOut As Int32
        Get
            Return _duplicatedTimeOut
        End Get
    End Property
    Public ReadOnly Property MinimumHeight As Int32
        Get
            Return _minimumPlateHeight
        End Get
    End Property
    Public ReadOnly Property MaximumHeight As Int32
        Get
            Return _maximumPlateHeight
        End Get
    End Property
    Public ReadOnly Property AlprSynchroMode As EnumSynchroMode
        Get
            Return _alprSynchroMode
        End Get
    End Property
    ' MPRecognitionPeriod en ms es el periode de reconeixement de matricules diferents
    Public ReadOnly Property MPRecognitionPeriod As Int32
        Get
            Return _multiPlateRecognitionPeriod
        End Get
    End Property
    ''' <summary>
    ''' Returns the internal list itself, so callers that change it change this instance's ROIs.
    ''' </summary>
    Public ReadOnly Property GetROICollection As List(Of PointsList)
        Get
            Return _roiList
        End Get
    End Property
    Public ReadOnly Property GetAlprCountries As List(Of Country)
        Get
            Return _alprCountries
        End Get
    End Property
    Public ReadOnly Property GetNumAlprCountries As Integer
        Get
            Return _alprCountries.Count
        End Get
    End Property
    Public ReadOnly Property GetAlprStatesUSA As List(Of String)
        Get
            Return _alprStatesUSA
        End Get
    End Property
    Public ReadOnly Property GetNumAlprStatesUSA As Integer
        Get
            Return _alprStatesUSA.Count
        End Get
    End Property
    Public ReadOnly Property ImageRotation As Int32
        Get
            Return _imageRotation
        End Get
    End Property
    Public ReadOnly Property EnableMotionDetection As Boolean
        Get
            Return _enableMotionDetection
        End Get
    End Property



    ' add atribut (propietat de configuracio de la instància d'ALPR)
    Public ReadOnly Property SavePlatesResults As Boolean
        Get
            Return _savePlatesResults
        End Get
    End Property
    Public ReadOnly Property ResultsDirectoryPath As String
        Get
            Return _resultsDirectoryPath
        End Get
    End Property
    Public ReadOnly Property PublishToNetworkSocket As Boolean
        Get
            Return _publishToNetworkSocket
        End Get
    End Property
    Public ReadOnly Property PublishComputerIpAddress As String
        Get
            Return _publishComputerIpAddress
        End Get
    End Property
    Public ReadOnly Property PublishPortNumber As Int32
        Get
            Return _publishPortNumber
        End Get
    End Property
    Public ReadOnly Property EnableImageContrastEnhancement As Boolean
        Get
            Return _enableImageContrastEnhancement
        End Get
    End Property
    Public ReadOnly Property BasePortNumber As Int32
        Get
            Return _basePortNumber
        End Get
    End Property
    Friend ReadOnly Property GetROIKind As EnumRoiKind
        Get
            Return _roiKind
        End Get
    End Property
    Public ReadOnly Property BackgroundMode As Int32
        Get
            Return _backgroundMode
        End Get
    End Property
    Public ReadOnly Property MinNumberCharacters As Int32
        Get
            Return _minNumCharacters
        End Get
    End Property
    Public ReadOnly Property MaxNumberCharacters As Int32
        Get
            Return _maxNumCharacters
        End Get
    End Property
    Public ReadOnly Property MaxSlopAngle As Int32
        Get
            Return _maxSlopAngle
        End Get
    End Property
    Public ReadOnly Property EnableMultipleCountriesBalance As Boolean
        Get
            Return _enableMultipleCountriesBalance
        End Get
    End Property
    Public ReadOnly Property EnableReadingPlateRegion As Boolean
        Get
            Return _enableReadingPlateRegion
        End Get
    End Property
    Public ReadOnly Property EnabledADR As Boolean
        Get
            Return _enabledADR
        End Get
    End Property
    Public ReadOnly Property EnableGPU As Boolean
        Get
            Return _enableGPU
        End Get
    End Property
    Public ReadOnly Property OcrDebugMode As Boolean
        Get
            Return _ocrDebugMode
        End Get
    End Property
    Public ReadOnly Property MultiPlateImageReport As Int32
        Get
            Return _multiplateImageReport
        End Get
    End Property
    Public ReadOnly Property CountryGrammarStrict As Boolean
        Get
            Return _countryGrammarStrict
        End Get
    End Property
    Public ReadOnly Property EnableSlantCorrection As Boolean
        Get
            Return _enableSlantCorrection
        End Get
    End Property
    Public ReadOnly Property DifferentPlatesDistance As Int32
        Get
            Return _differentPlatesDistance
        End Get
    End Property
    ''' <summary>
    ''' This value and FindPlateDepth both come from the single AnalyticsComplexity tag, written as
    ''' "complexity[,depth]".
    ''' </summary>
    Public ReadOnly Property OcrComplexity As Int32
        Get
            Return _ocrComplexity
        End Get
    End Property
    Public ReadOnly Property FindPlateDepth As Int32
        Get
            Return _findPlateDepth
        End Get
    End Property
    Public ReadOnly Property OcrCpuGreed As Int32
        Get
            Return _ocrCpuGreed
        End Get
    End Property
    Public ReadOnly Property EnableVehicleSpeedCalculation As Boolean
        Get
            Return _enableVehicleSpeedCalculation
        End Get
    End Property
    ''' <summary>
    ''' Returns the internal list itself; it holds values only when speed calculation was enabled in
    ''' the loaded file.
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
    Public ReadOnly Property AnalyticMMC As EnumTypeMMC
        Get
            Return _analyticMMC
        End Get
    End Property
    Public ReadOnly Property FilterVehiclesDirectionMovingAway As Boolean
        Get
            Return _filterVehiclesDirectionMovingAway
        End Get
    End Property
    Public ReadOnly Property FilterVehiclesDirectionMovingApproaching As Boolean
        Get
            Return _filterVehiclesDirectionMovingApproaching
        End Get
    End Property
    Public ReadOnly Property FilterVehiclesDirectionUnknown As Boolean
        Get
            Return _filterVehiclesDirectionUnknown
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Fields assigned before a failing step keep their new values, so after False this object may
    ''' mix file and default settings. If the file is missing, nothing is reset and
    ''' error_description gets the message.
    ''' </summary>
    Public Function Load(config_file As String, ByRef error_description As String) As Boolean
        _error_code = ""
        _alprConfigFile = config_file

        If Not File.Exists(config_file) Then
            _error_code = "Configuration file does Not exists: " + config_file
        Else
            ' Clears the raw tables and the ROI, country and state lists; the typed fields keep
            ' their current values and act as defaults for absent tags.
            InitializeInternal()

            ' AndAlso preserves the order: extraction needs the tables ParseFile fills, and
            ' validation needs the typed fields ExtractVariables sets.
            If ParseFile() AndAlso ExtractVariables() AndAlso CheckVariableValues() Then
                Return True
            End If
        End If

        error_description = _error_code
        Return False
    End Function
    ''' <summary>
    ''' InitializeInternal runs first so that the country list ends with just the default entry,
    ''' even when Load() is called again.
    ''' </summary>
    Public Sub Load()
        InitializeInternal()
        ' posem dades per defecte
        _instanceId = 1
        _instanceDescription = "VaxALPR Instance"
        _minGlobalConfidence = 70
        _minCharacterConfidence = 50
        _nTop = 0
        _nLeft = 0
        _nHeight = 480
        _nWidth = 640

        _duplicatedTimeOut = 60

        _minimumPlateHeight = 14
        _maximumPlateHeight = 70
        _alprSynchroMode = EnumSynchroMode.SYNCHRO_BOTH
        _multiPlateRecognitionPeriod = 1000
        _maxNumOccurrences = 20
        _minNumOccurrences = 2
        _imageRotation = 0
        _enableMotionDetection = False

        ' contrast i balanç de blancs
        _enableImageContrastEnhancement = False
        _enableMultipleCountriesBalance = False
        _enableSlantCorrection = True

        _alprCountries.Add(_countries.GetCountry("Spain"))

        _savePlatesResults = False
        _resultsDirectoryPath = "c:\temp\vaxalpr"

        _publishComputerIpAddress = "127.0.0.1"
        _publishPortNumber = 7998

        _basePortNumber = 7999

        _backgroundMode = 1
        _minNumCharacters = 5
        _maxNumCharacters = 8
        _maxSlopAngle = 35
        _enableReadingPlateRegion = False
        _enabledADR = False
        _enableGPU = False
        _ocrDebugMode = False
        _multiplateImageReport = 2
        _countryGrammarStrict = False
        _differentPlatesDistance = 2

        _ocrComplexity = 2
        _findPlateDepth = 2
        _ocrCpuGreed = 80

        ' vehicle speed
        _enableVehicleSpeedCalculation = False
        _speedCalibrationValues.Clear()
        _speedCorrectionValue = 1.0

        _analyticMMC = AlprConfigDoc.EnumTypeMMC.MMC_DISABLED

        _roiKind = EnumRoiKind.ROI_INCLUSION

        ' Filters
        _filterVehiclesDirectionMovingAway = True
        _filterVehiclesDirectionMovingApproaching = True
        _filterVehiclesDirectionUnknown = True
    End Sub
    ''' <summary>
    ''' Accepts either '.' or ',' as the decimal mark by rewriting it to the current culture's
    ''' separator, e.g. with culture "," the text " 1.5 " becomes "1,5" and parses to 1.5. Text with
    ''' group separators, such as "1,000.5" under a "." culture, becomes "1.000.5" and Double.Parse
    ''' throws FormatException.
    ''' </summary>
    Public Shared Function StringToDouble(str_number As String) As Double
        Dim temp_string = ""
        ' Only the first character of the culture's separator is used as the replacement.
        Dim decimal_separator = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator(0)
        If decimal_separator = "."c Then
            temp_string = str_number.Trim().Replace(","c, decimal_separator)
        Else
            temp_string = str_number.Trim().Replace("."c, decimal_separator)
        End If
        Return [Double].Parse(temp_string)
    End Function

    ''' <summary>
    ''' A valid port lies from 1 through 65535, so 0 and 65536 both fail.
    ''' </summary>
    Private Function TestPortNumber(port_number As Integer) As Boolean
        Return port_number > 0 And port_number < 65536
    End Function
    Private Function TestIPAddressFormat(ip_address As String) As Boolean
        Dim pattern As String = "^([1-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])(\.([0-9]|[1-9][0-9]|1[0-9][0-9]|2[0-4][0-9]|25[0-5])){3}$"
        Dim reg As Regex = New Regex(pattern)
        Return reg.IsMatch(ip_address, 0)

    End Function
    ''' <summary>
    ''' True only for exactly three characters, each '0' or '1': "101" passes, while "121" and "10"
    ''' fail.
    ''' </summary>
    Private Function TestCodeImagesType(code_type As String) As Boolean
        If code_type.Length <> 3 Then
            Return False
        End If
        ' IsNumeric rules out non-numeric text before the per-character check enforces the
        ' stricter 0/1 rule.
        If Not IsNumeric(code_type) Then
            Return False
        End If

        For i As Integer = 0 To code_type.Length - 1
            If code_type(i) <> "0"c And code_type(i) <> "1"c Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Builds a map from tag name to pass/fail, then reports the first failing entry it enumerates.
    ''' Entries tied to a feature are added only when that feature is enabled, so the disabled
    ''' feature's values are never checked.
    ''' </summary>
    Private Function CheckVariableValues() As Boolean
        Dim params As New Dictionary(Of String, Boolean)()

        params.Add("InstanceId", _instanceId > -1 And _instanceId < 65536)
        params.Add("AlprConfidence", _minGlobalConfidence >= 0 And _minGlobalConfidence <= 100)
        params.Add("AlprMinCharConfidence", _minCharacterConfidence >= 0 And _minCharacterConfidence <= 100)
        ' Requires a strict inequality, so equal minimum and maximum heights fail; the defaults
        ' are 14 and 70.
        params.Add("MaximumHeight", (_maximumPlateHeight > _minimumPlateHeight))
        params.Add("AlprSynchroMode", ((CInt(_alprSynchroMode) >= 0) And (CInt(_alprSynchroMode) <= 2)))
        params.Add("MPRecognitionPeriod", (_multiPlateRecognitionPeriod >= 0))
        params.Add("MinNumOccurrences", (_minNumOccurrences > 0))
        ' Together with the entry above, this requires 0 < MinNumOccurrences <= MaxNumOccurrences;
        ' the defaults are 2 and 20.
        params.Add("MaxNumOccurrences", (_maxNumOccurrences >= _minNumOccurrences))

        ' The address and port are checked only when publishing is on, so an invalid address is
        ' accepted while PublishToNetworkSocket is False.
        If _publishToNetworkSocket Then
            params.Add("PublishComputerIpAddress", TestIPAddressFormat(_publishComputerIpAddress))
            params.Add("PublishPortNumber", TestPortNumber(_publishPortNumber))
        End If

        params.Add("BasePortNumber", TestPortNumber(_basePortNumber))

        params.Add("BackgroundMode", (_backgroundMode >= 1 And _backgroundMode <= 3))

        params.Add("MinNumberCharacters", (_minNumCharacters > 0))
        params.Add("MaxNumberCharacters", (_maxNumCharacters > 0))
        params.Add("MaxSlopAngle", (_maxSlopAngle >= 0))
        params.Add("MultiPlateImageReport", (_multiplateImageReport >= 1 And _multiplateImageReport <= 3))
        params.Add("DifferentPlatesDistance", (_differentPlatesDistance >= 0))
        ' Both numbers parsed from AnalyticsComplexity must lie from 1 to 3.
        params.Add("AnalyticsComplexity", (_ocrComplexity > 0 And _ocrComplexity < 4 And _findPlateDepth > 0 And _findPlateDepth < 4))
        params.Add("OcrCpuGreed", (_ocrCpuGreed > 0 And _ocrCpuGreed <= 100))
        params.Add("ImageRotation", (_imageRotation = 0 Or _imageRotation = 90 Or _imageRotation = 180 Or _imageRotation = 270))
        params.Add("RoiKind", (((CInt(_roiKind)) >= 1) And (CInt(_roiKind) <= 2)))

        ' The range test is applied to the integer value, from 0 through 4.
        params.Add("EnableVehicleMMC", (((CInt(_analyticMMC)) >= 0) And (CInt(_analyticMMC) <= 4)))

        ' With speed calculation on, exactly 30 calibration values are required and the correction
        ' factor must not be negative.
        If _enableVehicleSpeedCalculation Then
            params.Add("SpeedCalibrationValues", (_speedCalibrationValues.Count = NUM_PARAMS_SPEED_CALIBRATION))
            params.Add("SpeedCorrectionValue", (_speedCorrectionValue >= 0))
        End If

        For Each kvp As KeyValuePair(Of String, Boolean) In params
            If Not kvp.Value Then
                _error_code = "Invalid parameter found <" + kvp.Key + "> Param: " + kvp.Value.ToString()
                Return False
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' Splits on a comma with optional spaces, so "120 , 45" gives x=120 and y=45, and a negative
    ''' coordinate returns False. CInt throws on non-numeric parts. Any line that does not split
    ''' into exactly two parts returns True and leaves x and y unchanged.
    ''' </summary>
    Private Function ParseRoiLine(linestr As String, ByRef x As Int32, ByRef y As Int32) As Boolean
        Dim coords As String() = Regex.Split(linestr, "\s*,\s*")
        If (coords.Length = 2) Then
            x = CInt(coords(0))
            y = CInt(coords(1))
            If ((x < 0) Or (y < 0)) Then
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Splits on colons with optional surrounding spaces and rejoins everything after the first
    ''' piece with ':'. So "ResultsDirectoryPath : c:\temp\x" yields the value "c:\temp\x". Leading
    ''' spaces stay in the tag, so such a tag does not match any name in _tagNames.
    ''' </summary>
    Private Function parseFileLine(linestr As String, ByRef tagstr As String, ByRef valuestr As String) As Boolean
        tagstr = ""
        valuestr = ""
        Dim tlist As String() = Regex.Split(linestr, "\s*:\s*")
        ' A line without any colon, such as a section marker or a country name, is not a tag line.
        If tlist.Length < 2 Then
            Return False
        End If

        If tlist.Length >= 2 Then
            tagstr = tlist(0)
            valuestr = tlist(1)
        End If

        If tlist.Length > 2 Then
            For i As Int32 = 2 To tlist.Length - 1
                valuestr = valuestr + ":" + tlist(i)
            Next
        End If

        ' A '#' anywhere in the tag part marks the line as a comment. tagstr and valuestr are
        ' still filled, but the False result tells callers to ignore them.
        Return Not tlist(0).Contains("#")
    End Function
    ''' <summary>
    ''' Each Extract helper keeps the current value when the tag was absent. Otherwise it uses the
    ''' VB conversion, which throws InvalidCastException on unconvertible text such as CInt("abc").
    ''' </summary>
    Private Function ExtractString(value As Object, current As String) As String
        If value Is Nothing Then
            Return current
        Else
            Return CStr(value)
        End If
    End Function
    Private Function ExtractInt(ByVal value As Object, ByVal current As Int32) As Int32
        If value Is Nothing Then
            Return current
        Else
            Return CInt(value)
        End If
    End Function
    Private Function ExtractBool(ByVal value As Object, ByVal current As Boolean) As Boolean
        If value Is Nothing Then
            Return current
        Else
            Return CBool(value)
        End If
    End Function
    ''' <summary>
    ''' The integer is cast without a range check here; CheckVariableValues checks the range later,
    ''' and the caller catches conversion failures.
    ''' </summary>
    Private Function ExtractTypeMMC(ByVal value As Object, ByVal current As EnumTypeMMC) As EnumTypeMMC
        If value Is Nothing Then
            Return current
        Else
            Return CType(CInt(value), EnumTypeMMC)
        End If
    End Function

    ''' <summary>
    ''' Runs after ParseFile, so the ROI list is already filled when CreateOSD derives the bounding
    ''' rectangle from it. Conversion exceptions from the helpers propagate out of Load, except for
    ''' the MMC tag. The only False return is a malformed AnalyticsComplexity value.
    ''' </summary>
    Private Function ExtractVariables() As Boolean
        _instanceId = ExtractInt(_params("InstanceId"), _instanceId)
        _instanceDescription = ExtractString(_params("InstanceDescription"), _instanceDescription)
        _minGlobalConfidence = ExtractInt(_params("AlprConfidence"), _minGlobalConfidence)
        _minCharacterConfidence = ExtractInt(_params("AlprMinCharConfidence"), _minCharacterConfidence)
        _duplicatedTimeOut = ExtractInt(_params("RemoveFromDuplicateListTimeOut"), _duplicatedTimeOut)
        _minimumPlateHeight = ExtractInt(_params("MinimumHeight"), _minimumPlateHeight)
        _maximumPlateHeight = ExtractInt(_params("MaximumHeight"), _maximumPlateHeight)
        ' The enum field widens to Int32 as the default, and the result is cast back without a
        ' check until validation.
        _alprSynchroMode = CType(ExtractInt(_params("AlprSynchroMode"), _alprSynchroMode), EnumSynchroMode)
        _multiPlateRecognitionPeriod = ExtractInt(_params("MPRecognitionPeriod"), _multiPlateRecognitionPeriod)
        _maxNumOccurrences = ExtractInt(_params("MaxNumOccurrences"), _maxNumOccurrences)
        _minNumOccurrences = ExtractInt(_params("MinNumOccurrences"), _minNumOccurrences)
        _imageRotation = ExtractInt(_params("ImageRotation"), _imageRotation)
        _enableMotionDetection = ExtractBool(_params("EnableMotionDetection"), _enableMotionDetection)
        _enableImageContrastEnhancement = ExtractBool(_params("EnableImageContrastEnhancement"), _enableImageContrastEnhancement)
        _enableMultipleCountriesBalance = ExtractBool(_params("EnableMultipleCountriesBalance"), _enableMultipleCountriesBalance)
        _enableSlantCorrection = ExtractBool(_params("EnableSlantCorrection"), _enableSlantCorrection)

        ' Ara hem de fer l'OSD
        CreateOSD()

        ' add atribut
        _savePlatesResults = ExtractBool(_params("SavePlatesResults"), _savePlatesResults)
        _resultsDirectoryPath = ExtractString(_params("ResultsDirectoryPath"), _resultsDirectoryPath)
        _publishToNetworkSocket = ExtractBool(_params("PublishToNetworkSocket"), _publishToNetworkSocket)
        _publishComputerIpAddress = ExtractString(_params("PublishComputerIpAddress"), _publishComputerIpAddress)
        _publishPortNumber = ExtractInt(_params("PublishPortNumber"), _publishPortNumber)

        _basePortNumber = ExtractInt(_params("BasePortNumber"), _basePortNumber)

        _backgroundMode = ExtractInt(_params("BackgroundMode"), _backgroundMode)
        _minNumCharacters = ExtractInt(_params("MinNumberCharacters"), _minNumCharacters)
        _maxNumCharacters = ExtractInt(_params("MaxNumberCharacters"), _maxNumCharacters)
        _maxSlopAngle = ExtractInt(_params("MaxSlopAngle"), _maxSlopAngle)

        _multiplateImageReport = ExtractInt(_params("MultiPlateImageReport"), _multiplateImageReport)
        _countryGrammarStrict = ExtractBool(_params("CountryGrammarStrict"), _countryGrammarStrict)
        _differentPlatesDistance = ExtractInt(_params("DifferentPlatesDistance"), _differentPlatesDistance)

        _enableReadingPlateRegion = ExtractBool(_params("EnableReadingPlateRegion"), _enableReadingPlateRegion)
        _enabledADR = ExtractBool(_params("EnableADR"), _enabledADR)
        _enableGPU = ExtractBool(_params("EnableGPU"), _enableGPU)
        _ocrDebugMode = ExtractBool(_params("OcrDebugMode"), _ocrDebugMode)

        _roiKind = CType(ExtractInt(_params("RoiKind"), _roiKind), EnumRoiKind)

        ' When the tag is absent, the default text is built from the current values, e.g. "2,2".
        ' For example "3" sets only the complexity, "3, 1" sets both values, and "1,2,3" fails.
        Dim complexity As String = ExtractString(_params("AnalyticsComplexity"), String.Format("{0},{1}", _ocrComplexity, _findPlateDepth))
        Dim list = Regex.Split(complexity, "\s*,\s*")

        Select Case list.Length
            Case 1
                ' The list items are strings, so ExtractInt converts them with CInt and throws on
                ' non-numeric text.
                _ocrComplexity = ExtractInt(list(0), _ocrComplexity)

            Case 2
                _ocrComplexity = ExtractInt(list(0), _ocrComplexity)
                _findPlateDepth = ExtractInt(list(1), _findPlateDepth)

            Case Else
                _error_code = "Invalid parameter found: " & complexity
                Return False
        End Select

        _ocrCpuGreed = ExtractInt(_params("OcrCpuGreed"), _ocrCpuGreed)

        ' vehicle speed
        _enableVehicleSpeedCalculation = ExtractBool(_params("EnableVehicleSpeedCalculation"), _enableVehicleSpeedCalculation)

        ' If the tag is missing while speed calculation is enabled, the empty string is split into
        ' one empty item, and Double.Parse throws on it.
        If _enableVehicleSpeedCalculation Then
            complexity = ExtractString(_params("SpeedCalibrationValues"), "")
            list = Regex.Split(complexity, "\s*,\s*")
            ' Cleared before refilling so that repeated loads do not add to the previous values.
            _speedCalibrationValues.Clear()

            For i = 0 To list.Length - 1
                _speedCalibrationValues.Add(StringToDouble(list(i)))
            Next
            ' The current factor's text serves as the default and goes through the same separator
            ' rewriting as a value read from the file.
            _speedCorrectionValue = StringToDouble(ExtractString(_params("SpeedCorrectionValue"), _speedCorrectionValue.ToString()))
        End If

        ' Unlike other tags, an unconvertible MMC value falls back to disabled instead of aborting
        ' the load.
        Try
            _analyticMMC = ExtractTypeMMC(_params("EnableVehicleMMC"), _analyticMMC)
        Catch
            _analyticMMC = AlprConfigDoc.EnumTypeMMC.MMC_DISABLED
        End Try

        ' Filters
        _filterVehiclesDirectionMovingAway = ExtractBool(_params("FilterVehiclesDirectionMovingAway"), _filterVehiclesDirectionMovingAway)
        _filterVehiclesDirectionMovingApproaching = ExtractBool(_params("FilterVehiclesDirectionMovingApproaching"), _filterVehiclesDirectionMovingApproaching)
        _filterVehiclesDirectionUnknown = ExtractBool(_params("FilterVehiclesDirectionUnknown"), _filterVehiclesDirectionUnknown)

        Return True
    End Function
    ''' <summary>
    ''' Computes the inclusive bounding box of all ROI points, e.g. (10,20), (110,20) and (110,80)
    ''' give left 10, top 20, width 101 and height 61. With no ROIs the rectangle is left unchanged
    ''' and the result is False. The result is True only when left and top are strictly positive.
    ''' </summary>
    Private Function CreateOSD() As Boolean
        If _roiList.Count > 0 Then
            Dim max_x = Int32.MinValue
            Dim max_y = Int32.MinValue

            ' The minimums start at Int32.MaxValue so that the first point always replaces them.
            _nTop = Int32.MaxValue
            _nLeft = Int32.MaxValue

            For Each points_list In _roiList
                For Each p In points_list
                    If p.X < _nLeft Then
                        _nLeft = p.X
                    End If
                    If p.Y < _nTop Then
                        _nTop = p.Y
                    End If
                    If p.X > max_x Then
                        max_x = p.X
                    End If
                    If p.Y > max_y Then
                        max_y = p.Y
                    End If
                Next
            Next

            _nWidth = max_x - _nLeft + 1
            _nHeight = max_y - _nTop + 1

            Return _nLeft > 0 And _nTop > 0 And _nWidth > 0 And _nHeight > 0
        End If

        Return False
    End Function
    ''' <summary>
    ''' Used only by the first pass and carries its state from line to line. A line containing
    ''' BeginROI, or equal to BeginCountries or BeginUserParameters, starts a section, and the
    ''' matching end line returns False. Lines in between are not counted as tags. These comparisons
    ''' are case-sensitive, and US state lines are not covered, so they reach parseFileLine, which
    ''' ignores lines without a colon.
    ''' </summary>
    Private Function ParsingInsideSection(strLine As String, bPrevResultParsingInSection As Boolean) As Boolean

        Dim result As Boolean = strLine.Contains(_roiTag(0)) Or _
            strLine.Equals(_countryTag(0)) Or _
            strLine.Equals(_userTag(0))

        If strLine.Equals(_roiTag(1)) Or _
           strLine.Equals(_countryTag(1)) Or _
           strLine.Equals(_userTag(1)) Then
            Return False
        End If

        Return result Or bPrevResultParsingInSection
    End Function
    ''' <summary>
    ''' The first pass only counts tags; after it passes, the reader is rewound and the second pass
    ''' stores values and section contents. Section flags turn on after their begin line is
    ''' processed and turn off by looking ahead at the next line.
    ''' </summary>
    Private Function ParseFile() As Boolean
        Dim file As StreamReader = Nothing
        Dim tagstr As String = ""
        Dim valuestr As String = ""
        Dim bROIParsing As Boolean = False
        Dim bCountriesParsing As Boolean = False
        Dim bStatesUSAParsing = False
        Dim bUserTagParsing = False

        ' Index 0 counts ROI begin lines and index 1 counts end lines; the two counts must match
        ' once the file is read.
        Dim npointsROIs As Int32() = New Int32(1) {}
        Dim wnewParam As String = Nothing

        ' Opened before the Try, and the Finally closes it on every exit from the Try block,
        ' including early Return False.
        file = New StreamReader(_alprConfigFile)
        Try
            wnewParam = file.ReadLine()

            Dim bPrevResultParsingInSection As Boolean = False
            While wnewParam IsNot Nothing
                bPrevResultParsingInSection = ParsingInsideSection(wnewParam, bPrevResultParsingInSection)

                If Not bPrevResultParsingInSection Then
                    If parseFileLine(wnewParam, tagstr, valuestr) Then
                        If Array.IndexOf(_tagNames, tagstr) <> -1 Then
                            ' Counters are pre-seeded to 0, and tags outside _tagNames are not
                            ' counted.
                            _paramsCounter(tagstr) = CInt(_paramsCounter(tagstr)) + 1
                        End If
                    End If
                End If
                wnewParam = file.ReadLine()

            End While

            ' For example, two InstanceId lines give a count of 2 and fail as duplicated, while a
            ' missing BasePortNumber fails as missing.
            For Each counter As DictionaryEntry In _paramsCounter
                Select Case CInt(counter.Value)
                    Case 1
                    Case 0
                        If _mandatoryTags.Contains(counter.Key.ToString()) Then
                            _error_code = "Missing parameter found in configuration file: " + counter.Key.ToString()
                            Return False
                        End If
                    Case Else
                        _error_code = "Duplicated parameter found in configuration file: " + counter.Key.ToString()
                        Return False
                End Select
            Next

            ' DiscardBufferedData is needed after the seek because the reader has already buffered
            ' text; otherwise ReadLine would keep returning that stale text.
            file.BaseStream.Seek(0, SeekOrigin.Begin)
            file.DiscardBufferedData()

            ' Rellegim ara
            wnewParam = file.ReadLine
            While wnewParam IsNot Nothing
                ' Only one branch runs per line. A begin marker line falls through to the tag
                ' branch, where parseFileLine rejects it for lacking a colon.
                If bROIParsing Then
                    Dim x As Int32 = 0
                    Dim y As Int32 = 0
                    If Me.ParseRoiLine(wnewParam, x, y) Then
                        ' Points go into the most recently opened ROI, which is the last list
                        ' added.
                        _roiList(npointsROIs(0) - 1).Add(New System.Drawing.Point(x, y))
                    Else
                        _error_code = "Invalid ROI coordinates"
                        Return False
                    End If
                ElseIf bCountriesParsing Then
                    Dim pais As String = Trim(wnewParam)
                    ' Names the catalogue does not recognise are skipped without an error.
                    Dim country = _countries.GetCountry(pais)

                    If country IsNot Nothing Then
                        _alprCountries.Add(country)
                    End If
                ElseIf bStatesUSAParsing Then
                    Dim stateUSA As String = Trim(wnewParam)

                    _alprStatesUSA.Add(stateUSA)

                ElseIf Not bUserTagParsing Then
                    If Me.parseFileLine(wnewParam, tagstr, valuestr) Then
                        ' Any tag name is stored, and a repeated tag overwrites the earlier value.
                        _params(tagstr) = valuestr
                    End If
                End If

                Dim lowerStr As String = wnewParam.ToLower()
                ' corregeix bug FER-1389
                If lowerStr.Contains(_roiTag(0).ToLower()) Then
                    npointsROIs(0) += 1
                    Dim roi_id As Int32 = npointsROIs(0)
                    Int32.TryParse(lowerStr.Replace(_roiTag(0).ToLower(), ""), roi_id)

                    If _roiList.Any(Function(roi) roi.Id = roi_id) Then
                        _error_code = String.Format("Duplicated ROI ID {0}", roi_id)
                        Return False
                    End If
                    ' NOTA: Xapussa lletjarota
                    _roiList.Add(New PointsList())
                    _roiList.Last().Id = roi_id
                End If
                ' Counted with the begin lines so that an ROI left unclosed is reported after
                ' reading.
                If lowerStr.Equals(_roiTag(1).ToLower()) Then
                    npointsROIs(1) += 1
                End If

                ' Set after the current line is handled, so the begin line itself is never read as
                ' section content.
                bROIParsing = bROIParsing Or wnewParam.ToLower().Contains(_roiTag(0).ToLower())
                bCountriesParsing = bCountriesParsing Or wnewParam.ToLower().Equals(_countryTag(0).ToLower())
                bStatesUSAParsing = bStatesUSAParsing Or wnewParam.ToLower().Equals(_usStateTag(0).ToLower())
                bUserTagParsing = bUserTagParsing Or wnewParam.ToLower().Equals(_userTag(0).ToLower())

                wnewParam = file.ReadLine()
                ' Reaching the end of the file while any section is still open is an error.
                If wnewParam Is Nothing AndAlso (bROIParsing Or bCountriesParsing Or bStatesUSAParsing Or bUserTagParsing) Then
                    _error_code = "Error in configuration file: section not closed"
                    Return False
                End If

                ' Looking ahead at the next line closes the section before the end line is
                ' processed. The end line then goes through the tag branch and is ignored. User
                ' sections close on EndsWith, and the others on a case-insensitive exact match.
                If bROIParsing Then
                    bROIParsing = Not wnewParam.ToLower().Equals(_roiTag(1).ToLower())
                End If
                If bCountriesParsing Then
                    bCountriesParsing = Not wnewParam.ToLower().Equals(_countryTag(1).ToLower())
                End If
                If bStatesUSAParsing Then
                    bStatesUSAParsing = Not wnewParam.ToLower().Equals(_usStateTag(1).ToLower())
                End If
                If bUserTagParsing Then
                    bUserTagParsing = Not wnewParam.ToLower().EndsWith(_userTag(1).ToLower())
                End If
            End While
        Finally
            file.Close()
        End Try

        ' Unequal begin and end counts mean an ROI section is incomplete.
        If npointsROIs(0) <> npointsROIs(1) Then
            _error_code = "Error in configuration file: Incomplete ROI definition"
            Return False
        End If

        ' An ROI polygon needs at least three points, so a section with two coordinate lines
        ' fails.
        For Each lr In _roiList
            If lr.Count < 3 Then
                _error_code = "Error in configuration file: ROI shall contain at least 3 points"
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Re-seeds both tag tables from _tagNames and empties the ROI, country and state lists, so
    ''' leftovers from a previous load or from the defaults never mix with a new file.
    ''' </summary>
    Private Sub InitializeInternal()
        _params.Clear()

        For Each p As String In _tagNames
            _params.Add(p, Nothing)
        Next

        ' initialize AlprConfigDoc._paramsCounter
        _paramsCounter.Clear()
        For Each attrib As String In _tagNames
            _paramsCounter(attrib) = 0
        Next
        ' initialize other params.
        _roiList.Clear()
        _alprCountries.Clear()
        _alprStatesUSA.Clear()
    End Sub

End Class
