Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

<Serializable()> _
Public Class ConfigDoc
    Implements ICloneable
    Implements IEquatable(Of ConfigDoc)

    ''' <summary>
    ''' Builds the default setup. The order of the two VideoDoc entries matters: AlprVideoSource
    ''' always reads and writes index 0, so the ALPR-context source must come first and the
    ''' environment source second.
    ''' </summary>
    Public Sub New()
        ' The file code is taken from the shared constant, so every document made here carries the
        ' same code that GetFileCode later reports.
        _fileCode = VAXALPR_LITE_FILE_ID
        _fileName = ""
        _video.Add(New VideoDoc(VideoDoc.EnumVideoContext.VIDEO_ALPR, True))
        _video.Add(New VideoDoc(VideoDoc.EnumVideoContext.VIDEO_ENVIRONMENT, False))
        _instance_id = 1
        ' Confidence defaults are 80 overall and 70 per character. Nothing in this class checks
        ' that later values stay within any range.
        _minGlobalConfidence = 80
        _minCharacterConfidence = 70

        _duplicatedTimeOut = 60
        ' Plate height defaults run from 18 to 40 and are exposed as MinCharsHeight and
        ' MaxCharsHeight. Their setters store any value, so keeping the minimum below the maximum
        ' is left to the caller.
        _minimumPlateHeight = 18
        _maximumPlateHeight = 40
        _multiPlateRecognitionPeriod = 750
        _maxNumOccurrences = 10
        _minNumOccurrences = 1

        _alprCountries.Clear()
        _alprStates.Clear()

        _backgroundMode = 1
        _minNumCharacters = 5
        _maxNumCharacters = 10
        _maxSlopAngle = 20
        _multiplateImageReport = 2
        _vRoi.Clear()
        _countryGrammarStrict = True
        _differentPlatesDistance = 2
        _ocrComplexity = 3
        _findPlateDepth = 2

        _operatingMode = 0

        ' 80 is the same value Deserialize puts in when a loaded archive holds zero, so new and
        ' reloaded documents agree on this default.
        _ocrCpuGreed = 80
        _imageRotation = 0

        _enableMotionDetection = False
        _enableImageContrastEnhancement = False
        _enableMultipleCountriesBalance = False
        _enableSlantCorrection = True
        _enableGPU = False

        _ocrDebugMode = False
    End Sub

    ''' <summary>
    ''' Copy constructor behind Clone. Every field of obj is read directly, so obj must not be
    ''' Nothing; a Nothing argument fails with NullReferenceException at the first assignment.
    ''' </summary>
    Public Sub New(ByVal obj As ConfigDoc)
        _fileCode = obj._fileCode
        _fileName = obj._fileName
        _instance_id = obj._instance_id
        _minGlobalConfidence = obj._minGlobalConfidence
        _minCharacterConfidence = obj._minCharacterConfidence

        _duplicatedTimeOut = obj._duplicatedTimeOut
        _minimumPlateHeight = obj._minimumPlateHeight
        _maximumPlateHeight = obj._maximumPlateHeight
        _multiPlateRecognitionPeriod = obj._multiPlateRecognitionPeriod
        _maxNumOccurrences = obj._maxNumOccurrences
        _minNumOccurrences = obj._minNumOccurrences

        _backgroundMode = obj._backgroundMode
        _minNumCharacters = obj._minNumCharacters
        _maxNumCharacters = obj._maxNumCharacters
        _maxSlopAngle = obj._maxSlopAngle
        _multiplateImageReport = obj._multiplateImageReport

        _countryGrammarStrict = obj._countryGrammarStrict
        _differentPlatesDistance = obj._differentPlatesDistance
        _ocrComplexity = obj._ocrComplexity
        _findPlateDepth = obj._findPlateDepth

        _operatingMode = obj._operatingMode

        _ocrCpuGreed = obj._ocrCpuGreed
        _imageRotation = obj._imageRotation

        _enableMotionDetection = obj._enableMotionDetection
        _enableImageContrastEnhancement = obj._enableImageContrastEnhancement
        _enableMultipleCountriesBalance = obj._enableMultipleCountriesBalance
        _enableSlantCorrection = obj._enableSlantCorrection
        _enableGPU = obj._enableGPU

        _ocrDebugMode = obj._ocrDebugMode

        ' The string lists are rebuilt element by element so the copy owns separate list objects.
        ' Adding or removing countries through the copy's AlprCountries leaves the source
        ' untouched.
        _alprCountries.Clear()
        For Each m In obj._alprCountries
            _alprCountries.Add(m)
        Next

        _alprStates.Clear()
        For Each m In obj._alprStates
            _alprStates.Add(m)
        Next

        ' Each video source is rebuilt through VideoDoc's copy constructor in the same index
        ' order, so index 0 is still the ALPR source in the copy.
        _video.Clear()
        For Each m In obj._video
            _video.Add(New VideoDoc(m))
        Next

        ' ROI entries are added as they stand, without the per-entry copy that the video sources
        ' get.
        _vRoi.Clear()
        For Each m In obj._vRoi
            _vRoi.Add(m)
        Next

        ' Analytics and results come from the source's own Clone methods. Both must be non-Nothing
        ' in obj, or these lines throw.
        _analytics = obj._analytics.Clone()
        _results = obj._results.Clone()
    End Sub

    ''' <summary>
    ''' Returns Object as ICloneable requires, so callers cast the result back to ConfigDoc.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return New ConfigDoc(Me)
    End Function

    ''' <summary>
    ''' Writes the whole object graph with BinaryFormatter, including the video list, analytics, ROI
    ''' and results objects. A Nothing document gives back Nothing instead of throwing.
    ''' </summary>
    Public Shared Function Serialize(ByVal obj As ConfigDoc) As Byte()
        If obj Is Nothing Then Return Nothing

        Dim ms As New MemoryStream()
        Dim formatter As New BinaryFormatter()
        formatter.Serialize(ms, obj)
        Dim buff As Byte() = ms.ToArray()
        ms.Close()

        Return buff
    End Function

    ''' <summary>
    ''' Inverse of Serialize: Nothing in gives Nothing out. Any failure, whether from type binding,
    ''' bad bytes or the fix-ups below, is replaced by one generic Exception with a fixed message,
    ''' so the original cause is not passed on to the caller.
    ''' </summary>
    Public Shared Function Deserialize(ByVal obj As Byte()) As ConfigDoc
        If obj Is Nothing Then Return Nothing
        Dim retVal As ConfigDoc = Nothing

        Try
            Dim ms As New MemoryStream(obj)
            ms.Position = 0

            Dim formatter As New BinaryFormatter()
            ' The binder must be set before Deserialize runs so that each type named in the stream
            ' is checked by IsArchiveType before it is built.
            formatter.Binder = New ArchiveBinder()
            retVal = formatter.Deserialize(ms)

            ' A zero direction filter is treated as unset and replaced with the encoding of all
            ' three directions enabled, as the (True, True, True) arguments give.
            If retVal.VideoAnalytics.FilterByVehicleDirection = 0 Then
                retVal.VideoAnalytics.FilterByVehicleDirection = AnalyticsDoc.EncodeVehicleDirection(True, True, True)
            End If

            ' Same pattern: a zero CPU greed is replaced by 80, which matches the default
            ' constructor.
            If retVal.OcrCpuGreed = 0 Then
                retVal.OcrCpuGreed = 80
            End If

            ms.Close()

        Catch ex As Exception
            Throw New Exception("Cannot load file, invalid EvroNor Plates Setup archive")
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Lets the formatter build only what a setup archive holds: this program's own classes, enums,
    ''' primitives, strings, colours and points, and arrays and lists of them.
    ''' </summary>
    Private Class ArchiveBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        ''' <summary>
        ''' Resolves the type from the assembly and type names stored in the stream. Because
        ''' throwOnError is True, an unresolvable name throws here. A resolved but unlisted type
        ''' throws SerializationException instead. Inside Deserialize both end as its generic
        ''' exception.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName, True)
            If Not IsArchiveType(t) Then Throw New System.Runtime.Serialization.SerializationException("Unexpected type " & typeName)
            Return t
        End Function

        ''' <summary>
        ''' Recurses through array element types and List(Of T) arguments down to a non-container
        ''' type, then tests that type. For example, List(Of String()) goes to String() and then
        ''' String, which is accepted. Dictionary(Of String, Integer) is generic but not a List,
        ''' lies outside this assembly and is none of the listed kinds, so it is rejected.
        ''' </summary>
        Private Shared Function IsArchiveType(ByVal t As Type) As Boolean
            If t.IsArray Then Return IsArchiveType(t.GetElementType())
            If t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is GetType(List(Of )) Then Return IsArchiveType(t.GetGenericArguments()(0))
            Return t.Assembly Is GetType(ConfigDoc).Assembly OrElse t.IsEnum OrElse t.IsPrimitive OrElse t Is GetType(String) OrElse
                t Is GetType(Color) OrElse t Is GetType(PointF)
        End Function
    End Class

    ''' <summary>
    ''' Compares field by field, returns False at the first difference and returns True only when
    ''' every check passes. other is read at once, so it must not be Nothing.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As ConfigDoc) As Boolean Implements IEquatable(Of ConfigDoc).Equals
        'compare
        Dim v As ConfigDoc = other

        If _fileCode <> v._fileCode Then Return False
        If _fileName <> v._fileName Then Return False
        If _instance_id <> v._instance_id Then Return False
        If _minGlobalConfidence <> v._minGlobalConfidence Then Return False
        If _minCharacterConfidence <> v._minCharacterConfidence Then Return False

        If _duplicatedTimeOut <> v._duplicatedTimeOut Then Return False
        If _minimumPlateHeight <> v._minimumPlateHeight Then Return False
        If _maximumPlateHeight <> v._maximumPlateHeight Then Return False
        If _multiPlateRecognitionPeriod <> v._multiPlateRecognitionPeriod Then Return False
        If _maxNumOccurrences <> v._maxNumOccurrences Then Return False
        If _minNumOccurrences <> v._minNumOccurrences Then Return False

        If _backgroundMode <> v._backgroundMode Then Return False
        If _minNumCharacters <> v._minNumCharacters Then Return False
        If _maxNumCharacters <> v._maxNumCharacters Then Return False
        If _maxSlopAngle <> v._maxSlopAngle Then Return False
        If _multiplateImageReport <> v._multiplateImageReport Then Return False
        ' SequenceEqual compares in order, so the same states listed in a different order count as
        ' different.
        If Not _alprStates.SequenceEqual(v._alprStates) Then Return False
        If Not _alprCountries.SequenceEqual(v._alprCountries) Then Return False

        If _countryGrammarStrict <> v._countryGrammarStrict Then Return False
        If _differentPlatesDistance <> v._differentPlatesDistance Then Return False
        If _ocrComplexity <> v._ocrComplexity Then Return False
        If _findPlateDepth <> v._findPlateDepth Then Return False

        If _operatingMode <> v._operatingMode Then Return False
        If _ocrCpuGreed <> v._ocrCpuGreed Then Return False
        If _imageRotation <> v._imageRotation Then Return False
        If _enableMotionDetection <> v._enableMotionDetection Then Return False
        If _enableImageContrastEnhancement <> v._enableImageContrastEnhancement Then Return False
        If _enableMultipleCountriesBalance <> v._enableMultipleCountriesBalance Then Return False
        If _enableSlantCorrection <> v._enableSlantCorrection Then Return False
        If _enableGPU <> v._enableGPU Then Return False

        If _ocrDebugMode <> v._ocrDebugMode Then Return False

        ' Video sources must match in count first and then pair by pair by index, using VideoDoc's
        ' own Equals.
        If _video.Count <> v._video.Count Then Return False
        For n = 0 To _video.Count - 1
            If _video(n).Equals(v._video(n)) = False Then Return False
        Next
        ' Whether two ROI collections match is decided entirely by RoiCollection's Equals.
        If Not _vRoi.Equals(v._vRoi) Then Return False

        If Not _analytics.Equals(v._analytics) Then Return False
        If Not _results.Equals(v._results) Then Return False

        'good to go
        Return True
    End Function

    ''' <summary>
    ''' Shared value copied into _fileCode by the default constructor. Being Shared, it is not part
    ''' of any instance's serialized data.
    ''' </summary>
    <NonSerialized()>
    Public Shared VAXALPR_LITE_FILE_ID As Integer = 926333

    ''' <summary>
    ''' Set from VAXALPR_LITE_FILE_ID in the default constructor and otherwise only copied or
    ''' restored from an archive. It is read through GetFileCode, which has no setter.
    ''' </summary>
    Private _fileCode As Integer
    Private _fileName As String

    Private _instance_id As Integer
    ''' <summary>
    ''' Index 0 holds the ALPR source and index 1 the environment source, as the default constructor
    ''' builds them.
    ''' </summary>
    Private _video As New List(Of VideoDoc)
    Private _analytics As New AnalyticsDoc
    Private _vRoi As New RoiCollection
    Private _results As New ResultsDoc

    Private _minGlobalConfidence As Integer
    Private _minCharacterConfidence As Integer

    Private _minimumPlateHeight As Integer
    Private _maximumPlateHeight As Integer

    Private _backgroundMode As Integer
    Private _minNumCharacters As Integer
    Private _maxNumCharacters As Integer
    Private _maxSlopAngle As Integer
    Private _unused1 As Boolean
    ''' <summary>
    ''' The initializer runs before any constructor body, and both constructors then assign this
    ''' field again.
    ''' </summary>
    Private _countryGrammarStrict As Boolean = True
    Private _ocrComplexity As Integer
    Private _findPlateDepth As Integer

    Private _duplicatedTimeOut As Integer
    Private _differentPlatesDistance As Integer
    Private _multiPlateRecognitionPeriod As Integer
    Private _minNumOccurrences As Integer
    Private _maxNumOccurrences As Integer
    Private _multiplateImageReport As Integer

    ' ALPR stuff
    Private _alprCountries As New List(Of String)
    Private _alprStates As New List(Of String)

    Private _operatingMode As Integer

    Private _imageRotation As Integer

    Private _enableMotionDetection As Boolean
    Private _enableImageContrastEnhancement As Boolean

    Private _enableMultipleCountriesBalance As Boolean

    Private _enableSlantCorrection As Boolean
    Private _enableGPU As Boolean

    Private _ocrDebugMode As Boolean

    Private _ocrCpuGreed As Integer

    Public Property ConfigFileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property

    Public Property InstanceID() As Integer
        Get
            Return _instance_id
        End Get
        Set(ByVal value As Integer)
            _instance_id = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the live list, so adding or removing entries through it changes this
    ''' document directly. The setter instead copies each element, which keeps the caller's list and
    ''' its VideoDocs separate.
    ''' </summary>
    Public Property VideoSources() As List(Of VideoDoc)
        Get
            Return _video
        End Get
        Set(ByVal value As List(Of VideoDoc))
            _video.Clear()
            For Each v In value
                _video.Add(New VideoDoc(v))
            Next
        End Set
    End Property

    ''' <summary>
    ''' Index 0 is treated as the ALPR source. Getting or setting throws ArgumentOutOfRangeException
    ''' once the list has been emptied through VideoSources. The setter stores a clone, not the
    ''' passed object.
    ''' </summary>
    Public Property AlprVideoSource() As VideoDoc
        Get
            Return _video(0)
        End Get
        Set(ByVal value As VideoDoc)
            _video(0) = value.Clone()
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the live object. The setter stores a clone, so later edits to the passed
    ''' value do not reach this document.
    ''' </summary>
    Public Property VideoAnalytics() As AnalyticsDoc
        Get
            Return _analytics
        End Get
        Set(ByVal value As AnalyticsDoc)
            _analytics = value.Clone()
        End Set
    End Property

    ''' <summary>
    ''' Same pattern: live object on get, clone on set.
    ''' </summary>
    Public Property ResultsPublish() As ResultsDoc
        Get
            Return _results
        End Get
        Set(ByVal value As ResultsDoc)
            _results = value.Clone()
        End Set
    End Property

    ''' <summary>
    ''' Read-only: the code changes only through the constructors or deserialization.
    ''' </summary>
    ReadOnly Property GetFileCode() As Integer
        Get
            Return _fileCode
        End Get
    End Property

    ''' <summary>
    ''' These are functions, not properties, and they return the live lists. Callers edit countries
    ''' and states by changing the returned list, and those changes appear in Equals, Clone and
    ''' Serialize.
    ''' </summary>
    Public Function AlprCountries() As List(Of String)
        Return _alprCountries
    End Function
    Public Function AlprStates() As List(Of String)
        Return _alprStates
    End Function

    Public Property BackgroundMode() As Integer
        Get
            Return _backgroundMode
        End Get
        Set(ByVal value As Integer)
            _backgroundMode = value
        End Set
    End Property

    Public Property MinNumberCharacters() As Integer
        Get
            Return _minNumCharacters
        End Get
        Set(ByVal value As Integer)
            _minNumCharacters = value
        End Set
    End Property

    Public Property MaxNumberCharacters() As Integer
        Get
            Return _maxNumCharacters
        End Get
        Set(ByVal value As Integer)
            _maxNumCharacters = value
        End Set
    End Property

    Public Property MaxSlopAngle() As Integer
        Get
            Return _maxSlopAngle
        End Get
        Set(ByVal value As Integer)
            _maxSlopAngle = value
        End Set
    End Property

    Public Property MultiPlateImageReport() As Integer
        Get
            Return _multiplateImageReport
        End Get
        Set(ByVal value As Integer)
            _multiplateImageReport = value
        End Set
    End Property

    ''' <summary>
    ''' Same live-get, clone-set pattern. The value must not be Nothing, because Clone is called on
    ''' it.
    ''' </summary>
    Public Property RoiList() As RoiCollection
        Get
            Return _vRoi
        End Get
        Set(ByVal value As RoiCollection)
            _vRoi = value.Clone
        End Set
    End Property

    Public Property CountryGrammarStrict() As Boolean
        Get
            Return _countryGrammarStrict
        End Get
        Set(ByVal value As Boolean)
            _countryGrammarStrict = value
        End Set
    End Property

    Public Property DifferentPlatesDistance() As Integer
        Get
            Return _differentPlatesDistance
        End Get
        Set(ByVal value As Integer)
            _differentPlatesDistance = value
        End Set
    End Property

    Public Property OcrComplexity() As Integer
        Get
            Return _ocrComplexity
        End Get
        Set(ByVal value As Integer)
            _ocrComplexity = value
        End Set
    End Property

    Public Property FindPlateDepth() As Integer
        Get
            Return _findPlateDepth
        End Get
        Set(ByVal value As Integer)
            _findPlateDepth = value
        End Set
    End Property

    ''' <summary>
    ''' Backs _minCharacterConfidence, the per-character threshold. The default constructor sets it
    ''' to 70.
    ''' </summary>
    Public Property AlprMinCharConfidence() As Integer
        Get
            Return _minCharacterConfidence
        End Get
        Set(ByVal value As Integer)
            _minCharacterConfidence = value
        End Set
    End Property

    Public Property MaxNumOccurrences() As Integer
        Get
            Return _maxNumOccurrences
        End Get
        Set(ByVal value As Integer)
            _maxNumOccurrences = value
        End Set
    End Property

    Public Property MinNumOccurrences() As Integer
        Get
            Return _minNumOccurrences
        End Get
        Set(ByVal value As Integer)
            _minNumOccurrences = value
        End Set
    End Property

    ''' <summary>
    ''' Backs _duplicatedTimeOut, which defaults to 60 in the default constructor.
    ''' </summary>
    Public Property RemoveFromDuplicateListTimeOut() As Integer
        Get
            Return _duplicatedTimeOut
        End Get
        Set(ByVal value As Integer)
            _duplicatedTimeOut = value
        End Set
    End Property

    ''' <summary>
    ''' This property and MaxCharsHeight back _minimumPlateHeight and _maximumPlateHeight, even
    ''' though their names say Chars.
    ''' </summary>
    Public Property MinCharsHeight() As Integer
        Get
            Return _minimumPlateHeight
        End Get
        Set(ByVal value As Integer)
            _minimumPlateHeight = value
        End Set
    End Property

    Public Property MaxCharsHeight() As Integer
        Get
            Return _maximumPlateHeight
        End Get
        Set(ByVal value As Integer)
            _maximumPlateHeight = value
        End Set
    End Property

    Public Property MinGlobalConfidence() As Integer
        Get
            Return _minGlobalConfidence
        End Get
        Set(ByVal value As Integer)
            _minGlobalConfidence = value
        End Set
    End Property

    ''' <summary>
    ''' Backs _multiPlateRecognitionPeriod, which defaults to 750.
    ''' </summary>
    Public Property MPRecognitionPeriod() As Integer
        Get
            Return _multiPlateRecognitionPeriod
        End Get
        Set(ByVal value As Integer)
            _multiPlateRecognitionPeriod = value
        End Set
    End Property

    Public Property OperatingMode() As Integer
        Get
            Return _operatingMode
        End Get
        Set(ByVal value As Integer)
            _operatingMode = value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts zero, but a document saved with zero comes back as 80 after Deserialize.
    ''' </summary>
    Public Property OcrCpuGreed() As Integer
        Get
            Return _ocrCpuGreed
        End Get
        Set(ByVal value As Integer)
            _ocrCpuGreed = value
        End Set
    End Property

    Public Property ImageRotation() As Integer
        Get
            Return _imageRotation
        End Get
        Set(ByVal value As Integer)
            _imageRotation = value
        End Set
    End Property

    Public Property EnableMotionDetection() As Boolean
        Get
            Return _enableMotionDetection
        End Get
        Set(ByVal value As Boolean)
            _enableMotionDetection = value
        End Set
    End Property

    Public Property EnableImageContrastEnhancement() As Boolean
        Get
            Return _enableImageContrastEnhancement
        End Get
        Set(ByVal value As Boolean)
            _enableImageContrastEnhancement = value
        End Set
    End Property

    Public Property EnableMultipleCountriesBalance() As Boolean
        Get
            Return _enableMultipleCountriesBalance
        End Get
        Set(ByVal value As Boolean)
            _enableMultipleCountriesBalance = value
        End Set
    End Property

    Public Property EnableSlantCorrection() As Boolean
        Get
            Return _enableSlantCorrection
        End Get
        Set(ByVal value As Boolean)
            _enableSlantCorrection = value
        End Set
    End Property

    Public Property EnableGPU() As Boolean
        Get
            Return _enableGPU
        End Get
        Set(ByVal value As Boolean)
            _enableGPU = value
        End Set
    End Property

    Public Property OcrDebugMode() As Boolean
        Get
            Return _ocrDebugMode
        End Get
        Set(ByVal value As Boolean)
            _ocrDebugMode = value
        End Set
    End Property
End Class
