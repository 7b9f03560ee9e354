Imports System.IO
Imports Xunit

Public Class ConfigTests

    Private Shared Function Items(owner As Object, list As String) As String()
        Return CType(Ui.Get(owner, list), ListBox).Items.Cast(Of String)().ToArray()
    End Function

    <Fact>
    Public Sub TheConfigurationFormGroupsTheFilesByItsRulesAndTheMasterFileKeepsThem()
        Dim north = Program.Runner("north", 1, 9000), south = Program.Runner("south", 2, 9000)
        Dim answers As New Queue(Of Action(Of Form))
        Using dialogs As New Dialogs(DialogResult.Yes, Sub(d) d.BeginInvoke(answers.Dequeue(), d)), form = Program.Start(Program.Config()), config As New FormConfig()
            config.Initialize(New AppConfig())
            config.Show()
            Dim add = Sub(file As String)
                          answers.Enqueue(Sub(d) Ui.ChooseFile(d, file))
                          Ui.Click(config, "ButtonAddFiles_Click")
                      End Sub
            Dim addGroup = Sub(ids As String())
                               answers.Enqueue(Sub(d)
                                                   For Each id In ids
                                                       Ui.Type(d, "TBGroupID", id)
                                                       Ui.Click(d, "ButtonOk_Click")
                                                   Next
                                               End Sub)
                               Ui.Click(config, "ButtonAddGroup_Click")
                           End Sub
            add(north) : add(south) : add(north)
            Ui.Click(config, "ButtonOk_Click")
            Ui.Click(config, "ButtonAutoGroup_Click")
            Assert.Equal({"north.txt", "south.txt"}, Items(config, "LBGroupFiles"))
            add(north)
            addGroup({"Default", "South"})
            Ui.Click(config, "ButtonOk_Click")
            CType(Ui.Get(config, "CBGroupsId"), ComboBox).SelectedIndex = 0
            Ui.Click(config, "ButtonRemoveGroup_Click")
            Assert.Equal({"north.txt", "south.txt"}, Items(config, "LBConfigurationFiles"))
            Ui.Click(config, "ButtonOk_Click")
            Ui.Click(config, "ButtonAddFileToGroup_Click")
            addGroup({"North"})
            Ui.Click(config, "ButtonAddFileToGroup_Click")
            CType(Ui.Get(config, "CBHidden"), CheckBox).Checked = True
            CType(Ui.Get(config, "CBVideoReconnect"), CheckBox).Checked = False
            CType(Ui.Get(config, "CBDisplayFPS"), ComboBox).SelectedIndex = 2
            Ui.Click(config, "ButtonOk_Click")
            Assert.Equal({"Configuration file north.txt exists already", "Required at least 1 group with ALPR files",
                          "Configuration file north.txt exists already in groups", "The Group ID already exists",
                          "Defined groups should have at least 1 ALPR files", "Are you sure you want to remove this group?",
                          "All ALPR files should belong to a group"}, dialogs.Messages)
            Assert.Equal(DialogResult.OK, config.DialogResult)

            ' The main window saves the configuration it is given back to the master file; the next start shows its first group.
            Program.Globals.GetField("_config").SetValue(Nothing, config.GetConfig)
            answers.Enqueue(Sub(d) Ui.Click(d, "ButtonOk_Click"))
            Ui.Click(form, "ButtonAlprConfig_Click")
        End Using
        Using again = Program.Start()
            Dim loaded = CType(Program.Global("_config"), AppConfig)
            Assert.Equal({"South", "North"}, loaded.GetGroups.Select(Function(g) g.Id))
            Assert.Equal({south, north}, loaded.GetGroups.Select(Function(g) g.GetAlprFile(0)))
            Assert.Equal({True, False, False, False}, {loaded.HiddenMode, loaded.ReconnectVideo, loaded.AutoStart, loaded.BeepOnPlateRead})
            Assert.Equal(AppConfig.tDisplayFps.FPS_HIGH, loaded.DisplayFps)
            Assert.Equal("South", Program.Text(again, "LabelExtCamerasGroupTitle"))
            Assert.Equal({"south"}, CType(Ui.Get(again, "LVListAlpr"), ListView).Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        End Using
    End Sub

    <Fact>
    Public Sub AnsweringNoKeepsTheGroupAndItsSelection()
        Dim north = Program.Runner("north", 1, 9000), south = Program.Runner("south", 2, 9000)
        Using dialogs As New Dialogs(DialogResult.No), form = Program.Start(Program.Config()), config As New FormConfig()
            config.Initialize(Program.Config({"North", north}, {"South", south}))
            config.Show()
            Dim groups = CType(Ui.Get(config, "CBGroupsId"), ComboBox)
            groups.SelectedIndex = 0
            Ui.Click(config, "ButtonRemoveGroup_Click")
            Assert.Equal({"Are you sure you want to remove this group?"}, dialogs.Messages)
            Assert.Equal(New Object() {2, 0}, {groups.Items.Count, groups.SelectedIndex})
        End Using
    End Sub

    <Fact>
    Public Sub TheSetupButtonStartsDalbeTraOnTheAlprFileOfTheSelectedFile()
        Dim file = Program.Runner("setup", 3, 9000)
        Dim setup = Path.ChangeExtension(file, ".alpr")
        IO.File.Delete(setup)
        Dim started As Process = Nothing
        ' The framework's database is made before the setup program opens it too.
        Using dialogs As New Dialogs(answer:=Sub(d) d.BeginInvoke(Sub() Ui.ChooseFile(d, file))), form = Program.Start(Program.Config()), config As New FormConfig()
            config.Initialize(New AppConfig())
            config.Show()
            Ui.Click(config, "ButtonAddFiles_Click")
            Dim files = CType(Ui.Get(config, "LBConfigurationFiles"), ListBox)
            files.ClearSelected()
            Assert.False(CType(Ui.Get(config, "ButtonLite"), Button).Enabled)
            files.SelectedIndex = 0
            Ui.Click(config, "ButtonLite_Click")
            Assert.Equal({"DalbeTra configuration file not found: " & setup}, dialogs.Messages)
            IO.File.WriteAllBytes(setup, {})
            Ui.Click(config, "ButtonLite_Click")
            Try
                Assert.True(Ui.WaitFor(Function()
                                           started = Process.GetProcesses().FirstOrDefault(Function(p) CommandLine(p) = $"{Path.Combine(Program.Installed, "DalbeTra.exe")} {setup}")
                                           Return started IsNot Nothing
                                       End Function), "DalbeTra not started")
            Finally
                started?.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>The program and arguments of a process run by Mono.</summary>
    Private Shared Function CommandLine(process As Process) As String
        Try
            Return String.Join(" ", IO.File.ReadAllText($"/proc/{process.Id}/cmdline").Split(ControlChars.NullChar).Skip(1)).Trim()
        Catch ex As IOException
            Return ""
        End Try
    End Function
End Class
