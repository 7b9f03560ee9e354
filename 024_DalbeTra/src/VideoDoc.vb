Imports TorneRo

''' <summary>
''' Settings for one video source. The copy constructor and Equals each list every field, and Clone
''' goes through the copy constructor, so a new field must be added to both.
''' </summary>
<Serializable()>
Public Class VideoDoc

  Implements ICloneable
  Implements IEquatable(Of VideoDoc)

  ''' <summary>
  ''' Equals compares the context, so two sources with identical settings under VIDEO_ALPR and
  ''' VIDEO_ENVIRONMENT are unequal; members take the values 0 and 1 in declaration order.
  ''' </summary>
  Public Enum EnumVideoContext
    VIDEO_ALPR
    VIDEO_ENVIRONMENT
  End Enum

  ''' <summary>
  ''' Only the context and enabled flag come from the caller; every other field gets a fixed
  ''' default, so two sources built with the same arguments compare equal, e.g. New(VIDEO_ALPR,
  ''' True).Equals(New(VIDEO_ALPR, True)) is True, while changing enabled to False makes it False.
  ''' </summary>
  Public Sub New(ByVal video_context As EnumVideoContext, ByVal enabled As Boolean)
    _videoContext = video_context
    ' The default source is set by number, so renumbering EnumSourceType changes it.
    _videoSource = CType(27, EnumSourceType)
    ' String fields start as "" rather than Nothing, so callers can use String members such as
    ' Length on a fresh instance without a null check.
    _connectionURL = ""
    _cameraID = ""
    _videoFileName = ""
    _cameraIP = "192.168.10.10"
    _port = 554
    _user = ""
    _password = ""
    ' A new source starts at 640 by 480 and 10 frames per second over RTSP on codec channel 1.
    _res_x = 640
    _res_y = 480
    _fps = 10
    _stream_protocol = EnumStreamProtocol.STREAM_RTSP
    _codec_channel = 1
    _enabled = enabled
    _description = "Video Description"
  End Sub

  ''' <summary>
  ''' Every field is a string, number, Boolean or enum, so the copy shares nothing mutable with obj.
  ''' </summary>
  Public Sub New(ByVal obj As VideoDoc)
    ' obj must not be Nothing, since reading its first field would throw a NullReferenceException.
    _videoContext = obj._videoContext
    _videoSource = obj._videoSource
    _connectionURL = obj._connectionURL
    _cameraID = obj._cameraID
    _videoFileName = obj._videoFileName
    _cameraIP = obj._cameraIP
    _port = obj._port
    _user = obj._user
    _password = obj._password
    _res_x = obj._res_x
    _res_y = obj._res_y
    _fps = obj._fps
    _stream_protocol = obj._stream_protocol
    _codec_channel = obj._codec_channel
    _enabled = obj._enabled
    _description = obj._description
  End Sub

  Public Function Clone() As Object Implements ICloneable.Clone
    ' The caller gets an Object and must cast it back to VideoDoc. The copy passes the typed
    ' Equals against the original but is a separate reference.
    Dim obj As New VideoDoc(Me)
    Return obj
  End Function

  ''' <summary>
  ''' other must not be Nothing. The VB = operator treats a Nothing string as equal to "", so those
  ''' two compare equal here. Only this typed overload is defined. Object.Equals and GetHashCode are
  ''' not overridden, so a call through Object compares references.
  ''' </summary>
  Public Overloads Function Equals(ByVal other As VideoDoc) As Boolean Implements IEquatable(Of VideoDoc).Equals

    ' Fields are checked in declaration order, and the first mismatch returns False; for example,
    ' two sources differing only in fps, 10 against 15, pass every earlier check and stop at the
    ' fps line.
    Dim other_video As VideoDoc = other
    If Not (_videoContext = other_video._videoContext) Then Return False
    If Not (_videoSource = other_video._videoSource) Then Return False
    ' String fields use the VB = operator, whose case sensitivity follows the Option Compare
    ' setting in force for this file.
    If Not (_connectionURL = other_video._connectionURL) Then Return False
    If Not (_cameraID = other_video._cameraID) Then Return False
    If Not (_videoFileName = other_video._videoFileName) Then Return False
    If Not (_cameraIP = other_video._cameraIP) Then Return False
    If Not (_port = other_video._port) Then Return False
    If Not (_user = other_video._user) Then Return False
    If Not (_password = other_video._password) Then Return False
    If Not (_res_x = other_video._res_x) Then Return False
    If Not (_res_y = other_video._res_y) Then Return False
    If Not (_fps = other_video._fps) Then Return False
    If Not (_stream_protocol = other_video._stream_protocol) Then Return False
    If Not (_codec_channel = other_video._codec_channel) Then Return False
    If Not (_enabled = other_video._enabled) Then Return False
    If Not (_description = other_video._description) Then Return False

    ' Reached only when all sixteen fields match.
    Return True
  End Function

  ''' <summary>
  ''' Like every property below, this one reads and writes its backing field directly, with no check
  ''' and no change notification.
  ''' </summary>
  Public Property VideoEnabled() As Boolean
    Get
      Return _enabled
    End Get
    Set(ByVal value As Boolean)
      _enabled = value
    End Set
  End Property

  Public Property VideoCodecChannel() As Integer
    Get
      Return _codec_channel
    End Get
    Set(ByVal value As Integer)
      _codec_channel = value
    End Set
  End Property

  Public Property VideoStreamProtocol() As EnumStreamProtocol
    Get
      Return _stream_protocol
    End Get
    Set(ByVal value As EnumStreamProtocol)
      _stream_protocol = value
    End Set
  End Property

  ''' <summary>
  ''' Any Integer is stored as given, including zero or negative values; no range is enforced here
  ''' or in the constructor.
  ''' </summary>
  Public Property VideoFPS() As Integer
    Get
      Return _fps
    End Get
    Set(ByVal value As Integer)
      _fps = value
    End Set
  End Property

  Public Property VideoResolutionY() As Integer
    Get
      Return _res_y
    End Get
    Set(ByVal value As Integer)
      _res_y = value
    End Set
  End Property

  Public Property VideoResolutionX() As Integer
    Get
      Return _res_x
    End Get
    Set(ByVal value As Integer)
      _res_x = value
    End Set
  End Property

  ''' <summary>
  ''' The password is held and returned as plain text, and Equals compares it, so two sources
  ''' differing only in password are unequal.
  ''' </summary>
  Public Property CameraPassword() As String
    Get
      Return _password
    End Get
    Set(ByVal value As String)
      _password = value
    End Set
  End Property

  Public Property CameraUser() As String
    Get
      Return _user
    End Get
    Set(ByVal value As String)
      _user = value
    End Set
  End Property

  ''' <summary>
  ''' Any Integer is accepted; the constructor default is 554.
  ''' </summary>
  Public Property CameraPortNumber() As Integer
    Get
      Return _port
    End Get
    Set(ByVal value As Integer)
      _port = value
    End Set
  End Property

  Public Property CameraIP() As String
    Get
      Return _cameraIP
    End Get
    Set(ByVal value As String)
      _cameraIP = value
    End Set
  End Property

  Public Property VideoFileName() As String
    Get
      Return _videoFileName
    End Get
    Set(ByVal value As String)
      _videoFileName = value
    End Set
  End Property

  Public Property CameraID() As String
    Get
      Return _cameraID
    End Get
    Set(ByVal value As String)
      _cameraID = value
    End Set
  End Property

  Public Property ConnectionURL() As String
    Get
      Return _connectionURL
    End Get
    Set(ByVal value As String)
      _connectionURL = value
    End Set
  End Property

  ''' <summary>
  ''' Setting this replaces the numeric default chosen in the constructor.
  ''' </summary>
  Public Property VideoSource() As EnumSourceType
    Get
      Return _videoSource
    End Get
    Set(ByVal value As EnumSourceType)
      _videoSource = value
    End Set
  End Property

  Public Property VideoDescription() As String
    Get
      Return _description
    End Get
    Set(ByVal value As String)
      _description = value
    End Set
  End Property

  ''' <summary>
  ''' The context can be changed after construction, which changes Equals results against copies
  ''' made earlier.
  ''' </summary>
  Public Property VideoContext() As EnumVideoContext
    Get
      Return _videoContext
    End Get
    Set(ByVal value As EnumVideoContext)
      _videoContext = value
    End Set
  End Property

  ''' <summary>
  ''' Because the class is marked Serializable, the runtime formatters store these private fields by
  ''' name, so renaming one stops previously stored data from filling it.
  ''' </summary>
  Private _videoContext As EnumVideoContext

  Private _videoSource As EnumSourceType

  Private _connectionURL As String

  Private _cameraID As String

  Private _videoFileName As String

  Private _cameraIP As String

  Private _port As Integer

  Private _user As String

  Private _password As String

  Private _res_x As Integer

  Private _res_y As Integer

  Private _fps As Integer

  Private _stream_protocol As EnumStreamProtocol

  Private _codec_channel As Integer

  Private _enabled As Boolean

  ''' <summary>
  ''' Starts as "Video Description", not empty, and is compared by Equals like every other field.
  ''' </summary>
  Private _description As String
End Class
