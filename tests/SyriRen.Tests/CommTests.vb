Imports System.IO
Imports System.Net.Sockets
Imports SyriRen
Imports Xunit

Public Class CommTests

    <Fact>
    Public Sub AsyncCommSendsOneFramePerConnection()
        Dim bytes = MsgBase.Encode(New MsgCode(TypeNetMessage.MSGIN_SIGNAL))
        Using receiver As New LoopbackReceiver()
            Call New AsyncComm().SendAsync("127.0.0.1", receiver.Port, bytes)
            Assert.Equal(bytes, receiver.Receive())
        End Using
        ' A refused connection reaches the caller, which logs it.
        Assert.ThrowsAny(Of SocketException)(Sub() Call New AsyncComm().SendAsync("127.0.0.1", LoopbackReceiver.FreePort(), bytes))
    End Sub

    <Fact>
    Public Sub LoggerWritesItsFileAndForwardsWarnings()
        Dim dir = Path.Combine(Path.GetTempPath(), "syriren-" & Guid.NewGuid().ToString("N"))
        Try
            Using receiver As New LoopbackReceiver()
                Dim log = Logger.GetILogger(dir, 2, False, receiver.Port)
                ' Info goes only to the file, so the first frame the port receives is the warning.
                log.Add("Gate_North_3", ZalvinorLogLevel.LOG_INFO, "engine started")
                log.Add("Gate_North_3", ZalvinorLogLevel.LOG_WARNING, "camera lost")

                Dim bytes = receiver.Receive()
                Dim msg = DirectCast(MsgBase.Decode(bytes, bytes.Length), MsgString)
                Assert.Equal(TypeNetMessage.MSGOUT_MESSAGE, msg.GetMessageType)
                Assert.Matches("^\d{14}<=>warning<=>Gate_North<=>3<=>camera lost$", msg.InfoMessage)
            End Using
            Using file As New FileStream(Path.Combine(dir, "vaxalpr.log"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite),
                  reader As New StreamReader(file)
                Dim text = reader.ReadToEnd()
                Assert.Contains("Gate_North_3 <=> engine started", text)
                Assert.Contains("Gate_North_3 <=> camera lost", text)
            End Using
        Finally
            NLog.LogManager.Shutdown()
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
