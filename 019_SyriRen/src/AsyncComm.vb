Imports System.Net.Sockets

''' <summary>
''' Sends one framed message per connection: connects, writes the bytes without waiting for the
''' write, and closes, so the receiver reads to end of stream. A failed connection throws to the
''' caller; a failed write is dropped.
''' </summary>
Public Class AsyncComm

    Public Sub SendAsync(ByVal ip_address As String, ByVal port_number As Integer, ByVal data As Byte())
        Dim client As New TcpClient()
        Try
            client.Connect(ip_address, port_number)
            Dim stream As NetworkStream = client.GetStream()
            stream.BeginWrite(data, 0, data.Length,
                              Sub(result As IAsyncResult)
                                  Try
                                      stream.EndWrite(result)
                                  Catch ex As Exception
                                  Finally
                                      client.Close()
                                  End Try
                              End Sub, Nothing)
        Catch
            client.Close()
            Throw
        End Try
    End Sub
End Class
