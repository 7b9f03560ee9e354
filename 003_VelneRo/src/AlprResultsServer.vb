Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class AlprResultsServer
    'Constructor
    Public Sub New(ByVal on_new_plate As OnNewPlateDelegate, ByVal on_error_alpr_server As OnErrorAlprServer)
        _procNewPlate = on_new_plate
        _procError = on_error_alpr_server
    End Sub

    Public ReadOnly Property IsOn() As Boolean
        Get
            Return _listener IsNot Nothing
        End Get
    End Property

    Public Sub Start(ByVal port_number As Integer)
        Try
            _portNumber = port_number
            _listener = New TcpListener(New IPEndPoint(IPAddress.Any, port_number))
            _listener.Start()

            'Start the dispatcher
            _dispatcher = New Thread(AddressOf OnMessageDispatcher)

            'Start listener and dispatcher
            _dispatcher.Start()
        Catch ex As System.Exception
            If _procError IsNot Nothing Then
                _procError("AlprResultsServer Error: " + ex.Message)
            End If
            Return
        End Try

        'Start asynchronous mode for accepting connections
        WaitForClientConnect()
    End Sub

    'Close the dispatcher thread & Shutdown
    Public Sub Shutdown()
        'Close the dispatcher
        If _dispatcher IsNot Nothing Then
            'Interrupt
            _dispatcher.Interrupt()

            'Wait for terminate, otherwise kill it
            If Not _dispatcher.Join(10000) Then
                '10 Seconds timeout
                _dispatcher.Abort()
            End If
        End If

        Try
            'Close the listener
            If _listener IsNot Nothing Then
                _listener.Stop()
            End If
        Catch ex As System.Exception
            If _procError IsNot Nothing Then
                _procError("AlprResultsServer Error: " + ex.Message)
            End If
        Finally
            _dispatcher = Nothing
            _listener = Nothing
        End Try
    End Sub

    Private Sub WaitForClientConnect()
        'Beginning to listen on the server connection
        ' ReSharper disable once ImplicitlyCapturedClosureWarning
        _listener.BeginAcceptTcpClient(AddressOf OnClientConnect, New Object())
    End Sub

    ''' <summary>
    ''' Callback implementation
    ''' </summary>
    ''' <param name="asyn"></param>
    Private Sub OnClientConnect(ByVal asyn As IAsyncResult)
        Try
            If _listener Is Nothing Then
                Return
            End If

            Dim socket As TcpClient = _listener.EndAcceptTcpClient(asyn)
            ' Start the new user in a new context (in this newly created thread)
            Dim client_request As HandleClientRequest = New HandleClientRequest(socket)
            client_request.StartClient()
        Catch ex As SocketException
            If _procError IsNot Nothing Then
                _procError("AlprResultsServer Error accepting TCP connection: " + ex.Message)
            End If
            Return
        Catch ex As ObjectDisposedException
            _listener = Nothing
            ' This exception comes from listener being destroyed
            Return
        Catch ex As System.Exception
            If _procError IsNot Nothing Then
                _procError("AlprResultsServer ErrorSocket server listener is OFF: " + ex.Message)
            End If

            _listener = Nothing
            ' This exception comes from listener being destroyed
            Return
        End Try

        ' Wait for a new connection request..
        WaitForClientConnect()
    End Sub

    Private Sub OnMessageDispatcher()
        Dim data As MsgDispatchData = Nothing
        Dim alpr_plate_result As AlprPlateResult = New AlprPlateResult()

        While True
            'Takes a connection enqued and parse it creating thrads to managed clients
            SyncLock HandleClientRequest._locker
                data = Nothing
                If HandleClientRequest._dataDispatch.Count > 0 Then
                    data = HandleClientRequest._dataDispatch.Dequeue()
                End If
            End SyncLock

            Try
                If data IsNot Nothing Then
                    ' Deserialize plate data information and call a callback method (one message/one object)
                    If alpr_plate_result.Decode(data.GetData, data.GetDataLength) Then
                        ' Is it a plate result?
                        Select Case alpr_plate_result.GetMessageType
                            Case 12238352
                                If _procNewPlate IsNot Nothing Then
                                    'Call the delegate with the data
                                    _procNewPlate(alpr_plate_result)
                                End If

                                Exit Select
                        End Select
                    Else
                        ' Unknown/unmanaged message type code received
                    End If
                End If

                'Don't eat out too much cpu time (if needed, better time sleeping)
                Thread.Sleep(WAIT_DATA_DISPATCHER_IDLE)
            Catch empty As ThreadInterruptedException
                'This thread has to be closed (Shutdown is invoked somewhere)
                Exit While
            Catch ex As System.Exception
                'Manage exception from Dispatcher thread
                MsgBox("Exception caught deserializing ZalvinorALPR results: " + ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End While
    End Sub

    'Listener for clients
    Private _listener As TcpListener = Nothing

    Private _portNumber As Integer = -1

    'Delegates for messaging
    Public Delegate Sub OnNewPlateDelegate(alpr_plate As AlprPlateResult)
    Public Delegate Sub OnErrorAlprServer(err_msg As String)

    Private _procNewPlate As OnNewPlateDelegate = Nothing
    Private _procError As OnErrorAlprServer = Nothing

    'Thread for dispatching received messages
    Private _dispatcher As Thread = Nothing

    'Waiting data dispatcher
    Private Shared WAIT_DATA_DISPATCHER_IDLE As Integer = 100
End Class
