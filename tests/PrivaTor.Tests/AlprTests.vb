Imports System.IO
Imports PelveMex
Imports Xunit

Public Class AlprTests

    <Fact>
    Public Sub StartMeetsTheRunnerCapAndRunnersStartedBehindItShowTheirStatusVideoAndPlatesPublishedToThePlugins()
        Dim basePort = LoopbackReceiver.FreePort()
        Dim runners As New List(Of Process)
        Using camera As New FakeCamera(320, 240, Sub(g) PlateCode.Draw(g, "1234BCD", 60, 80, 6)), scene As New FakeCamera(160, 120)
            Dim gate = Program.Runner("gate", 21, basePort, Program.Video(camera.Port, True).Concat(Program.Video(scene.Port, False)).ToArray())
            Dim dead = Program.Runner("dead", 22, basePort, Program.Video(LoopbackReceiver.FreePort(), True))
            Dim other = Program.Runner("other", 23, basePort, Program.Video(camera.Port, True))
            Using dialogs As New Dialogs(), form = Program.Start(Program.Config({"North", gate, dead}, {"South", other}))
                Try
                    Ui.Click(form, "ButtonStartStopAlpr_Click")
                    Assert.EndsWith("Cannot start OCR Runner from file dead.txt. Error: ERROR_MAX_INSTANCES", Program.Text(form, "LabelStatus"))
                    Dim video = CType(Ui.Get(form, "PBVideoLive"), PictureBox)
                    Assert.True(Ui.WaitFor(Function() If(video.Image?.Width, 0) = 64), "no not-working picture")

                    ' Behind the cap: what StartZalvinorAlpr does after it, for each file of the group.
                    Dim api = ZalvinorAlprApi.GetIZalvinorAlprMng()
                    Dim manager = CType(Ui.Get(api, "_runners"), RunnersManager)
                    Dim server = CType(Ui.Get(api, "_serverAsynchro"), AsynchroServer)
                    For Each file In {gate, dead}
                        Dim doc As New PelveMex.AlprConfigDoc(), err = "", port As Integer
                        Assert.True(doc.Load(file, err), err)
                        Assert.True(manager.VerifyNetParameters(doc.BasePortNumber, doc.InstanceId, port))
                        If Not server.IsOn Then server.Start(doc.BasePortNumber, doc.InstanceId)
                        Assert.True(manager.StartProcess(doc, port, doc.BasePortNumber, Path.Combine(Program.Installed, "TeltaTia.exe"), ProcessWindowStyle.Hidden, True))
                        runners.Add(manager.GetRunner(doc.InstanceId).Instance)
                    Next
                    Dim leds = CType(Ui.Get(form, "LVListAlpr"), ListView).Items
                    Assert.True(Ui.WaitFor(Function() leds(0).ImageIndex = 1 AndAlso leds(1).ImageIndex = 0, 60), "no status: on, disconnected")
                    Assert.True(Ui.WaitFor(Function() If(video.Image?.Width, 0) = 320), "no live frame")
                    Assert.True(Ui.WaitFor(Function() PlateRecorder.Events.Any(Function(e) e.PlateReaderId = 21), 30), "no plate published")
                    Dim published = PlateRecorder.Events.First(Function(e) e.PlateReaderId = 21)
                    Assert.Equal({"1234BCD", "40.25", "-3.5"}, {published.Plate.PlateNumber, published.Latitude.ToString(), published.Longitude.ToString()})
                    Assert.Equal({"21", "1234BCD", "1234BCD"}, {Program.Text(form, "LabelResAlprId"), Program.Text(form, "LabelResPlateNumber"), Program.Text(form, "LabelResPlateMinimalist")})
                    Assert.EndsWith(" 1234BCD", CType(Ui.Get(form, "LBPlatesHistory"), ListBox).Items.Cast(Of String)().Last())

                    Ui.Click(form, "ButtonSwitchVideo_Click")
                    Assert.True(Ui.WaitFor(Function() If(video.Image?.Width, 0) = 160), "no scene frame")

                    Ui.Click(form, "ButtonNextGroup_Click")
                    Assert.All(runners, Sub(r) Assert.True(r.WaitForExit(15000)))
                    Assert.Equal("South", Program.Text(form, "LabelExtCamerasGroupTitle"))
                    Assert.Equal({"", ""}, {Program.Text(form, "LabelResPlateNumber"), Program.Text(form, "LabelResPlateMinimalist")})
                    Assert.Equal({"other"}, leds.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                    Assert.EndsWith("Cannot start OCR Runner from file other.txt. Error: ERROR_MAX_INSTANCES", Program.Text(form, "LabelStatus"))
                Finally
                    form.Close()
                    For Each running As Process In runners.Where(Function(r) Not r.HasExited)
                        running.Kill()
                    Next
                End Try
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TheSmallViewStaysOnTopAndTheThemeSwitchesBetweenDarkAndLight()
        Using form = Program.Start(Program.Config())
            Assert.Equal("No Group", Program.Text(form, "LabelExtCamerasGroupTitle"))
            Assert.False(CType(Ui.Get(form, "ButtonStartStopAlpr"), Button).Enabled)
            Dim minimal = CType(Ui.Get(form, "PanelMinimalist"), Panel), technical = CType(Ui.Get(form, "PanelTechnicalView"), Panel)
            Ui.Click(form, "ButtonSmallView_Click")
            Assert.Equal(New Object() {New Size(445, 263), True, True, False}, {form.Size, form.TopMost, minimal.Visible, technical.Visible})
            Ui.Click(form, "ButtonRestoreView_Click")
            Assert.Equal(New Object() {New Size(1280, 699), False, False, True}, {form.Size, form.TopMost, minimal.Visible, technical.Visible})

            Assert.Equal(&HFF333333, form.BackColor.ToArgb())
            Ui.Click(form, "ButtonLightMode_Click")
            Assert.Equal(&HFFEEEEEE, form.BackColor.ToArgb())
            Ui.Click(form, "ButtonLightMode_Click")
            Assert.Equal(&HFF333333, form.BackColor.ToArgb())
        End Using
    End Sub
End Class
