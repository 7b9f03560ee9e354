Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' The launcher's master configuration: camera groups of ALPR files, the current group and the
''' options. Kept in the master file (evronor_plates_alpr_files.bin) as a binary serialization.
''' </summary>
<Serializable()>
Public Class AppConfig
    Implements ICloneable

    Public Enum tDisplayFps
        FPS_LOW = 0
        FPS_MEDIUM = 1
        FPS_HIGH = 2
    End Enum

    Private _groups As New List(Of CamerasGroup)
    Private _currentGroup As Integer = 0

    Public Property AutoStart As Boolean = False
    Public Property BeepOnPlateRead As Boolean = False
    Public Property HiddenMode As Boolean = False
    Public Property ReconnectVideo As Boolean = True
    Public Property DisplayFps As tDisplayFps = tDisplayFps.FPS_LOW

    ''' <summary>
    ''' Nothing when the file cannot be read as a master file.
    ''' </summary>
    Public Shared Function LoadMasterConfigFile(ByVal file_name As String) As AppConfig
        Try
            Using stream As New FileStream(file_name, FileMode.Open, FileAccess.Read)
                Return CType(New BinaryFormatter().Deserialize(stream), AppConfig)
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Sub SaveConfigFile(ByVal file_name As String)
        Using stream As New FileStream(file_name, FileMode.Create, FileAccess.Write)
            Call New BinaryFormatter().Serialize(stream, Me)
        End Using
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim copy As AppConfig = CType(MemberwiseClone(), AppConfig)
        copy._groups = _groups.Select(Function(g) CType(g.Clone(), CamerasGroup)).ToList()
        Return copy
    End Function

    ''' <summary>
    ''' The live list: groups added or removed through it are the configuration's.
    ''' </summary>
    Public ReadOnly Property GetGroups() As List(Of CamerasGroup)
        Get
            Return _groups
        End Get
    End Property

    Public ReadOnly Property TotalGroups() As Integer
        Get
            Return _groups.Count
        End Get
    End Property

    Public Function GetCurrentGroup() As CamerasGroup
        Return If(_currentGroup < _groups.Count, _groups(_currentGroup), Nothing)
    End Function

    Public Function LoadFirstGroup() As CamerasGroup
        _currentGroup = 0
        Return GetCurrentGroup()
    End Function

    ''' <summary>
    ''' The group after the current one, back to the first after the last.
    ''' </summary>
    Public Function LoadNextGroup() As CamerasGroup
        _currentGroup = If(_currentGroup + 1 < _groups.Count, _currentGroup + 1, 0)
        Return GetCurrentGroup()
    End Function

    ''' <summary>
    ''' The number of ALPR files of the current group.
    ''' </summary>
    Public Function GetNumAlprFiles() As Integer
        Return If(GetCurrentGroup()?.GetNumFiles, 0)
    End Function

    ''' <summary>
    ''' The ALPR file at index in the current group.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As String
        Get
            Return GetCurrentGroup()?.GetAlprFile(index)
        End Get
    End Property
End Class
