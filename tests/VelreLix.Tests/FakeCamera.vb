Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' A loopback MJPEG-over-HTTP camera streaming a JPEG it draws. Stopped, it ends its streams and
''' answers 503 until it is started again.
''' </summary>
Friend NotInheritable Class FakeCamera
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _jpeg As Byte()
    Public ReadOnly Port As Integer
    Public Property Stopped As Boolean

    Public Sub New(width As Integer, height As Integer)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Using bitmap As New Bitmap(width, height), graphics = Drawing.Graphics.FromImage(bitmap), jpeg As New MemoryStream()
            graphics.Clear(Color.Gray)
            bitmap.Save(jpeg, ImageFormat.Jpeg)
            _jpeg = jpeg.ToArray()
        End Using
        _listener.Prefixes.Add($"http://127.0.0.1:{Port}/")
        _listener.Start()
        Dim server As New Thread(AddressOf Serve) With {.IsBackground = True}
        server.Start()
    End Sub

    Private Sub Serve()
        Try
            Do
                Dim context = _listener.GetContext()
                ThreadPool.QueueUserWorkItem(Sub() Stream(context))
            Loop
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Stream(context As HttpListenerContext)
        Try
            If Stopped Then context.Response.StatusCode = 503
            context.Response.ContentType = "multipart/x-mixed-replace; boundary=frame"
            Dim header = Encoding.ASCII.GetBytes($"--frame{vbCrLf}Content-Type: image/jpeg{vbCrLf}Content-Length: {_jpeg.Length}{vbCrLf}{vbCrLf}")
            Using output = context.Response.OutputStream
                While _listener.IsListening AndAlso Not Stopped
                    output.Write(header, 0, header.Length)
                    output.Write(_jpeg, 0, _jpeg.Length)
                    output.Flush()
                    Thread.Sleep(40)
                End While
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _listener.Close()
    End Sub

End Class
