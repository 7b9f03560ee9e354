''' <summary>
''' Aggregates plate reads across cameras: a dictionary keyed by camera id holds each
''' InfoCameraAlpr, and a list keeps the latest 100 plates in arrival order. AddCamera numbers
''' cameras by how many were added before, and GetAlprIdFromIndex maps a number back by walking the
''' dictionary's values in enumeration order. AddPlate raises the total, then hands the Clone()
''' result to the camera found by AlprId and to the shared list; an unregistered id throws inside
''' the Try, so the total rises but nothing is stored. GetPlateFromTimeStamp returns the Clone()
''' result of the first match, while GetPlate and GetLastPlate return stored objects.
''' </summary>
Public Class InfoSystemAlpr
    Private _plates As List(Of SyriRen.AlprPlate)
    Private _pairIdInfo As Dictionary(Of Integer, InfoCameraAlpr)
    Private _totalPlates As Integer = 0

#Region "IMPLEMENTATION"
    Public Sub New()
        _plates = New List(Of SyriRen.AlprPlate)(100)
        _pairIdInfo = New Dictionary(Of Integer, InfoCameraAlpr)
    End Sub

    Public Sub AddCamera(ByVal alpr_id As Integer, ByVal alpr_description As String, ByVal camera_status As InfoCameraAlpr.tCameraStatus)
        Dim info As New InfoCameraAlpr(_pairIdInfo.Count, alpr_id, alpr_description, camera_status)
        _pairIdInfo.Add(alpr_id, info)
    End Sub

    Public ReadOnly Property GetNumCameras As Integer
        Get
            Return _pairIdInfo.Count
        End Get
    End Property

    'numero de camaras activadas
    Public Function GetNumRunnersOn() As Integer
        Dim num_on_cameras As Integer = 0

        For Each item As InfoCameraAlpr In _pairIdInfo.Values
            If (item.CameraStatus <> InfoCameraAlpr.tCameraStatus.CAMERA_OFF) Then
                num_on_cameras += 1
            End If
        Next

        Return num_on_cameras
    End Function

    Public Sub Clear()
        _totalPlates = 0
        _plates.Clear()
        _pairIdInfo.Clear()
    End Sub

    Public Sub ClearPlatesOnly()
        _plates.Clear()
    End Sub

    Public ReadOnly Property GetTotalPlatesRead As Integer
        Get
            Return _totalPlates
        End Get
    End Property

    'Add an alpr plate
    Public Sub AddPlate(ByVal alpr_plate As SyriRen.AlprPlate)
        Dim alpr_plate_alocate As SyriRen.AlprPlate = CType(alpr_plate.Clone(), SyriRen.AlprPlate)
        Try
            _totalPlates += 1
            _pairIdInfo.Item(alpr_plate.AlprId).AddPlate(alpr_plate_alocate)

            If _plates.Count = 100 Then
                _plates.RemoveAt(0)
            End If

            _plates.Add(alpr_plate_alocate)
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetAlprCamera(ByVal alpr_id As Integer, ByVal index As Integer) As InfoCameraAlpr
        Try
            If alpr_id <> -1 Then
                Return _pairIdInfo.Item(alpr_id)
            ElseIf index <> -1 Then
                Dim alpr_id2 = GetAlprIdFromIndex(index)
                If alpr_id2 <> -1 Then
                    Return _pairIdInfo.Item(alpr_id2)
                End If
            End If
        Catch ex As KeyNotFoundException
        End Try

        Return Nothing
    End Function

    Public ReadOnly Property GetLastPlate As SyriRen.AlprPlate
        Get
            If _plates.Count > 0 Then
                Return _plates(_plates.Count - 1)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property GetLastPlateIndex As Integer
        Get
            If _plates.Count > 0 Then
                Return _plates.Count - 1
            Else
                Return -1
            End If
        End Get
    End Property

    Default Public ReadOnly Property GetPlateFromTimeStamp(ByVal time_stamp As Long) As SyriRen.AlprPlate
        Get
            For Each plate As SyriRen.AlprPlate In _plates
                If plate.TimeStamp = time_stamp Then
                    Return CType(plate.Clone(), SyriRen.AlprPlate)
                End If
            Next

            Return Nothing
        End Get
    End Property

    Public ReadOnly Property GetPlate(ByVal index As Integer) As SyriRen.AlprPlate
        Get
            If index >= 0 And index < _plates.Count Then
                Return _plates(index)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property GetCameraDescription(ByVal alpr_id As Integer) As String
        Get
            Return _pairIdInfo.Item(alpr_id).AlprDescription
        End Get
    End Property

    'get an alprid from index
    Public Function GetAlprIdFromIndex(ByVal index As Integer) As Integer
        Dim index_i As Integer = 0

        For Each item As InfoCameraAlpr In _pairIdInfo.Values
            If index = index_i Then
                Return item.GetAlprId
            End If

            index_i += 1
        Next

        Return -1
    End Function
#End Region
End Class
