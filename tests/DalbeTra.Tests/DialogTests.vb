Imports System.IO
Imports TorneRo
Imports vaxocr_api_dotnet
Imports Xunit

''' <summary>The setup dialogs, each driven by its own handlers as FormSetup opens it.</summary>
Public Class DialogTests

    Private Shared Function Enabled(form As Form, control As String) As Boolean
        Return CType(Ui.Get(form, control), Control).Enabled
    End Function

    <Fact>
    Public Sub SetupTakesValidValuesRefusesAnOutOfRangeOneAndOffersNoUnlicensedGpu()
        Using dialogs As New Dialogs(), form As New FormSetup()
            form.DocToForm(New ConfigDoc(), VaxOcrApi.license_status)
            Assert.False(Enabled(form, "CBEnableGPU"))
            Ui.Type(form, "TBMinGlobalConfidence", "101")
            Ui.Click(form, "ButtonOK_Click")
            Assert.Equal({"Minimum Global Confidence: invalid value"}, dialogs.Messages)
            Assert.NotEqual(DialogResult.OK, form.DialogResult)
            Ui.Type(form, "TBMinGlobalConfidence", "90")
            Ui.Click(form, "ButtonOK_Click")
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Assert.Equal(90, form.GetConfig.MinGlobalConfidence)
        End Using
    End Sub

    <Fact>
    Public Sub SetupCountriesAreUniqueAndAtMostSixAndStatesNeedTheUnitedStates()
        Using dialogs As New Dialogs(), form As New FormSetup()
            form.DocToForm(New ConfigDoc(), Nothing)
            Dim countries = CType(Ui.Get(form, "LBCountriesAvailable"), ListBox)
            Dim states = CType(Ui.Get(form, "LBStatesUsaAvailable"), ListBox)
            For Each name In {"Spain", "United States", "France", "Italy", "Portugal", "Uganda"}
                countries.SelectedItem = name
                Assert.True(Enabled(form, "ButtonAddCountry"), name)
                Ui.Click(form, "ButtonAddCountryState_Click", "ButtonAddCountry")
                Assert.False(Enabled(form, "ButtonAddCountry"), name)
            Next
            countries.SelectedItem = "Germany"
            Assert.False(Enabled(form, "ButtonAddCountry"))
            states.SelectedItem = "Texas"
            Ui.Click(form, "ButtonAddCountryState_Click", "ButtonAddStateUSA")
            Ui.Click(form, "ButtonOK_Click")
            Assert.Equal({"Texas"}, form.GetConfig.AlprStates)
            Assert.Equal(6, form.GetConfig.AlprCountries.Count)

            CType(Ui.Get(form, "LBCountriesSelected"), ListBox).SelectedItem = "United States"
            Ui.Click(form, "ButtonDeleteCountryState_Click", "ButtonDeleteCountry")
            Assert.False(states.Enabled)
            Ui.Click(form, "ButtonOK_Click")
            Assert.Equal({"Please add USA or remove selected states from list"}, dialogs.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub VideoSetupTakesValidValuesRefusesAnOutOfRangePortAndOffersTheSourcesFields()
        Using dialogs As New Dialogs(), form As New FormVideoConfig()
            form.Initialize(Program.FullSetup().VideoSources)
            Ui.Click(form, "FormVideoConfig_Load")
            Ui.Click(form, "FormVideoConfig_Shown")
            Assert.Equal({True, False}, {Enabled(form, "TBCameraIP"), Enabled(form, "TBVideoFileName")})
            Ui.Type(form, "TBPortNumber", "70000")
            Ui.Click(form, "ButtonOk_Click")
            Ui.Type(form, "TBPortNumber", "99999999999")
            Ui.Click(form, "ButtonOk_Click")
            Assert.Equal({"Port Number: invalid value", "Port Number: invalid value"}, dialogs.Messages)
            Ui.Type(form, "TBPortNumber", "8080")
            Ui.Click(form, "ButtonOk_Click")
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Assert.Equal(8080, form.GetVideoSources(0).CameraPortNumber)

            CType(Ui.Get(form, "CBVideoSource"), ComboBox).SelectedItem = VideoSourceData.VideoSourceDescriptors.First(Function(d) d.SourceType = EnumSourceType.VIDEO_FILE)
            Assert.Equal({False, True}, {Enabled(form, "TBCameraIP"), Enabled(form, "TBVideoFileName")})
        End Using
    End Sub

    <Fact>
    Public Sub VideoSetupOpenedOnAnInvalidAlprEntryStillSwitchesContexts()
        Dim sources = Program.FullSetup().VideoSources
        sources(0).CameraPortNumber = 0
        Using dialogs As New Dialogs(), form As New FormVideoConfig()
            form.Initialize(sources)
            Ui.Click(form, "FormVideoConfig_Load")
            Ui.Click(form, "FormVideoConfig_Shown")
            Assert.Equal({"Port Number: invalid value"}, dialogs.Messages)
            Ui.Type(form, "TBPortNumber", "8080")
            CType(Ui.Get(form, "CBVideoContext"), ComboBox).SelectedIndex = 1
            Assert.Equal("/tmp/scene.mkv", CType(Ui.Get(form, "TBVideoFileName"), Control).Text)
            Assert.Equal(8080, form.GetVideoSources(0).CameraPortNumber)
        End Using
    End Sub

    <Fact>
    Public Sub AnalyticsSetupTakesValidValuesRefusesAnInvalidFactorAndOffersNoUnlicensedAnalytics()
        Using dialogs As New Dialogs(), form As New FormAnalytics()
            form.Initialize(New AnalyticsDoc(), VaxOcrApi.license_status)
            Ui.Click(form, "FormAnalytics_Load")
            Assert.Equal({False, False}, {Enabled(form, "CBDangerousGoods"), Enabled(form, "GBiSpeed")})
            Ui.Type(form, "TBiSpeedCorrectionFactor", "fast")
            Ui.Click(form, "ButtonOk_Click")
            Assert.Equal({"Invalid iSpeed correction factor"}, dialogs.Messages)
            Ui.Type(form, "TBiSpeedCorrectionFactor", "1.5")
            CType(Ui.Get(form, "CBVehiclesUnknownDirection"), CheckBox).Checked = False
            Ui.Click(form, "ButtonOk_Click")
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Assert.Equal(1.5, form.GetAnalytics.SpeedCorrectionValue)
            Assert.Equal(AnalyticsDoc.EncodeVehicleDirection(True, True, False), form.GetAnalytics.FilterByVehicleDirection)
        End Using
    End Sub

    <Fact>
    Public Sub ResultsSetupTakesValidValuesRefusesAnOutOfRangePortAndCreatesTheFolder()
        Dim folder = Program.TempFile("created")
        Using dialogs As New Dialogs(DialogResult.Yes), form As New FormResults()
            form.Initialize(New ResultsDoc())
            Ui.Click(form, "FormResults_Load")
            Ui.Type(form, "TBVaxALPRPortNumber", "0")
            Ui.Click(form, "ButtonOk_Click")
            Assert.Equal({"EvroNor Plates Internal Port Number: invalid value"}, dialogs.Messages)
            Ui.Type(form, "TBVaxALPRPortNumber", "18000")
            CType(Ui.Get(form, "CBEnableSaveResults"), CheckBox).Checked = True
            Ui.Type(form, "TBOutputDir", folder)
            Ui.Click(form, "ButtonOk_Click")
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Assert.True(Directory.Exists(folder))
            Assert.Equal({18000, 1}, {form.GetResults.VaxalprPortNumber, CInt(form.GetResults.EnableSaveResults) * -1})
        End Using
    End Sub
End Class
