Option Explicit Off
Imports SyriRen
Friend Class ResultsRemote

#Region "Constants"

#End Region

#Region "Private Members"

    Private _port As Integer = 0
    Private _ip As String
    Private _bSockets As Boolean = False
    Private _engine_id As Integer = 0

#End Region

#Region "Public Methods"

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Witha  server port and IP address specified, create communication sockets to the output endpoint
    ''' </summary>
    ''' <param name="port_number">The server port number where to connect</param>
    ''' <param name="ip_address">The server IP address where to connect</param>
    ''' <returns>A boolean type: TRUE if no errors, FALSE otherwise</returns>
    ''' <remarks>Since this is a communication channel, the initialization does not connect to the server, but stablish
    ''' a channel trough sockets. Thus no errors could be detected in the initialization phase, meaning that communication
    ''' errors are handled in each send action.</remarks>
    Public Function InitializeSockets(ByVal port_number As Integer, ByVal ip_address As String, ByVal engine_id As Integer) As Boolean
        _port = port_number
        _ip = ip_address
        _engine_id = engine_id
        ' Nothing connects here. This flag only lets SendPlate run, and send errors surface per
        ' plate.
        _bSockets = True
        Return True
    End Function

    ''' <summary>
    ''' Publish asynchronously plate recognition results through UDP socket channel
    ''' </summary>
    ''' <param name="plate">Current plate data</param>
    ''' <remarks>No report is given in a callback since this is UDP flux, with no ACK and no
    ''' channel assurance</remarks>
    Public Sub SendPlate(plate As AlprPlate)
        ' Plates are dropped silently until InitializeSockets has been called.
        If _bSockets = False Then Exit Sub
        Dim msg As MsgPlate
        Dim asyncComm As AsyncComm

        msg = New MsgPlate(_engine_id, plate)
        Try
            ' A new AsyncComm is created for each plate.
            asyncComm = New AsyncComm()
            ' Encoding or send failures are logged and not rethrown, so the caller continues with
            ' the next plate.
            asyncComm.SendAsync(_ip, _port, MsgBase.Encode(msg))
        Catch ex As Exception
            GlobalVars.AddLog(ZalvinorLogLevel.LOG_ERROR, "ResultsRemote().SendPlate() Error: " & ex.Message)
        End Try
    End Sub

#End Region

End Class
