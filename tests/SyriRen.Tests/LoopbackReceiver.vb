Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' Test helper: a loopback listener on a free port that takes one connection and reads it to its end.
''' </summary>
Friend Class LoopbackReceiver
    Implements IDisposable

    Private ReadOnly _listener As New TcpListener(IPAddress.Loopback, 0)

    Public Sub New()
        _listener.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(_listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Function Receive() As Byte()
        Dim accept = _listener.AcceptTcpClientAsync()
        Assert.True(accept.Wait(10000), "no connection")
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
