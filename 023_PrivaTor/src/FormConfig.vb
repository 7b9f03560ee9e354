' Edits a copy of an AppConfig in a dialog. Configuration files picked from disk wait in a local
' list of loose files until they are moved into camera groups held by that copy. Initialize must
' run before the form loads, because the Load handler copies the copy's flags and groups into the
' controls. Each move between the loose list and a group rebuilds both list boxes, and those
' rebuilds also refresh which buttons are enabled. OK closes only when there is at least one
' group, no loose file remains and every group has a file; GetConfig returns the edited copy.
Imports System.IO
Imports System.Collections.Generic

<System.Serializable()>
Public Class FormConfig
    ''' <summary>
    ''' Full paths of files not yet in a group. Entry i matches LBConfigurationFiles item i because
    ''' UpdateViewAlprFiles rebuilds the list box in this order, and the remove, add-to-group and
    ''' Lite handlers rely on that to map selected indices back to paths.
    ''' </summary>
    Dim _alprFiles As New List(Of String)
    ''' <summary>
    ''' Set from a Clone of the object given to Initialize; every checkbox and group edit in this
    ''' form writes here.
    ''' </summary>
    Dim _config As AppConfig = Nothing

    Private Sub FormConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ViewLayout.ApplyLayout(AppGlobals.ColorsLayout, Me, 2)
        ' Needs _config from Initialize. Setting each control here raises its change handler,
        ' which writes the same value straight back to _config.
        DocToForm()
    End Sub

    Public Sub Initialize(ByVal objConfig As AppConfig)
        _config = objConfig.Clone
        UpdateButtonsAvailability()
        ' Items go in this order so the combo index is the DisplayFps value itself (0 Low, 1
        ' Medium, 2 High); DocToForm and CBDisplayFPS_SelectedIndexChanged copy the index both
        ' ways without mapping.
        CBDisplayFPS.Items.Add("Low")           'AppConfig.tDisplayFps.Low
        CBDisplayFPS.Items.Add("Medium")        'AppConfig.tDisplayFps.Medium
        CBDisplayFPS.Items.Add("High")          'AppConfig.tDisplayFps.High
    End Sub

    Private Sub DocToForm()
        CBAutoStart.Checked = _config.AutoStart
        CBBeep.Checked = _config.BeepOnPlateRead
        CBHidden.Checked = _config.HiddenMode
        CBVideoReconnect.Checked = _config.ReconnectVideo
        CBDisplayFPS.SelectedIndex = _config.DisplayFps
        For Each objGroup In _config.GetGroups
            CBGroupsId.Items.Add(objGroup.Id)
        Next
        ' Selects the last group, or -1 when there are none. The explicit refresh below still
        ' covers the case where the index does not change and no change event fires.
        CBGroupsId.SelectedIndex = _config.TotalGroups - 1
        UpdateViewSelectedGroup()
    End Sub

    Public ReadOnly Property GetConfig As AppConfig
        Get
            Return _config
        End Get
    End Property

    Private Sub ButtonAddFiles_Click(sender As Object, e As EventArgs) Handles ButtonAddFiles.Click
        Dim objOpenFileDialog As New OpenFileDialog
        objOpenFileDialog.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
        objOpenFileDialog.FilterIndex = 1
        objOpenFileDialog.RestoreDirectory = True
        objOpenFileDialog.Multiselect = True
        ' In VB, comparing a string to Nothing with = treats Nothing as an empty string. An unset
        ' or empty variable therefore leaves the dialog's default folder, and otherwise the dialog
        ' starts in its cfg subfolder.
        Dim initialDir As String = Environment.GetEnvironmentVariable("VAXALPR_DIR")
        If Not initialDir = Nothing Then objOpenFileDialog.InitialDirectory = initialDir & "\" & "cfg"
        If objOpenFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            For Each strFile In objOpenFileDialog.FileNames
                ' Loose duplicates are found by file name only, so the same name in two folders is
                ' refused. The group check is given the full path.
                If LBConfigurationFiles.Items.Contains(System.IO.Path.GetFileName(strFile)) Then
                    MsgBox("Configuration file " & System.IO.Path.GetFileName(strFile) & " exists already", MsgBoxStyle.Exclamation)
                ElseIf IsFileContainedInAnyGroup(strFile) Then
                    MsgBox("Configuration file " & System.IO.Path.GetFileName(strFile) & " exists already in groups", MsgBoxStyle.Exclamation)
                Else
                    _alprFiles.Add(strFile)
                End If
            Next
            ' The rebuild selects the last loose file, which keeps the Lite button usable.
            UpdateViewAlprFiles()
        End If
    End Sub

    Private Sub ButtonRemoveFiles_Click(sender As Object, e As EventArgs) Handles ButtonRemoveFiles.Click
        If LBConfigurationFiles.SelectedIndex = -1 Then
            MsgBox("Please selected the ALPR files you want to remove first", MsgBoxStyle.Exclamation)
        Else
            ' Selected paths are collected first and removed afterwards: removing inside the loop
            ' would shift _alprFiles so that later selected indices point at the wrong files.
            Dim arrFilesToRemove As New List(Of String)
            For Each indexSelected As Integer In LBConfigurationFiles.SelectedIndices
                arrFilesToRemove.Add(_alprFiles(indexSelected))
            Next
            For Each strFileToRemove In arrFilesToRemove
                _alprFiles.Remove(strFileToRemove)
            Next
            UpdateViewAlprFiles()
        End If
    End Sub

    Private Function IsFileContainedInAnyGroup(ByVal file_name As String) As Boolean
        For Each objGroup In _config.GetGroups()
            If objGroup.Contains(file_name) Then Return True
        Next
        Return False
    End Function

    Private Sub UpdateViewAlprFiles()
        LBConfigurationFiles.Items.Clear()
        For Each strAlprFile In _alprFiles
            LBConfigurationFiles.Items.Add(System.IO.Path.GetFileName(strAlprFile))
        Next
        ' Selects the newest entry, or -1 (no selection) when the list is empty.
        ' UpdateButtonsAvailability reads this selection.
        LBConfigurationFiles.SelectedIndex = _alprFiles.Count - 1
        UpdateButtonsAvailability()
    End Sub

    Private Sub UpdateViewSelectedGroup()
        LBGroupFiles.Items.Clear()

        ' With no group selected the group list stays empty.
        If CBGroupsId.SelectedIndex = -1 Then
        Else
            For Each strFile In _config.GetGroups()(CBGroupsId.SelectedIndex).GetAlprFiles
                LBGroupFiles.Items.Add(System.IO.Path.GetFileName(strFile))
            Next
            LBGroupFiles.SelectedIndex = LBGroupFiles.Items.Count - 1
        End If
        UpdateButtonsAvailability()
    End Sub

    Private Sub ButtonAddGroup_Click(sender As Object, e As EventArgs) Handles ButtonAddGroup.Click
        Dim objFormGroupId As New FormGroupId
        ' On OK the new group's Id is read from the last entry of the shared groups list, so this
        ' code expects FormGroupId to append the group it creates.
        objFormGroupId.Initialize(_config.GetGroups, -1)
        If objFormGroupId.ShowDialog() = Windows.Forms.DialogResult.OK Then
            With _config.GetGroups
                CBGroupsId.Items.Add(.Item(.Count - 1).Id)
                ' Changing the selection raises CBGroupsId_SelectedIndexChanged, which shows the
                ' new group's (empty) file list.
                CBGroupsId.SelectedIndex = .Count - 1
            End With
        End If
    End Sub

    Private Sub ButtonRemoveGroup_Click(sender As Object, e As EventArgs) Handles ButtonRemoveGroup.Click
        If CBGroupsId.SelectedIndex = -1 Then
            MsgBox("No group to be removed", MsgBoxStyle.Exclamation)
        Else
            With _config.GetGroups
                If MsgBox("Are you sure you want to remove this group?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' The removed group's files go back to the loose list, so OK will refuse until
                    ' they are placed in a group again.
                    For Each strFile In .Item(CBGroupsId.SelectedIndex).GetAlprFiles
                        _alprFiles.Add(strFile)
                    Next
                    .RemoveAt(CBGroupsId.SelectedIndex)
                    ' The combo item is removed at the same index as the group, which keeps the
                    ' combo items aligned with the groups list. Afterwards the last group is
                    ' selected, or -1 when none are left.
                    CBGroupsId.Items.RemoveAt(CBGroupsId.SelectedIndex)
                    CBGroupsId.SelectedIndex = .Count - 1
                End If
            End With
            UpdateViewAlprFiles()
            UpdateViewSelectedGroup()
        End If
    End Sub

    Private Sub ButtonAddFileToGroup_Click(sender As Object, e As EventArgs) Handles ButtonAddFileToGroup.Click
        If LBConfigurationFiles.SelectedIndices.Count = 0 Then
            MsgBox("Please selected the source ALPR file/s to add to the group", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim objGroup As CamerasGroup = Nothing
        If CBGroupsId.SelectedIndex = -1 Then
            MsgBox("Please selected the target group", MsgBoxStyle.Exclamation)
            Exit Sub
        Else
            objGroup = _config.GetGroups()(CBGroupsId.SelectedIndex)
        End If
        ' Same two-pass pattern as file removal: indices into _alprFiles stay valid only until the
        ' first Remove.
        Dim arrFilesToRemove As New List(Of String)
        For Each indexSelected As Integer In LBConfigurationFiles.SelectedIndices
            objGroup.add_file(_alprFiles(indexSelected))
            arrFilesToRemove.Add(_alprFiles(indexSelected))
        Next
        For Each strFile In arrFilesToRemove
            _alprFiles.Remove(strFile)
        Next
        UpdateViewAlprFiles()
        UpdateViewSelectedGroup()
    End Sub

    Private Sub ButtonRemoveFileFromGroup_Click(sender As Object, e As EventArgs) Handles ButtonRemoveFileFromGroup.Click
        If LBGroupFiles.SelectedIndex = -1 Then
            MsgBox("No ALPR files to remove from this group", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' A group is always selected here: LBGroupFiles only has items, and so a selection, when
        ' UpdateViewSelectedGroup found a selected group.
        Dim objGroup As CamerasGroup = _config.GetGroups()(CBGroupsId.SelectedIndex)
        Dim arrFilesToRemove As New List(Of String)
        For Each indexSelected As Integer In LBGroupFiles.SelectedIndices
            ' Index i of LBGroupFiles matches file i of the group, because the list box is filled
            ' from GetAlprFiles in order.
            _alprFiles.Add(objGroup.GetAlprFile(indexSelected))
            arrFilesToRemove.Add(objGroup.GetAlprFile(indexSelected))
        Next
        For Each strFile In arrFilesToRemove
            objGroup.remove_file(strFile)
        Next
        UpdateViewAlprFiles()
        UpdateViewSelectedGroup()
    End Sub

    Private Sub CBGroupsId_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBGroupsId.SelectedIndexChanged
        UpdateViewSelectedGroup()
    End Sub

    Private Sub CBAutoStart_CheckedChanged(sender As Object, e As EventArgs) Handles CBAutoStart.CheckedChanged
        _config.AutoStart = CBAutoStart.Checked
    End Sub

    Private Sub CBBeep_CheckedChanged(sender As Object, e As EventArgs) Handles CBBeep.CheckedChanged
        _config.BeepOnPlateRead = CBBeep.Checked
    End Sub

    Private Sub CBDisplayFPS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBDisplayFPS.SelectedIndexChanged
        _config.DisplayFps = CBDisplayFPS.SelectedIndex
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        ' The checks run in order: no groups, then loose files left, then any empty group. The
        ' first failure shows a message and leaves the dialog open.
        If _config.TotalGroups = 0 Then
            MsgBox("Required at least 1 group with ALPR files", MsgBoxStyle.Exclamation)
        ElseIf _alprFiles.Count > 0 Then
            MsgBox("All ALPR files should belong to a group", MsgBoxStyle.Exclamation)
        Else
            For Each objGroup In _config.GetGroups
                If objGroup.GetAlprFiles.Count = 0 Then
                    MsgBox("Defined groups should have at least 1 ALPR files", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Next
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub UpdateButtonsAvailability()
        ' AutoGroup is offered only for the first grouping, when loose files exist and no group
        ' yet. Lite needs a selected loose file because ButtonLite_Click indexes _alprFiles by
        ' that selection.
        ButtonAutoGroup.Enabled = ((_alprFiles.Count > 0) And (_config.TotalGroups = 0))
        ButtonLite.Enabled = ((_alprFiles.Count > 0) And (LBConfigurationFiles.SelectedIndex <> -1))
    End Sub

    Private Sub ButtonAutoGroup_Click(sender As Object, e As EventArgs) Handles ButtonAutoGroup.Click
        ' Moves every loose file into one new group. Selecting index 0 below is correct because
        ' the button is enabled only while there are no groups.
        Dim objGroup As New CamerasGroup("Default")
        For Each strFile In _alprFiles
            objGroup.add_file(strFile)
        Next
        _alprFiles.Clear()
        _config.GetGroups.Add(objGroup)
        CBGroupsId.Items.Add(objGroup.Id)
        ' Changing the selection refreshes the group view through the change handler. The loose
        ' list is then emptied, which disables both AutoGroup and Lite.
        CBGroupsId.SelectedIndex = 0
        UpdateViewAlprFiles()
        UpdateViewSelectedGroup()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        ' Closes without setting DialogResult, so ShowDialog returns Cancel. Checkbox edits made
        ' before this remain in _config.
        Me.Close()
    End Sub


    Private Sub ButtonLite_Click(sender As Object, e As EventArgs) Handles ButtonLite.Click
        ' Combined for the platform: Mono looks for a program's libraries beside the path it is started by.
        Dim strTargetApp As String = Path.Combine(AppGlobals.GetVaxALPRDir, "DalbeTra.exe")
        ' The companion file sits beside the selected one, with ".txt" changed to ".alpr", for
        ' example C:\cfg\cam1.txt becomes C:\cfg\cam1.alpr. Replace is case-sensitive and acts on
        ' every occurrence in the path.
        Dim strComNotifierCfgFile As String = _alprFiles(LBConfigurationFiles.SelectedIndex).Replace(".txt", ".alpr")
        ' The launch is refused if any process with this name is already running, if the
        ' executable is missing, or if the .alpr file is missing, checked in that order.
        If Diagnostics.Process.GetProcessesByName("DalbeTra").Length > 0 Then
            MsgBox(("DalbeTra is already running. Please close before launching a new instance"), MsgBoxStyle.Exclamation)
        ElseIf Not File.Exists(strTargetApp) Then
            MsgBox("Cannot find DalbeTra: " & strTargetApp, MsgBoxStyle.Exclamation)
        ElseIf Not File.Exists(strComNotifierCfgFile) Then
            MsgBox("DalbeTra configuration file not found: " & strComNotifierCfgFile, MsgBoxStyle.Exclamation)
        Else
            ' Quote marks around the path keep a path with spaces as a single argument.
            Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo() With {
                                        .Arguments = String.Format("{0}{1}{0}", ControlChars.Quote, strComNotifierCfgFile),
                                        .FileName = strTargetApp,
                                        .WorkingDirectory = AppGlobals.GetVaxALPRDir})
        End If
    End Sub

    Private Sub CBHidden_CheckedChanged(sender As Object, e As EventArgs) Handles CBHidden.CheckedChanged
        _config.HiddenMode = CBHidden.Checked
    End Sub

    Private Sub CBVideoReconnect_CheckedChanged(sender As Object, e As EventArgs) Handles CBVideoReconnect.CheckedChanged
        _config.ReconnectVideo = CBVideoReconnect.Checked
    End Sub

    Private Sub LBGroupFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBGroupFiles.SelectedIndexChanged

    End Sub

    Private Sub LBConfigurationFiles_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBConfigurationFiles.SelectedIndexChanged
        ' Lite depends on there being a selection, so every selection change rechecks the buttons.
        UpdateButtonsAvailability()
    End Sub
End Class
