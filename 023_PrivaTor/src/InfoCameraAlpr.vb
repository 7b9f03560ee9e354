''' <summary>
''' Keeps per-camera plate-read state: the camera's id, description, position index and status, plus
''' a rolling window of at most 100 (timestamp, plate number) tuples. AddPlate drops the oldest
''' tuple once 100 are stored, appends the new one, keeps the whole plate object as the last read
''' and raises a lifetime counter. Because of that counter, GetNumPlatesRead can exceed the stored
''' list's count. GetPlatesStored returns the live list itself, so callers see later additions.
''' GetLastTuplaPlate and GetLastAlprPlate both return Nothing until the first AddPlate call.
''' </summary>
Public Class InfoCameraAlpr

    Public Enum tCameraStatus
        CAMERA_DISCONNECTED = 0
        CAMERA_ON = 1
        CAMERA_OFF = 2
    End Enum

#Region "IMPLEMENTATION"
    Public Class TuplaTimePlate
        Private _plate_number As String
        Private _time_stamp As Long

        Public Sub New(ByVal time_stamp As Long, ByVal plate_number As String)
            _time_stamp = time_stamp
            _plate_number = plate_number
        End Sub

        Public ReadOnly Property TimeStamp() As Long
            Get
                Return _time_stamp
            End Get
        End Property

        Public ReadOnly Property PlateNumber() As String
            Get
                Return _plate_number
            End Get
        End Property
    End Class

    Private _alprDescription As String = ""
    Private _alprId As Integer = 0
    Private _index As Integer = 0
    Private _plates_number As List(Of TuplaTimePlate) = Nothing
    Private _lastPlate As SyriRen.AlprPlate = Nothing
    Private _numPlatesRead As Integer = 0
    Private _status As tCameraStatus = tCameraStatus.CAMERA_OFF

    Public Sub New(ByVal alpr_index As Integer, ByVal alpr_id As Integer, ByVal alpr_description As String, ByVal status As tCameraStatus)
        _index = alpr_index
        _alprId = alpr_id
        _alprDescription = alpr_description
        _status = status

        _plates_number = New List(Of TuplaTimePlate)(100)
    End Sub

    Public ReadOnly Property GetAlprId() As Integer
        Get
            Return _alprId
        End Get
    End Property

    Public Property CameraStatus() As tCameraStatus
        Get
            Return _status
        End Get
        Set(ByVal value As tCameraStatus)
            _status = value
        End Set
    End Property

    'adds a plate to the alpr
    Public Sub AddPlate(ByVal plate As SyriRen.AlprPlate)
        If _plates_number.Count = 100 Then
            _plates_number.RemoveAt(0)
        End If

        _plates_number.Add(New TuplaTimePlate(plate.TimeStamp, plate.PlateNumber))
        _lastPlate = plate
        _numPlatesRead += 1
    End Sub

    Public ReadOnly Property GetNumPlatesRead() As Integer
        Get
            Return _numPlatesRead
        End Get
    End Property

    Public ReadOnly Property GetPlatesStored() As List(Of TuplaTimePlate)
        Get
            Return _plates_number
        End Get
    End Property

    Public Property AlprDescription() As String
        Get
            Return _alprDescription
        End Get
        Set(ByVal value As String)
            _alprDescription = value
        End Set
    End Property

    Public Property AlprIndex() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property

    Public Function GetLastAlprPlate() As SyriRen.AlprPlate
        Return _lastPlate
    End Function

    Public Function GetLastTuplaPlate() As TuplaTimePlate
        If _plates_number IsNot Nothing AndAlso _plates_number.Count > 0 Then
            Return _plates_number(_plates_number.Count - 1)
        Else
            Return Nothing
        End If
    End Function
#End Region
End Class
