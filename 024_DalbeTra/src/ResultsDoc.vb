''' <summary>
''' Holds the settings for publishing results: saving to a directory, a port number, a TCP/IP
''' target, and HTTP XML and JSON targets that each have an enable flag, a camera id and a URL. The
''' copy constructor copies all twelve fields one by one, and Clone is built on it. Equals compares
''' the same twelve fields in order and stops at the first difference. A new field therefore has to
''' be added to the copy constructor and to Equals, or clones and comparisons will silently ignore
''' it.
''' </summary>
<Serializable()>
Public Class ResultsDoc
    Implements System.ICloneable
    Implements IEquatable(Of ResultsDoc)

    ''' <summary>
    ''' By default saving is off and the directory is empty; every default here applies until a
    ''' setter is called.
    ''' </summary>
    Private _enableSaveResults As Boolean = False
    Private _resultsDirectory As String = ""

    ''' <summary>
    ''' Defaults to port 17999.
    ''' </summary>
    Private _vaxalprPortNumber As Integer = 17999

    Private _enablePublishTcpIp As Boolean = False
    Private _tcpIpAddress As String = ""
    ''' <summary>
    ''' Defaults to port 9000.
    ''' </summary>
    Private _tcpIpPortNumber As Integer = 9000

    Private _enablehHttpXML As Boolean = False
    Private _cameraIdHttpXML As String = ""
    Private _urlHttpXML As String = ""

    Private _enablehHttpJSON As Boolean = False
    Private _cameraIdHttpJSON As String = ""
    Private _urlHttpJSON As String = ""

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies field by field from obj, so passing Nothing throws on the first read. Strings are
    ''' immutable, so sharing their references between the copies is harmless.
    ''' </summary>
    Public Sub New(ByVal obj As ResultsDoc)
        With obj
            _enableSaveResults = ._enableSaveResults
            _resultsDirectory = ._resultsDirectory
            _vaxalprPortNumber = ._vaxalprPortNumber
            _enablePublishTcpIp = ._enablePublishTcpIp
            _tcpIpAddress = ._tcpIpAddress
            _tcpIpPortNumber = ._tcpIpPortNumber
            _enablehHttpXML = ._enablehHttpXML
            _cameraIdHttpXML = ._cameraIdHttpXML
            _urlHttpXML = ._urlHttpXML
            _enablehHttpJSON = ._enablehHttpJSON
            _cameraIdHttpJSON = ._cameraIdHttpJSON
            _urlHttpJSON = ._urlHttpJSON
        End With
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The copy is returned as Object, so callers must cast it back to ResultsDoc.
        Clone = New ResultsDoc(Me)
    End Function

    ''' <summary>
    ''' This overload satisfies IEquatable, so generic collections that use EqualityComparer(Of
    ''' ResultsDoc).Default compare field by field. The Object overload inherited from the base
    ''' class still compares references. A Nothing argument throws.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As ResultsDoc) As Boolean Implements IEquatable(Of ResultsDoc).Equals
        With other
            If _enableSaveResults <> ._enableSaveResults Then GoTo Not_equals
            ' The VB string operators treat Nothing and "" as equal, so an unset string field
            ' matches an empty one.
            If _resultsDirectory <> ._resultsDirectory Then GoTo Not_equals
            If _vaxalprPortNumber <> ._vaxalprPortNumber Then GoTo Not_equals
            If _enablePublishTcpIp <> ._enablePublishTcpIp Then GoTo Not_equals
            If _tcpIpAddress <> ._tcpIpAddress Then GoTo Not_equals
            If _tcpIpPortNumber <> ._tcpIpPortNumber Then GoTo Not_equals
            If _enablehHttpXML <> ._enablehHttpXML Then GoTo Not_equals
            If _cameraIdHttpXML <> ._cameraIdHttpXML Then GoTo Not_equals
            If _urlHttpXML <> ._urlHttpXML Then GoTo Not_equals
            If _enablehHttpJSON <> ._enablehHttpJSON Then GoTo Not_equals
            If _cameraIdHttpJSON <> ._cameraIdHttpJSON Then GoTo Not_equals
            If _urlHttpJSON <> ._urlHttpJSON Then GoTo Not_equals
        End With
        Equals = True
        Exit Function
' Reached from any single field mismatch.
Not_equals:
        Equals = False
    End Function

    ''' <summary>
    ''' None of these properties validates its input; an empty path or a port of 0 or below is
    ''' stored as given.
    ''' </summary>
    Public Property EnableSaveResults() As Boolean
        Get
            Return _enableSaveResults
        End Get
        Set(ByVal value As Boolean)
            _enableSaveResults = value
        End Set
    End Property

    Public Property ResultsDirectory() As String
        Get
            Return _resultsDirectory
        End Get
        Set(ByVal value As String)
            _resultsDirectory = value
        End Set
    End Property


    Public Property VaxalprPortNumber() As Integer
        Get
            Return _vaxalprPortNumber
        End Get
        Set(ByVal value As Integer)
            _vaxalprPortNumber = value
        End Set
    End Property

    Public Property EnablePublishTcpIp() As Boolean
        Get
            Return _enablePublishTcpIp
        End Get
        Set(ByVal value As Boolean)
            _enablePublishTcpIp = value
        End Set
    End Property

    Public Property TcpIpAddress() As String
        Get
            Return _tcpIpAddress
        End Get
        Set(ByVal value As String)
            _tcpIpAddress = value
        End Set
    End Property

    Public Property TcpIpPortNumber() As Integer
        Get
            Return _tcpIpPortNumber
        End Get
        Set(ByVal value As Integer)
            _tcpIpPortNumber = value
        End Set
    End Property


    Public Property EnablehHttpXML() As Boolean
        Get
            Return _enablehHttpXML
        End Get
        Set(ByVal value As Boolean)
            _enablehHttpXML = value
        End Set
    End Property

    Public Property CameraIdHttpXML() As String
        Get
            Return _cameraIdHttpXML
        End Get
        Set(ByVal value As String)
            _cameraIdHttpXML = value
        End Set
    End Property

    Public Property UrlHttpXML() As String
        Get
            Return _urlHttpXML
        End Get
        Set(ByVal value As String)
            _urlHttpXML = value
        End Set
    End Property

    Public Property EnablehHttpJSON() As Boolean
        Get
            Return _enablehHttpJSON
        End Get
        Set(ByVal value As Boolean)
            _enablehHttpJSON = value
        End Set
    End Property

    Public Property CameraIdHttpJSON() As String
        Get
            Return _cameraIdHttpJSON
        End Get
        Set(ByVal value As String)
            _cameraIdHttpJSON = value
        End Set
    End Property

    Public Property UrlHttpJSON() As String
        Get
            Return _urlHttpJSON
        End Get
        Set(ByVal value As String)
            _urlHttpJSON = value
        End Set
    End Property

End Class
