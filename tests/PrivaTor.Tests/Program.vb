Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports Pelrarix.Common.Composition
Imports Pelrarix.Common.EnvironmentInfo
Imports Pelrarix.Common.Instrumentation
Imports Pelrarix.Core.Configuration
Imports Pelrarix.Core.Messaging.Events
Imports Pelrarix.Core.PlateReaders.Events
Imports Pelrarix.Host

''' <summary>
''' The program as the tests start it: installed in the tests' folder (VAXALPR_DIR: the runner and
''' the setup program beside them), its framework data folder in a temporary folder naming the tests'
''' own core database, a GPS with a fix.
''' </summary>
Friend Module Program
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "PrivaTor.Tests")
    Public ReadOnly Installed As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly MasterFile As String = Path.Combine(Installed, "cfg", "evronor_plates_alpr_files.bin")
    Public ReadOnly Globals As Type = GetType(MainForm).Assembly.GetType("PrivaTor.AppGlobals")

    Sub New()
        ' Mono's file dialog spins forever on a LastFolder of an earlier run that no longer exists.
        Dim dialogConfig = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".mono", "mwf_config")
        If File.Exists(dialogConfig) Then File.Delete(dialogConfig)
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
        Directory.CreateDirectory(Folder)
        Directory.CreateDirectory(Path.GetDirectoryName(MasterFile))
        Environment.SetEnvironmentVariable("VAXALPR_DIR", Installed)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        Environment.SetEnvironmentVariable("GPS_FIX", "40.25,-3.5")
        Dim config As New ConfigFileProvider(New AppFolderInfo(Context()))
        config.SetValue("MainDBName", "privator_tests")
        config.SetValue("PostgresDBHost", "127.0.0.1")
    End Sub

    ''' <summary>
    ''' The main window on this master configuration (else on the master file there is), started
    ''' behind the licence check: what MainForm_Load does after CheckLicense (logger, framework with
    ''' the plug-ins beside the tests), then shown.
    ''' </summary>
    Function Start(Optional config As AppConfig = Nothing) As MainForm
        config?.SaveConfigFile(MasterFile)
        Dim form As New MainForm()
        GetType(Form).GetEvent("Load").RemoveEventHandler(form, [Delegate].CreateDelegate(GetType(EventHandler), form, "MainForm_Load"))
        ' As CheckLicense leaves it for a licence that is not a trial (a trial asks the dongle again at each video tick).
        Ui.Set(form, "_trial", False)
        Dim ctx = Context()
        PelrarixLogger.Register(ctx, "vxplates", False, False)
        Bootstrap.Start(ctx, form, CType([Delegate].CreateDelegate(GetType(Action(Of IContainer)), form, "OnFrameworkStart"), Action(Of IContainer)),
                        CType([Delegate].CreateDelegate(GetType(Action(Of IContainer)), form, "BeforePluginLoaded"), Action(Of IContainer)))
        form.Show()
        Return form
    End Function

    ''' <summary>The framework's data folder, where the setup program started by the tests finds it too.</summary>
    Private Function Context() As StartupContext
        Return New StartupContext("data=" & Path.Combine(Folder, "Pelrarix"))
    End Function

    ''' <summary>A master configuration of these groups: an id, then its ALPR files.</summary>
    Function Config(ParamArray groups As String()()) As AppConfig
        Dim result As New AppConfig()
        For Each group In groups
            Dim cameras As New CamerasGroup(group(0))
            For Each file In group.Skip(1)
                cameras.add_file(file)
            Next
            result.GetGroups.Add(cameras)
        Next
        Return result
    End Function

    ''' <summary>An ALPR file of the runner with this id, on these video sources (see Video).</summary>
    Function Runner(name As String, id As Integer, basePort As Integer, ParamArray video As String()) As String
        Dim file = Path.Combine(Folder, name & ".txt")
        IO.File.WriteAllLines(file, {$"InstanceId:{id}", $"InstanceDescription:{name}", $"BasePortNumber:{basePort}", "BeginUserParameters"}.
                              Concat(video).Concat({"EndUserParameters"}))
        Return file
    End Function

    ''' <summary>The lines of an MJPEG camera on this machine, the ALPR one or the scene one.</summary>
    Function Video(port As Integer, alpr As Boolean) As String()
        Return {"VideoSource:AXIS", "VideoFileName:", "VideoCameraId:", "CameraIP_Address:127.0.0.1", "CameraIP_Fps:25", "CameraIP_Width:0",
                "CameraIP_Height:0", $"CameraIP_PortNumber:{port}", "CameraIP_User:", "CameraIP_Password:", "CameraIp_StreamProtocol:MJPEG",
                "CameraIp_CodecChannel:0", $"VideoALPR:{alpr}"}
    End Function

    Function Text(owner As Object, control As String) As String
        Return CType(Ui.Get(owner, control), Control).Text
    End Function

    ''' <summary>A field of the program's globals (AppGlobals).</summary>
    Function [Global](name As String) As Object
        Return Globals.GetField(name).GetValue(Nothing)
    End Function
End Module

''' <summary>The plates published on the framework's bus to the plug-ins.</summary>
Public Class PlateRecorder
    Implements IHandle(Of PlateReadedEvent)

    Public Shared ReadOnly Events As New ConcurrentQueue(Of PlateReadedEvent)

    Public Sub Handle(message As PlateReadedEvent) Implements IHandle(Of PlateReadedEvent).Handle
        Events.Enqueue(message)
    End Sub
End Class
