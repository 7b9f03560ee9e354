' Wraps a high-accuracy GeoCoordinateWatcher behind IGps. Initialize starts it and subscribes
' OnPositionChanged, which stores each known fix in the fields under a lock, and GetPosition
' copies that stored fix out to callers. Shutdown stops and drops the watcher, after which
' GetPosition reports no fix. The stored fix counts only after a known location has arrived, and
' an unknown location invalidates it again.
Imports System.Runtime.InteropServices
Imports System.Device.Location
<Guid("0490b147-FaA2-4309-A4a8-9133D2F962D0"), ClassInterface(ClassInterfaceType.None)> _
Public Class CGps
    Implements IGps

    Private WithEvents myGeoWatcher As GeoCoordinateWatcher = Nothing

    Private _time_stamp As Long = 0 ' Time stamp of the GPS signal. Number in millisecs consist of number of 100 nano secs from 1st Jan of 1970
    Private _latitude As Double = 0.0
    Private _longitude As Double = 0.0
    Private _speed As Double = 0.0 ' in KMs
    Private _course As Double = 0.0   ' In degrees 0 = North - 90 East - 180 South - 270 West
    Private _altitude As Double = 0.0
    Private _setOnce As Boolean = False
    ''' <summary>
    ''' Shared, so every CGps instance uses the same lock, which guards the fix written by the event
    ''' handler and read by GetPosition.
    ''' </summary>
    Private Shared _locker As New Object()


    Public Function Initialize() As Integer Implements IGps.Initialize

        Dim result As Integer = 1

        Try
            Me.myGeoWatcher = New Device.Location.GeoCoordinateWatcher(Device.Location.GeoPositionAccuracy.High)

            Dim permission As GeoPositionPermission = Me.myGeoWatcher.Permission

            ' A denied permission throws so the Catch turns it into a result of 0, the same result
            ' as any failure while creating the watcher.
            If permission = GeoPositionPermission.Denied Then

                ' Throws an exception to avoid starting the system
                Throw New Exception()

            Else

                ' The handler is attached before Start so positions reported once the watcher runs
                ' reach the stored fix.
                AddHandler Me.myGeoWatcher.PositionChanged, AddressOf Me.OnPositionChanged
                Me.myGeoWatcher.Start()

            End If
        Catch ex As Exception

            result = 0

        End Try

        Return result

    End Function

    Public Sub Shutdown() Implements IGps.Shutdown

        Try

            Me.myGeoWatcher.Stop()
            Me.myGeoWatcher.Dispose()

        Catch
        Finally

            ' Runs even when Stop or Dispose threw, including when no watcher was ever created, so
            ' later GetPosition calls return False.
            Me.myGeoWatcher = Nothing

        End Try

    End Sub

    Public Function GetPosition(ByRef time_stamp As Long, ByRef latitude As Double, ByRef longitude As Double, ByRef speed As Double, ByRef altitude As Double, ByRef course As Double) As Boolean Implements IGps.GetPosition
        If (Me.myGeoWatcher Is Nothing) Then

            Return False

        End If

        If (Me.myGeoWatcher.Permission = GeoPositionPermission.Denied) Then

            Return False

        End If

        SyncLock (_locker)

            ' Before the first known fix, or after an unknown one, False is returned and the ByRef
            ' outputs keep the values the caller passed in.
            If Not Me._setOnce Then

                Return False
            End If

            time_stamp = Me._time_stamp
            latitude = Me._latitude
            longitude = Me._longitude
            altitude = Me._altitude
            speed = Me._speed
            course = _course

        End SyncLock

        Return True

    End Function

    Protected Sub OnPositionChanged(ByVal sender As Object, ByVal e As GeoPositionChangedEventArgs(Of GeoCoordinate))

        SyncLock (_locker)

            If (Me.myGeoWatcher Is Nothing) Then

                Return

            End If

            If Me.myGeoWatcher.Position.Location.IsUnknown Then

                Me._setOnce = False
                Return

            End If

            _course = Me.myGeoWatcher.Position.Location.Course

            ' A course of 360 is folded to 0 so North has a single value.
            If _course = 360 Then

                _course = 0

            End If

            Me._setOnce = True
            Me._latitude = Me.myGeoWatcher.Position.Location.Latitude
            Me._longitude = Me.myGeoWatcher.Position.Location.Longitude

            ' Timestamp ticks divided by 10000 give milliseconds, the same unit as the plate time
            ' stamps used elsewhere.
            Me._time_stamp = Me.myGeoWatcher.Position.Timestamp.Ticks \ 10000
            ' Speed arrives in metres per second and times 3.6 gives km/h, so 10 m/s becomes 36.
            Me._speed = Me.myGeoWatcher.Position.Location.Speed * 3.6
            Me._altitude = Me.myGeoWatcher.Position.Location.Altitude

        End SyncLock

    End Sub

End Class
