Imports System.IO
Imports Xunit

''' <summary>
''' 004's manager. One class: the manager and its logger are process-wide.
''' </summary>
Public Class ManagerTests

    Private Shared Function WriteConfig(ParamArray lines As String()) As String
        Dim cfg = Path.GetTempFileName()
        File.WriteAllLines(cfg, lines)
        Return cfg
    End Function

    <Fact>
    Public Sub ConfigReadsTheAdrTagAndFailsOnASectionLeftOpen()
        Dim doc As New AlprConfigDoc()
        Dim err As String = ""
        Dim cfg = WriteConfig("InstanceId:3", "BasePortNumber:9000", "EnableADR:true")
        Dim open = WriteConfig("InstanceId:3", "BasePortNumber:9000", "BeginCountries", "Spain")
        Try
            Assert.True(doc.Load(cfg, err))
            Assert.True(doc.EnabledADR)
            Assert.False(doc.Load(open, err))
            Assert.Contains("section not closed", err)
        Finally
            File.Delete(cfg)
            File.Delete(open)
        End Try
    End Sub

    <Fact>
    Public Sub StartIsRefusedByTheLicenceCapAndConfigParametersAreReadAndWritten()
        Environment.SetEnvironmentVariable("VAXALPR_DIR", AppDomain.CurrentDomain.BaseDirectory)
        Dim api = ZalvinorAlprApi.GetIZalvinorAlprMng()
        Dim cfg = WriteConfig("InstanceId:7", "InstanceDescription:Gate", "BasePortNumber:9000")
        Try
            Assert.Equal("7", api.GetConfigFileParamValue(cfg, "instanceid"))
            Assert.False(api.SetConfigFileParamValue(cfg, "InstanceDescription", "Gate 2"))

            api.Initialize("Tests", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "logs"), 1, Sub(plate) Return, Nothing, False)
            Dim err As Integer
            Assert.Equal(-1, api.StartZalvinorAlpr(cfg, True, err))
            Assert.Equal(tStartError.ERROR_MAX_INSTANCES, CType(err, tStartError))
            Assert.Equal(0, api.GetNumZalvinorAlprProcesses())

            Assert.True(api.SetConfigFileParamValue(cfg, "InstanceDescription", "Gate 2"))
            Assert.Equal("Gate 2", api.GetConfigFileParamValue(cfg, "InstanceDescription"))
        Finally
            api.Shutdown()
            File.Delete(cfg)
        End Try
    End Sub
End Class
