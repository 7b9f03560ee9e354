Imports System.IO
Imports Pelrarix.plugin.JSONNotification
Imports Pelrarix.plugin.PostNotification
Imports SollaRix.VideoData
Imports TorneRo
Imports VelreLix
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MainFormTests

    Private Shared Function Container() As Pelrarix.Common.Composition.IContainer
        Return CType(GetType(MainForm).Assembly.GetType("DalbeTra.FuncsGlobal").GetField("_container").GetValue(Nothing), Pelrarix.Common.Composition.IContainer)
    End Function

    Private Shared Function Label(form As Form, name As String) As String
        Return CType(Ui.Get(form, name), Control).Text
    End Function

    <Fact>
    Public Sub StartsOnAnAlprFileAndSavesAndExportsItUnderTheNameItWasOpenedBy()
        Dim file = Program.TempFile("started.alpr")
        Dim export = Path.ChangeExtension(file, ".txt")
        IO.File.Delete(export)
        Dim config As New ConfigDoc() With {.ConfigFileName = "elsewhere.alpr", .InstanceID = 12}
        config.ResultsPublish.EnablehHttpXML = True
        config.ResultsPublish.CameraIdHttpXML = Guid.NewGuid().ToString("N")
        config.ResultsPublish.UrlHttpXML = "http://127.0.0.1:8081/started"
        IO.File.WriteAllBytes(file, ConfigDoc.Serialize(config))
        Dim info As New ProcessStartInfo("mono", $"""{Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DalbeTra.exe")}"" ""{file}""") With {.UseShellExecute = False}
        info.EnvironmentVariables("XDG_CONFIG_HOME") = Program.Folder
        Using form = Program.Start(), started = Process.Start(info)
            Try
                Assert.True(Ui.WaitFor(Function() Container().Resolve(Of IPostNotificationService)().FindByPlateReaderId(12)?.CameraId = config.ResultsPublish.CameraIdHttpXML, 60))
                Assert.Contains("InstanceId:12", IO.File.ReadAllText(export))
                Assert.Equal(file, ConfigDoc.Deserialize(IO.File.ReadAllBytes(file)).ConfigFileName)
            Finally
                started.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SaveAsSaveAndOpenKeepEverySetting()
        Dim file = Program.TempFile("roundtrip.alpr")
        IO.File.Delete(file)
        Dim config = Program.FullSetup()
        Using dialogs As New Dialogs(DialogResult.Yes, Sub(d) Ui.ChooseFile(d, file)), form = Program.Start(), other = Program.Start()
            Ui.Set(form, "_config", config)
            Ui.Click(form, "ButtonSaveAs_Click")
            Assert.Equal(file, config.ConfigFileName)
            Assert.Equal(11, IO.File.ReadAllBytes(file).Last()) ' the serializer's end record, with nothing after it
            config.InstanceID = 8
            Ui.Click(form, "ButtonSave_Click")
            Ui.Click(other, "ButtonLoad_Click")
            Dim opened = CType(Ui.Get(other, "_config"), ConfigDoc)
            Assert.True(config.Equals(opened))
            Assert.Equal({"Spain", "Uganda", "United States"}, opened.AlprCountries)
            Assert.Equal("OCR #Id: 8. File Name: roundtrip.alpr", Label(other, "LabelFileName"))
        End Using
    End Sub

    <Fact>
    Public Sub AFileWithTheWrongCodeIsRefusedBeforeItIsTakenSavedOrExported()
        Dim file = Program.TempFile("wrongcode.alpr")
        Dim wrong As New ConfigDoc() With {.ConfigFileName = "elsewhere.alpr"}
        Ui.Set(wrong, "_fileCode", 1)
        Dim bytes = ConfigDoc.Serialize(wrong)
        IO.File.WriteAllBytes(file, bytes)
        Using dialogs As New Dialogs(DialogResult.Yes, Sub(d) Ui.ChooseFile(d, file)), form = Program.Start()
            Dim before = Ui.Get(form, "_config")
            Ui.Click(form, "ButtonLoad_Click")
            Assert.Contains("Cannot load file: Invalid EvroNor Plates Setup archive", dialogs.Messages)
            Assert.Same(before, Ui.Get(form, "_config"))
            Assert.Equal(bytes, IO.File.ReadAllBytes(file))
            Assert.False(IO.File.Exists(Path.ChangeExtension(file, ".txt")))
        End Using
    End Sub

    <Fact>
    Public Sub SaveAsToAFolderThatCannotBeWrittenSaysSo()
        Using dialogs As New Dialogs(DialogResult.Yes, Sub(d) Ui.ChooseFile(d, "/proc/blocked.alpr")), form = Program.Start()
            Ui.Click(form, "ButtonSaveAs_Click")
            Assert.Contains(dialogs.Messages, Function(m) m.StartsWith("Cannot save file: "))
        End Using
    End Sub

    <Fact>
    Public Sub ACloneHasItsOwnVideoSources()
        Dim config = Program.FullSetup()
        Dim copy = CType(config.Clone(), ConfigDoc)
        copy.AlprVideoSource.VideoFPS = 25
        Assert.Equal(12, config.AlprVideoSource.VideoFPS)
    End Sub

    <Fact>
    Public Sub SavingExportsTheRunnerFileAndTheNotificationTargets()
        Dim config = Program.FullSetup()
        config.ConfigFileName = Program.TempFile("export.alpr")
        ' Values from a thousand up are written without group separators.
        config.VideoAnalytics.SpeedCalibrationValues(29) = 1234.5
        Dim export = Path.ChangeExtension(config.ConfigFileName, ".txt")
        Using dialogs As New Dialogs(DialogResult.Yes), form = Program.Start()
            Ui.Set(form, "_config", config)
            Ui.Click(form, "ButtonSave_Click")
            config.ResultsPublish.UrlHttpJSON = "http://127.0.0.1:8083/other"
            Ui.Click(form, "ButtonSave_Click")
            Assert.Contains("The file export.txt already exist. Replace?", dialogs.Messages)

            Dim runner As New TeltaTia.AlprConfigDoc()
            Dim err As String = Nothing
            Assert.True(runner.Load(export, err), err)
            With runner
                Assert.Equal({7, 60, 50, 30, 20, 70, 2, 500, 5, 2, 180, 3, 4, 9, 30, 3, 1, 2, 3, 50, 17000, 9100},
                             {.InstanceId, .NumericUpDownMinConf, .AlprMinCharConfidence, .RemoveFromDuplicateListTimeOut, .MinimumHeight,
                              .MaximumHeight, .AlprSynchroMode, .MPRecognitionPeriod, .MaxNumOccurrences, .MinNumOccurrences, .ImageRotation,
                              .BackgroundMode, .MinNumberCharacters, .MaxNumberCharacters, .MaxSlopAngle, .MultiPlateImageReport,
                              .DifferentPlatesDistance, .OcrComplexity, .FindPlateDepth, .OcrCpuGreed, .BasePortNumber, .PublishPortNumber})
                Assert.Equal({True, True, True, False, True, True, False, True, True, True, False, True},
                             {.EnableMotionDetection, .EnableImageContrastEnhancement, .EnableMultipleCountriesBalance, .EnableSlantCorrection,
                              .EnableGPU, .OcrDebugMode, .CountryGrammarStrict, .SavePlatesResults, .PublishToNetworkSocket,
                              .EnableVehicleSpeedCalculation, .FilterVehiclesDirectionMovingApproaching, .FilterVehiclesDirectionUnknown})
                Assert.Equal({"Gate", config.ResultsPublish.ResultsDirectory, "127.0.0.1"}, {.InstanceDescription, .ResultsDirectoryPath, .PublishComputerIpAddress})
                Assert.Equal({"Spain", "Uganda", "United States"}, .GetAlprCountries.Select(Function(c) c.Name))
                Assert.Equal({"Texas"}, .GetAlprStatesUSA)
                Assert.Equal(config.VideoAnalytics.SpeedCalibrationValues, .SpeedCalibrationValues)
                Assert.Equal(1.25, .SpeedCorrectionValue)
                Assert.Equal(4, .GetROICollection.Single().Id)
                Assert.Equal({New Point(10, 20), New Point(300, 20), New Point(300, 200)}, .GetROICollection.Single())
            End With

            Dim sources = VideoManager.CreateVideoDataObject(export, err)
            Dim camera = Assert.IsType(Of CameraIPData)(sources(0))
            Assert.Equal({"127.0.0.1", "user", "secret"}, {camera.IP, camera.User, camera.Password})
            Assert.Equal({800, 600, 12, 8090, 2}, {camera.ResolutionWidth, camera.ResolutionHeight, camera.FPS, camera.Port, camera.CodecChannel})
            Assert.Equal(EnumSourceType.CAMERA_AXIS, camera.StreamType)
            Assert.Equal("/tmp/scene.mkv", Assert.IsType(Of VideoFileData)(sources(1)).FileName)
            Assert.Equal({True, False}, {sources(0).IsAlpr, sources(1).IsAlpr})

            Dim xml = Container().Resolve(Of IPostNotificationService)().FindByPlateReaderId(7)
            Assert.Equal({"127.0.0.1", "8081", "/plates/xml?k=1", config.ResultsPublish.CameraIdHttpXML}, {xml.Host, xml.Port.ToString(), xml.Path, xml.CameraId})
            Dim json = Container().Resolve(Of IJSONService)().FindByPlateReaderId(7).Result.Single()
            Assert.Equal({"http://127.0.0.1:8083/other", config.ResultsPublish.CameraIdHttpJSON}, {json.URL, json.CameraId})
        End Using
    End Sub

    <Fact>
    Public Sub LiveTestShowsEachPlateWithItsDetailSavesItAndClearsTheHistory()
        Dim config As New ConfigDoc() With {.MaxCharsHeight = 70}
        config.AlprCountries.Add("Spain")
        With config.AlprVideoSource
            .VideoSource = EnumSourceType.CAMERA_AXIS : .CameraIP = "127.0.0.1" : .VideoResolutionX = 320 : .VideoResolutionY = 240
            .VideoStreamProtocol = EnumStreamProtocol.STREAM_MJPEG
        End With
        config.ResultsPublish.EnableSaveResults = True
        config.ResultsPublish.ResultsDirectory = Program.TempFile("live")
        Using camera As New FakeCamera(320, 240, Sub(g) PlateCode.Draw(g, "4242KLM", 60, 80, 6)), dialogs As New Dialogs(), form = Program.Start()
            config.AlprVideoSource.CameraPortNumber = camera.Port
            Ui.Set(form, "_config", config)
            Ui.Click(form, "ButtonStartStop_Click")
            Try
                Dim plates = CType(Ui.Get(form, "LBPlates"), ListBox)
                Assert.True(Ui.WaitFor(Function() plates.Items.Count > 0), String.Join(" | ", dialogs.Messages))
                Assert.EndsWith(" 4242KLM", CStr(plates.Items(0)))
                Assert.Equal({"4242KLM", "Spain", "0"}, {Label(form, "LabelPlateNumber"), Label(form, "LabelCountry"), Label(form, "LabelRoiId")})
                Assert.NotNull(CType(Ui.Get(form, "PBLicensePlate"), PictureBox).Image)
                Assert.False(CType(Ui.Get(form, "ButtonSetup"), Button).Enabled)

                Dim day = Directory.GetDirectories(config.ResultsPublish.ResultsDirectory).Single()
                Assert.Contains(",4242KLM,", IO.File.ReadAllText(Path.Combine(day, Path.GetFileName(day) & ".txt")))
                Assert.Single(Directory.GetFiles(day, "*_4242KLM_image.jpg"))
                Assert.Single(Directory.GetFiles(day, "*_4242KLM_code.jpg"))

                Ui.Click(form, "ButtonClearHistory_Click")
                Assert.Empty(plates.Items)
                Assert.Equal("", Label(form, "LabelPlateNumber"))

                ' A results folder that cannot be written is reported, and the plate is still listed.
                config.ResultsPublish.ResultsDirectory = "/proc/live"
                camera.Show(Sub(g) PlateCode.Draw(g, "7777XYZ", 60, 80, 6))
                Assert.True(Ui.WaitFor(Function() plates.Items.Count > 0), String.Join(" | ", dialogs.Messages))
                Assert.Contains(dialogs.Messages, Function(m) m.StartsWith("Cannot save results: "))
                Assert.Equal("7777XYZ", Label(form, "LabelPlateNumber"))
            Finally
                Ui.Click(form, "ButtonStartStop_Click")
            End Try
            Assert.True(CType(Ui.Get(form, "ButtonSetup"), Button).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub LicenceStatusListsTheEnginesEntitiesWithNothingEnabled()
        Dim lists As String()() = Nothing
        Using dialogs As New Dialogs(answer:=Sub(d)
                                                 lists = {"LBProductsAndPlugins", "LBItemType", "LBLicenseType"}.Select(Function(n) CType(Ui.Get(d, n), ListBox).Items.Cast(Of String)().ToArray()).ToArray()
                                                 Ui.Click(d, "ButtonOk_Click")
                                             End Sub), form = Program.Start()
            Ui.Click(form, "ButtonLicense_Click")
        End Using
        Assert.Equal({"Dangerous goods (ADR) plates", "iSpeed vehicle speed", "GPU processing"}, lists(0))
        Assert.Equal({"Plugin", "Plugin", "Plugin"}, lists(1))
        Assert.Equal({"Unavailable", "Unavailable", "Unavailable"}, lists(2))
    End Sub

    <Fact>
    Public Sub ExitAsksToSaveOnceTheSetupIsModified()
        Using form = Program.Start()
            Using setup As New Dialogs(answer:=Sub(d)
                                                   Ui.Type(d, "TBMaxSlopeAngle", "33")
                                                   Ui.Click(d, "ButtonOK_Click")
                                               End Sub)
                Ui.Click(form, "ButtonSetup_Click")
                Ui.Click(form, "ButtonSetup_Click")
            End Using
            Assert.EndsWith("<modified>", Label(form, "LabelFileName"))
            Using cancel As New Dialogs(DialogResult.Cancel)
                form.Close()
                Assert.True(Ui.WaitFor(Function() cancel.Messages.Any()))
                Assert.Equal({"The current configuration has been modified. Save?"}, cancel.Messages)
            End Using
            Assert.False(form.IsDisposed)
            Using no As New Dialogs(DialogResult.No)
                form.Close()
                Assert.True(Ui.WaitFor(Function() form.IsDisposed))
                Assert.Single(no.Messages)
            End Using
        End Using
    End Sub
End Class
