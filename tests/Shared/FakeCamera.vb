Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Test helper: a loopback MJPEG-over-HTTP camera streaming a JPEG it draws (gray, with what Show
''' paints on it). Stopped, it ends its streams and answers 503 until it is started again.
''' </summary>
Friend NotInheritable Class FakeCamera
    Implements IDisposable

    Private ReadOnly _listener As New HttpListener()
    Private ReadOnly _width, _height As Integer
    Private _jpeg As Byte()
    Public ReadOnly Port As Integer
    Public Property Stopped As Boolean

    Public Sub New(width As Integer, height As Integer, Optional draw As Action(Of Graphics) = Nothing)
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _width = width
        _height = height
        Show(draw)
        _listener.Prefixes.Add($"http://127.0.0.1:{Port}/")
        _listener.Start()
        Dim server As New Thread(AddressOf Serve) With {.IsBackground = True}
        server.Start()
    End Sub

    ''' <summary>
    ''' From the next frame on, streams the gray picture with what draw paints on it.
    ''' </summary>
    Public Sub Show(draw As Action(Of Graphics))
        Using bitmap As New Bitmap(_width, _height), graphics = Drawing.Graphics.FromImage(bitmap), jpeg As New MemoryStream()
            graphics.Clear(Color.Gray)
            draw?.Invoke(graphics)
            bitmap.Save(jpeg, ImageFormat.Jpeg)
            _jpeg = jpeg.ToArray()
        End Using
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
            Using output = context.Response.OutputStream
                While _listener.IsListening AndAlso Not Stopped
                    Dim jpeg = _jpeg
                    Dim header = Encoding.ASCII.GetBytes($"--frame{vbCrLf}Content-Type: image/jpeg{vbCrLf}Content-Length: {jpeg.Length}{vbCrLf}{vbCrLf}")
                    output.Write(header, 0, header.Length)
                    output.Write(jpeg, 0, jpeg.Length)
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
