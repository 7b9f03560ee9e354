Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' Test helper: a loopback listener on a free port that takes connections one at a time and
''' reads each to its end.
''' </summary>
Friend Class LoopbackReceiver
    Implements IDisposable

    Private ReadOnly _listener As New TcpListener(IPAddress.Loopback, 0)
    Private _accept As Task(Of TcpClient)

    Public Sub New()
        _listener.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(_listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ''' <summary>
    ''' True when a connection comes within timeout ms; Receive then reads that one.
    ''' </summary>
    Public Function Connects(timeout As Integer) As Boolean
        If _accept Is Nothing Then _accept = _listener.AcceptTcpClientAsync()
        Return _accept.Wait(timeout)
    End Function

    Public Function Receive(Optional timeout As Integer = 10000) As Byte()
        Assert.True(Connects(timeout), "no connection")
        Dim accept = _accept
        _accept = Nothing
        Using client = accept.Result, data As New MemoryStream()
            client.GetStream().ReadTimeout = 10000
            client.GetStream().CopyTo(data)
            Return data.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' A port that nothing listens on once this returns.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Using receiver As New LoopbackReceiver()
            Return receiver.Port
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Stop()
    End Sub
End Class
