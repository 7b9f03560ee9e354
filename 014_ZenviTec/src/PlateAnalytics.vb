Imports SyriRen
Imports MMC

''' <summary>
''' Vehicle analytics over a multi-plate group (readings in arrival order): direction from the
''' plate's path in the image, speed from the calibration, make/model/colour from the MMC service.
''' </summary>
Friend Class PlateAnalytics
    Private _mmc As MMCConnector = Nothing

    ''' <summary>
    ''' From the first reading's box centre to the last's: a mostly sideways path is a lateral
    ''' direction; else down the image is getting closer, up getting farther. UNKNOWN for fewer
    ''' than two readings or no movement.
    ''' </summary>
    Public Function CalculateVehicleDirection(ByVal plates_list As PlateCatchedList) As TypeVehicleDirection
        If plates_list.Count < 2 Then
            Return TypeVehicleDirection.UNKNOWN
        End If
        Dim first As Integer() = plates_list(0).PlatePosition
        Dim last As Integer() = plates_list(plates_list.Count - 1).PlatePosition
        Dim dx As Integer = (last(0) + last(2)) - (first(0) + first(2))
        Dim dy As Integer = (last(1) + last(3)) - (first(1) + first(3))

        If dx = 0 And dy = 0 Then
            Return TypeVehicleDirection.UNKNOWN
        ElseIf Math.Abs(dx) > Math.Abs(dy) Then
            Return If(dx < 0, TypeVehicleDirection.R2L_OUTBOUND, TypeVehicleDirection.L2R_OUTBOUND)
        End If
        Return If(dy > 0, TypeVehicleDirection.GETTING_CLOSER, TypeVehicleDirection.GETTING_FARTHER)
    End Function

    ''' <summary>
    ''' Speed in km/h along the road, -1 when unknown (speed calculation off, a lateral or unknown
    ''' direction, or no time between the first and last readings). The first three calibration
    ''' values p0, p1, p2 give the road distance in metres at image row y: p0 + p1·y + p2·y².
    ''' </summary>
    Public Function CalculateVehicleSpeed(ByVal plates_list As PlateCatchedList, ByVal direction As TypeVehicleDirection) As Double
        If Not GetCfg.EnableVehicleSpeedCalculation Or (direction <> TypeVehicleDirection.GETTING_CLOSER And direction <> TypeVehicleDirection.GETTING_FARTHER) Then
            Return -1
        End If
        Dim first As PlateCatched = plates_list(0)
        Dim last As PlateCatched = plates_list(plates_list.Count - 1)
        Dim seconds As Double = (last.TimeStamp - first.TimeStamp) / 1000.0
        If seconds <= 0 Then
            Return -1
        End If
        Return 3.6 * Math.Abs(RoadDistance(last) - RoadDistance(first)) / seconds
    End Function

    Private Function RoadDistance(ByVal plate As AlprPlate) As Double
        Dim p As List(Of Double) = GetCfg.SpeedCalibrationValues
        Dim y As Double = (plate.PlatePosition(1) + plate.PlatePosition(3)) / 2.0
        Return p(0) + p(1) * y + p(2) * y * y
    End Function

    ''' <summary>
    ''' Asks the MMC service (MMCCode, MMCURL) about the reading that MMCBestImageZone names (1
    ''' first, 2 central, 3 last) when EnableVehicleMMC is set; a failed request leaves the
    ''' values unchanged.
    ''' </summary>
    Public Sub ProcessMMC(ByVal plates_list As PlateCatchedList, ByRef make As String, ByRef model As String, ByRef color As String)
        If Not GetCfg.EnableVehicleMMC Then
            Return
        End If
        Dim index As Integer = 0
        Select Case GetCfg.MMCBestImageZone
            Case 2
                index = plates_list.Count \ 2
            Case 3
                index = plates_list.Count - 1
        End Select
        Try
            If _mmc Is Nothing Then
                _mmc = New MMCConnector(GetCfg.MMCCode, GetCfg.MMCURL)
            End If
            Dim result As MMCResult = _mmc.DoProcess(plates_list(index))
            If result IsNot Nothing AndAlso result.response(0).labels.Count > 0 Then
                make = result.response(0).labels(0).make
                model = result.response(0).labels(0).model
                color = result.response(0).labels(0).ColorCategory
            End If
        Catch ex As Exception
            TraceLog.AddLog(ZalvinorLogLevel.LOG_WARNING, "ProcessMMC[]: " & ex.Message)
        End Try
    End Sub
End Class
