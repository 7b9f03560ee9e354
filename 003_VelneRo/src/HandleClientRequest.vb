Imports System.Net.Sockets
Imports System.Threading

Class HandleClientRequest 'Handle that a new connection was done
    Public Sub New(ByVal clientConnected As TcpClient)
        _cntAppender = 0
        _clientSocket = clientConnected
    End Sub

    ''' <summary>
    ''' Starts reading from the connected client
    ''' </summary>
    Public Sub StartClient()
        _networkStream = _clientSocket.GetStream()
        WaitForRequest()
    End Sub

    ''' <summary>
    ''' Here the connect request is accepted
    ''' </summary>
    Private Sub WaitForRequest()
        Dim buffer_rcv As [Byte]() = New [Byte](_clientSocket.ReceiveBufferSize) {}

        'Set as asynchronous call for reading
        If _clientSocket.Connected Then
            Try
                _networkStream.BeginRead(buffer_rcv, 0, buffer_rcv.Length, AddressOf ReadCallback, buffer_rcv)
            Catch ex As Exception
                'Connection reset or aborted ->close it
                _networkStream.Close()
                _clientSocket.Close()
            End Try
        Else
            _networkStream.Close()
            _clientSocket.Close()
            Return
        End If
    End Sub

    ''' <summary>
    ''' Specific method for asynchronous read
    ''' </summary>
    ''' <param name="result"></param>
    Private Sub ReadCallback(ByVal result As IAsyncResult)
        Dim read As Integer
        Try
            read = _clientSocket.GetStream().EndRead(result)
        Catch ex As Exception
            'Connection reset or aborted ->close it
            _networkStream.Close()
            _clientSocket.Close()
            Return
        End Try

        'Connection closed?
        If read = 0 Then
            _networkStream.Close()
            _clientSocket.Close()

            'End of connection ->close the thread
            If _cntAppender > 0 Then
                'Enqueue the last packet
                SyncLock _locker
                    _dataDispatch.Enqueue(New MsgDispatchData(_content, _cntAppender))
                End SyncLock
            End If

            Return
        End If

        'Data still conected
        If _cntAppender + read >= MAX_INCOMING_BUFFER Then
            'Error: too much packets in a single response
            'Stop reading from this connection
            _networkStream.Close()
            _clientSocket.Close()
            Return
        End If

        'Copy data in content buffer
        Array.Copy(DirectCast(result.AsyncState, [Byte]()), 0, _content, _cntAppender, read)
        _cntAppender += read
        WaitForRequest()
    End Sub

    'The information dispatcher
    Public Shared _dataDispatch As Queue(Of MsgDispatchData) = New Queue(Of MsgDispatchData)

    'Client socket
    Private _clientSocket As TcpClient

    'The synchronizer
    Public Shared _locker As Object = New Object()

    'Stream manager
    Private _networkStream As NetworkStream = Nothing

    '1 Megabytes buffer for incoming datagrams
    Private Shared MAX_INCOMING_BUFFER As Integer = 1024 * 1024
    Private _cntAppender As Integer = 0

    'Incoming data container
    Private _content As Byte() = New [Byte](MAX_INCOMING_BUFFER) {}
End Class
