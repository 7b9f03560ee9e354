''' <summary>
''' A modal dialog that edits a working copy of a ConfigDoc. The caller runs DocToForm first; it
''' stores objDoc.Clone() in _config, fills the controls and keeps the license array for the GPU
''' checkbox and the analytics dialog. The OK button runs FormToDoc, which checks and writes each
''' field into _config and closes with DialogResult.OK only when every check passes, after which the
''' caller reads GetConfig. Countries and USA states move from available to selected list boxes, and
''' update_status_buttons_countries_states recomputes which buttons are enabled after each change.
''' The ROI, video, analytics and results buttons open child dialogs whose results replace the
''' matching part of _config when they return OK.
''' </summary>
Public Class FormSetup

    ''' <summary>
    ''' Starts as a new ConfigDoc so GetConfig has a value before DocToForm runs; DocToForm then
    ''' replaces it with objDoc.Clone(), and edits go to that clone rather than to objDoc.
    ''' </summary>
    Private _config As ConfigDoc = New ConfigDoc()

    Private _countries As Countries = New Countries()

    ''' <summary>
    ''' Kept from DocToForm and later passed to FormAnalytics; Nothing makes DocToForm disable the
    ''' GPU checkbox.
    ''' </summary>
    Private _ptr_license_status As vaxocr_api_dotnet.LicenseStatus() = Nothing

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        '' Combo box setup
        '' Background mode combo 
        CBBackgroundMode.Items.Add("Dark on Light")
        ' Item order matters: FormToDoc stores SelectedIndex + 1 and DocToForm subtracts 1, so
        ' Dark on Light is 1, Light on Dark 2 and Both 3.
        CBBackgroundMode.Items.Add("Light on Dark")
        CBBackgroundMode.Items.Add("Both")

        ' Image rotation 
        CBImageRotation.Items.Add("0")
        ' get_combo_index_from_int_value compares CInt of each item with the stored rotation, so
        ' every item here must stay a plain integer string.
        CBImageRotation.Items.Add("90")
        CBImageRotation.Items.Add("180")
        CBImageRotation.Items.Add("270")
        ' Index 0 stays selected until DocToForm picks the stored rotation.
        CBImageRotation.SelectedIndex = 0

        '' OcrComplexity  module area 
        CBOcrComplexity.Items.Add("Low")
        ' Stored as SelectedIndex + 1, so Low is 1, Medium 2 and High 3.
        CBOcrComplexity.Items.Add("Medium")
        CBOcrComplexity.Items.Add("High")

        '' Plate Find Depth  
        CBFindDepth.Items.Add("Low")
        ' Same one-based mapping as the complexity combo: Low 1, Medium 2, High 3.
        CBFindDepth.Items.Add("Medium")
        CBFindDepth.Items.Add("High")

        '' Image to report when multiple images available  
        CBReportedImage.Items.Add("First")
        ' Stored as SelectedIndex + 1: First 1, Middle 2, Last 3.
        CBReportedImage.Items.Add("Middle")
        CBReportedImage.Items.Add("Last")

        ' Unlike the other combos, the operating mode is stored as the raw index: Free Flow 0,
        ' Signaled 1, Both 2.
        CBOperatingMode.Items.Add("Free Flow")
        CBOperatingMode.Items.Add("Signaled")
        CBOperatingMode.Items.Add("Both")

        ' Fill country available list
        Dim num_countries = _countries.GetNumCountries()
        ' Country names, not indexes, are copied to the selected list and to ConfigDoc, so this
        ' list only supplies strings.
        For idx = 0 To num_countries - 1
            LBCountriesAvailable.Items.Add(_countries.CountryName(idx))
        Next

        ' These states can only be picked while United States is in the selected countries list.
        For Each state In CountryStates.GetStatesUSA
            LBStatesUsaAvailable.Items.Add(state)
        Next

    End Sub

    ''' <summary>
    ''' Sub-dialog results are written into this object as soon as those dialogs return OK, but form
    ''' fields reach it only through FormToDoc.
    ''' </summary>
    ReadOnly Property GetConfig As ConfigDoc
        Get
            Return _config
        End Get
    End Property


    Public Sub DocToForm(objDoc As ConfigDoc, license_status As vaxocr_api_dotnet.LicenseStatus())

        _config = objDoc.Clone()
        _ptr_license_status = license_status
        ' With no license array the GPU checkbox is disabled. Otherwise only an entry whose entity
        ' code is 115 sets its Enabled state. If several entries match, the last one wins; if none
        ' match, the checkbox keeps its designer setting.
        If (_ptr_license_status Is Nothing) Then
            CBEnableGPU.Enabled = False
        Else
            For Each license In _ptr_license_status
                Dim imod_code = license.GetEntityCode
                If (imod_code = 115) Then
                    CBEnableGPU.Enabled = license.IsEnabled
                End If
            Next
        End If
        ' ---------- OCR module text boxes configuration 
        TBInstanceId.Text = objDoc.InstanceID().ToString()
        TBMinGlobalConfidence.Text = objDoc.MinGlobalConfidence().ToString()
        TBMinCharConfidence.Text = objDoc.AlprMinCharConfidence().ToString()
        TBMinCharHeight.Text = objDoc.MinCharsHeight().ToString()
        TBMaxCharHeight.Text = objDoc.MaxCharsHeight().ToString()
        ' The stored mode is one-based, so a stored 2 selects index 1. A value that maps outside
        ' -1 to Count - 1 makes the SelectedIndex assignment throw.
        CBBackgroundMode.SelectedIndex = objDoc.BackgroundMode() - 1
        TBMinNumChars.Text = objDoc.MinNumberCharacters().ToString()
        TBMaxNumChars.Text = objDoc.MaxNumberCharacters().ToString()
        TBMaxSlopeAngle.Text = objDoc.MaxSlopAngle().ToString()
        CBGrammarStrict.Checked = objDoc.CountryGrammarStrict()
        CBOcrComplexity.SelectedIndex = objDoc.OcrComplexity() - 1
        CBFindDepth.SelectedIndex = objDoc.FindPlateDepth() - 1
        TBPlateDuplicatedTimeout.Text = objDoc.RemoveFromDuplicateListTimeOut().ToString()
        TBMaxPlatesDistance.Text = objDoc.DifferentPlatesDistance().ToString()
        TBMinRecognitionPeriod.Text = objDoc.MPRecognitionPeriod().ToString()
        TBMinPlateOccurrences.Text = objDoc.MinNumOccurrences().ToString()
        TBMaxPlateOccurrences.Text = objDoc.MaxNumOccurrences().ToString()
        CBReportedImage.SelectedIndex = objDoc.MultiPlateImageReport() - 1
        ' Zero-based, so the stored value is used as the index directly.
        CBOperatingMode.SelectedIndex = objDoc.OperatingMode()
        ' The stored value must fall inside the track bar's Minimum and Maximum, otherwise the
        ' assignment throws.
        TrackBarCPUResources.Value = objDoc.OcrCpuGreed()
        ' A stored 180 matches item "180" at index 2. A value not in the list returns -1, which
        ' leaves the combo with no selection.
        CBImageRotation.SelectedIndex = get_combo_index_from_int_value(CBImageRotation, objDoc.ImageRotation)

        CBMotionDetection.Checked = objDoc.EnableMotionDetection
        CBImageContrastEnhancement.Checked = objDoc.EnableImageContrastEnhancement
        CBMultipleCountriesBalance.Checked = objDoc.EnableMultipleCountriesBalance
        CBSlantCorrection.Checked = objDoc.EnableSlantCorrection
        CBEnableGPU.Checked = objDoc.EnableGPU
        CBOcrDebug.Checked = objDoc.OcrDebugMode

        ' Countries selected list.
        LBCountriesSelected.Items.Clear()
        ' The list is cleared first so that calling DocToForm again replaces entries instead of
        ' adding to them.
        For Each country In objDoc.AlprCountries
            LBCountriesSelected.Items.Add(country)
        Next
        ' Selects the last country. An empty list gives -1, meaning no selection.
        LBCountriesSelected.SelectedIndex = objDoc.AlprCountries.Count - 1

        LBStateUsaSelected.Items.Clear()
        For Each state In objDoc.AlprStates
            LBStateUsaSelected.Items.Add(state)
        Next
        ' Same as for countries: the last state is selected, or -1 when the list is empty.
        LBStateUsaSelected.SelectedIndex = objDoc.AlprStates.Count - 1

        ' Update status buttons Countries
        update_status_buttons_countries_states()

    End Sub

    ''' <summary>
    ''' Fields are handled top to bottom, and the function returns False at the first one
    ''' proc_integer_value rejects or at the states check. Assignments made before that point stay
    ''' in _config, so a failed attempt can leave it partly updated.
    ''' </summary>
    Private Function FormToDoc() As Boolean
        '' Transfer information to config doc
        '' Load form data to config doc structure 
        If (Not FuncsGlobal.proc_integer_value(_config.InstanceID, TBInstanceId.Text, 0, Integer.MaxValue, "Instance ID")) Then
            Return False
        End If
        If (Not FuncsGlobal.proc_integer_value(_config.MinGlobalConfidence, TBMinGlobalConfidence.Text, 0, 100, "Minimum Global Confidence")) Then
            Return False
        End If

        If (Not FuncsGlobal.proc_integer_value(_config.AlprMinCharConfidence, TBMinCharConfidence.Text, 0, 100, "Minimum Character Confidence")) Then
            Return False
        End If

        If (Not FuncsGlobal.proc_integer_value(_config.MinCharsHeight, TBMinCharHeight.Text, 13, 70, "Minimum Character Height")) Then
            Return False
        End If

        ' The lower bound is the minimum height set just above, so the order matters. With a
        ' minimum of 20, a maximum of 15 is rejected. If this check ran first, it would compare
        ' against the previous minimum.
        If (Not FuncsGlobal.proc_integer_value(_config.MaxCharsHeight, TBMaxCharHeight.Text, _config.MinCharsHeight, 70, "Maximum Character Height")) Then
            Return False
        End If

        _config.BackgroundMode = CBBackgroundMode.SelectedIndex + 1
        _config.OperatingMode = CBOperatingMode.SelectedIndex
        If (Not FuncsGlobal.proc_integer_value(_config.MinNumberCharacters, TBMinNumChars.Text, 2, 12, "Minimum number of characters")) Then
            Return False
        End If

        ' As with character heights, the maximum count is bounded below by the minimum count just
        ' validated.
        If (Not FuncsGlobal.proc_integer_value(_config.MaxNumberCharacters, TBMaxNumChars.Text, _config.MinNumberCharacters, 12, "Maximum number of characters")) Then
            Return False
        End If

        If (Not FuncsGlobal.proc_integer_value(_config.MaxSlopAngle, TBMaxSlopeAngle.Text, 0, 40, "Maximum slope angle")) Then
            Return False
        End If

        ' The track bar value goes through ToString so the same validator can enforce the 1 to 100
        ' range.
        If (Not FuncsGlobal.proc_integer_value(_config.OcrCpuGreed, TrackBarCPUResources.Value.ToString, 1, 100, "OCR CPU resources interval")) Then
            Return False
        End If

        _config.CountryGrammarStrict = CBGrammarStrict.Checked
        _config.OcrComplexity = CBOcrComplexity.SelectedIndex + 1
        _config.FindPlateDepth = CBFindDepth.SelectedIndex + 1

        If (Not FuncsGlobal.proc_integer_value(_config.RemoveFromDuplicateListTimeOut, TBPlateDuplicatedTimeout.Text, 0, Integer.MaxValue, "Duplicated timout")) Then
            Return False
        End If

        If (Not FuncsGlobal.proc_integer_value(_config.DifferentPlatesDistance, TBMaxPlatesDistance.Text, 0, Integer.MaxValue, "Maximum Plates Distance")) Then
            Return False
        End If

        If (Not FuncsGlobal.proc_integer_value(_config.MPRecognitionPeriod, TBMinRecognitionPeriod.Text, 0, Integer.MaxValue, "Minimum Recognition Period")) Then
            Return False
        End If

        If (Not FuncsGlobal.proc_integer_value(_config.MinNumOccurrences, TBMinPlateOccurrences.Text, 0, Integer.MaxValue, "Minimum number same plate occurrences")) Then
            Return False
        End If

        ' The lower bound is the MinNumOccurrences just stored, so the maximum can never be saved
        ' below the minimum.
        If (Not FuncsGlobal.proc_integer_value(_config.MaxNumOccurrences, TBMaxPlateOccurrences.Text, _config.MinNumOccurrences, Integer.MaxValue, "Minimum number same plate occurrences")) Then
            Return False
        End If

        ' Stores the selected combo item itself, which is one of the rotation strings added in
        ' New.
        _config.ImageRotation = CBImageRotation.SelectedItem
        _config.EnableMotionDetection = CBMotionDetection.Checked
        _config.EnableImageContrastEnhancement = CBImageContrastEnhancement.Checked
        _config.EnableMultipleCountriesBalance = CBMultipleCountriesBalance.Checked
        _config.EnableSlantCorrection = CBSlantCorrection.Checked
        _config.EnableGPU = CBEnableGPU.Checked
        _config.OcrDebugMode = CBOcrDebug.Checked

        ' One-based, matching the subtraction in DocToForm.
        _config.MultiPlateImageReport = CBReportedImage.SelectedIndex + 1
        ' Add config doc content with new selected country/ies list.
        _config.AlprCountries.Clear()
        ' The selected list box order, as arranged with the up and down buttons, becomes the order
        ' of AlprCountries.
        For Each country In LBCountriesSelected.Items
            _config.AlprCountries.Add(country)
        Next

        ' States are rebuilt on every save. They are kept only when United States is among the
        ' selected countries. A non-empty state list without it blocks saving, while an empty
        ' state list always passes.
        _config.AlprStates().Clear()
        If (LBStateUsaSelected.Items.Count > 0) Then
            If (_config.AlprCountries.Contains("United States")) Then
                For Each state In LBStateUsaSelected.Items
                    _config.AlprStates.Add(state)
                Next
            Else
                MsgBox("Please add USA or remove selected states from list", vbExclamation + vbOKOnly + vbDefaultButton1, Nothing)
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Maps True to index 0 and False to index 1.
    ''' </summary>
    Private Function proc_boolean_to_combo_index(value As Boolean) As Integer

        If (value) Then
            Return 0
        End If
        Return 1
    End Function


    ''' <summary>
    ''' Linear search from the first item. CInt is applied to every item before a match, so a
    ''' non-numeric item throws. If no item matches, the result is -1.
    ''' </summary>
    Private Function get_combo_index_from_int_value(obj_combo As ComboBox, value As Integer) As Integer
        For idx = 0 To obj_combo.Items.Count - 1
            If (CInt(obj_combo.Items(idx)) = value) Then
                Return idx
            End If
        Next
        Return -1

    End Function

    ''' <summary>
    ''' Closes without running FormToDoc, so DialogResult never becomes OK on this path.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' If validation fails the form stays open, so the user can correct the field that was
    ''' reported.
    ''' </summary>
    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        If (FormToDoc()) Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both Add buttons; the sender decides which available and selected list
    ''' pair is used.
    ''' </summary>
    Private Sub ButtonAddCountryState_Click(sender As Object, e As EventArgs) Handles ButtonAddCountry.Click, ButtonAddStateUSA.Click
        If (sender Is ButtonAddCountry) Then
            AddNewCountryState(LBCountriesAvailable, LBCountriesSelected)
        Else
            AddNewCountryState(LBStatesUsaAvailable, LBStateUsaSelected)
        End If
    End Sub

    ''' <summary>
    ''' Double-click adds only when the matching Add button is enabled, so it follows the same size
    ''' limit and duplicate rule.
    ''' </summary>
    Private Sub LBCountriesStateAvailable_DoubleClick(sender As Object, e As EventArgs) Handles LBCountriesAvailable.DoubleClick, LBStatesUsaAvailable.DoubleClick
        If (sender Is LBCountriesAvailable) Then
            If (ButtonAddCountry.Enabled) Then
                AddNewCountryState(LBCountriesAvailable, LBCountriesSelected)
            End If
        Else
            If (ButtonAddStateUSA.Enabled) Then
                AddNewCountryState(LBStatesUsaAvailable, LBStateUsaSelected)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected entry and keeps the selection at the same position, or at the new last
    ''' entry. For example, removing index 2 from three items leaves two and selects index 1;
    ''' emptying the list leaves -1.
    ''' </summary>
    Private Sub ButtonDeleteCountryState_Click(sender As Object, e As EventArgs) Handles ButtonDeleteCountry.Click, ButtonDeleteStateUSA.Click

        Dim ptr_list_selected = LBCountriesSelected
        If (sender Is ButtonDeleteStateUSA) Then
            ptr_list_selected = LBStateUsaSelected
        End If
        Dim idx = ptr_list_selected.SelectedIndex
        ptr_list_selected.Items.RemoveAt(ptr_list_selected.SelectedIndex)
        If (idx >= ptr_list_selected.Items.Count) Then
            idx = ptr_list_selected.Items.Count - 1
        End If
        ptr_list_selected.SelectedIndex = idx
        update_status_buttons_countries_states()

    End Sub

    ''' <summary>
    ''' Any selection change can alter the Up, Down and Delete states, so the button states are
    ''' recomputed.
    ''' </summary>
    Private Sub LBCountriesStatesSelected_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBCountriesSelected.SelectedIndexChanged, LBStateUsaSelected.SelectedIndexChanged
        update_status_buttons_countries_states()
    End Sub

    Private Sub LBCountriesStatesAvailable_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBCountriesAvailable.SelectedIndexChanged, LBStatesUsaAvailable.SelectedIndexChanged
        update_status_buttons_countries_states()
    End Sub

    ''' <summary>
    ''' Swaps the selected entry with the one above it. The button is enabled only when
    ''' SelectedIndex is above 0, so the target index stays in range.
    ''' </summary>
    Private Sub ButtonUpCountryState_Click(sender As Object, e As EventArgs) Handles ButtonUpCountry.Click, ButtonUpStateUSA.Click
        If (sender Is ButtonUpCountry) Then
            switch_listbox_items(LBCountriesSelected, LBCountriesSelected.SelectedIndex, (LBCountriesSelected.SelectedIndex - 1))
        Else
            switch_listbox_items(LBStateUsaSelected, LBStateUsaSelected.SelectedIndex, (LBStateUsaSelected.SelectedIndex - 1))
        End If

    End Sub


    ''' <summary>
    ''' Swaps with the entry below. The button is enabled only when the selection is not the last
    ''' item.
    ''' </summary>
    Private Sub ButtonDownCountryState_Click(sender As Object, e As EventArgs) Handles ButtonDownCountry.Click, ButtonDownStateUSA.Click
        If (sender Is ButtonDownCountry) Then
            switch_listbox_items(LBCountriesSelected, LBCountriesSelected.SelectedIndex, (LBCountriesSelected.SelectedIndex + 1))
        Else
            switch_listbox_items(LBStateUsaSelected, LBStateUsaSelected.SelectedIndex, (LBStateUsaSelected.SelectedIndex + 1))
        End If

    End Sub

    ''' <summary>
    ''' Copies the string only; the available list keeps the item. The duplicate check lives in the
    ''' Add button's Enabled state, not here.
    ''' </summary>
    Private Sub AddNewCountryState(ptr_list_available As ListBox, ptr_list_selected As ListBox)
        Dim idx = ptr_list_available.SelectedIndex
        If (idx > -1) Then
            ' New selected country 

            ptr_list_selected.Items.Add(ptr_list_available.Items.Item(idx).ToString())
            ' Selecting the new last entry leaves Up enabled and Down disabled once the button
            ' states are refreshed.
            ptr_list_selected.SelectedIndex = ptr_list_selected.Items.Count - 1

            update_status_buttons_countries_states()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every Enabled flag from the current list contents and selections. Up and Down also
    ''' need a non-empty list, which is why they are ANDed with enable_del.
    ''' </summary>
    Private Sub update_status_buttons_countries_states()
        Dim enable_del = LBCountriesSelected.Items.Count > 0
        Dim enable_add = LBCountriesSelected.Items.Count <= 5
        Dim enable_up = LBCountriesSelected.SelectedIndex > 0
        Dim enable_down = LBCountriesSelected.SelectedIndex < LBCountriesSelected.Items.Count - 1
        Dim enable_states_usa As Boolean = False
        ButtonDeleteCountry.Enabled = enable_del
        ButtonUpCountry.Enabled = enable_del And enable_up
        ButtonDownCountry.Enabled = enable_del And enable_down
        ' Add is enabled only below the limit of 6 entries, when an available item is selected and
        ' not already chosen. This keeps duplicates out of the selected list.
        If (LBCountriesAvailable.SelectedItem IsNot Nothing) Then
            ButtonAddCountry.Enabled = enable_add AndAlso Not LBCountriesSelected.Items.Contains(LBCountriesAvailable.SelectedItem.ToString())
        Else
            ButtonAddCountry.Enabled = False
        End If

        ' Usa states 
        enable_states_usa = LBCountriesSelected.Items.Contains("United States")
        ' The state picker is usable only while United States is a selected country. Removing it
        ' leaves any chosen states in place, and FormToDoc then refuses to save.
        LBStatesUsaAvailable.Enabled = enable_states_usa
        If (enable_states_usa) Then
            enable_del = LBStateUsaSelected.Items.Count > 0
            enable_add = LBStateUsaSelected.Items.Count <= 5
            enable_up = LBStateUsaSelected.SelectedIndex > 0
            enable_down = LBStateUsaSelected.SelectedIndex < LBStateUsaSelected.Items.Count - 1
        Else
            enable_del = False
            enable_add = False
            enable_up = False
            enable_down = False
            ' Clearing the available selection makes the later check disable the Add State button.
            LBStatesUsaAvailable.SelectedItem = Nothing
        End If
        ButtonDeleteStateUSA.Enabled = enable_del
        ButtonUpStateUSA.Enabled = enable_del And enable_up
        ButtonDownStateUSA.Enabled = enable_del And enable_down
        If (LBStatesUsaAvailable.SelectedItem IsNot Nothing) Then
            ButtonAddStateUSA.Enabled = enable_add AndAlso Not LBStateUsaSelected.Items.Contains(LBStatesUsaAvailable.SelectedItem.ToString())
        Else
            ButtonAddStateUSA.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The moved item's string is put at index2 and the selection follows it, so repeated Up or
    ''' Down clicks keep moving the same entry.
    ''' </summary>
    Private Sub switch_listbox_items(list_box As ListBox, index1 As Integer, index2 As Integer)
        ' Switch list box index by given index 
        Dim obj1 = list_box.Items.Item(index1)
        Dim obj2 = list_box.Items.Item(index2)
        ' Both items are read before either is replaced, so the swap does not lose the first
        ' value.
        If (obj1 IsNot Nothing And obj2 IsNot Nothing) Then
            Dim str_obj1 = obj1.ToString()
            list_box.Items.Item(index1) = obj2
            list_box.Items.Item(index2) = str_obj1
            list_box.SelectedIndex = index2
        End If
    End Sub

    ''' <summary>
    ''' The ROI dialog opens only when AlprVideoSource returns a value. The returned ROI list
    ''' replaces RoiList only on OK.
    ''' </summary>
    Private Sub ButtonRoiSetup_Click(sender As Object, e As EventArgs) Handles ButtonRoiSetup.Click
        Dim config = _config.AlprVideoSource()
        If (config IsNot Nothing) Then
            Dim obj_roi_config = New FormRoi()
            obj_roi_config.Initialize(config,
                _config.RoiList())
            If (obj_roi_config.ShowDialog() = DialogResult.OK) Then
                _config.RoiList = obj_roi_config.GetRoi()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Video sources are replaced in _config right away when this dialog returns OK, whether or not
    ''' the main form is later saved.
    ''' </summary>
    Private Sub ButtonVideoSetup_Click(sender As Object, e As EventArgs) Handles ButtonVideoSetup.Click
        Dim obj_video_config = New FormVideoConfig()
        obj_video_config.Initialize(_config.VideoSources)
        If (obj_video_config.ShowDialog = DialogResult.OK) Then
            _config.VideoSources = obj_video_config.GetVideoSources
        End If
    End Sub

    ''' <summary>
    ''' Receives the same license array as the GPU checkbox, and replaces VideoAnalytics only on OK.
    ''' </summary>
    Private Sub ButtonAnalyticsSetup_Click(sender As Object, e As EventArgs) Handles ButtonAnalyticsSetup.Click
        Dim obj_analytics_config = New FormAnalytics()
        obj_analytics_config.Initialize(_config.VideoAnalytics, _ptr_license_status)
        If (obj_analytics_config.ShowDialog() = DialogResult.OK) Then
            _config.VideoAnalytics = obj_analytics_config.GetAnalytics
        End If
    End Sub

    ''' <summary>
    ''' The publish settings in _config are replaced only when the results dialog returns OK.
    ''' </summary>
    Private Sub ButtonResults_Click(sender As Object, e As EventArgs) Handles ButtonResults.Click
        Dim ptr_form = New FormResults()
        ptr_form.Initialize(_config.ResultsPublish)
        If (ptr_form.ShowDialog() = DialogResult.OK) Then
            _config.ResultsPublish = ptr_form.GetResults
        End If
    End Sub

    ''' <summary>
    ''' Keeps the label in step with the track bar, including when DocToForm sets its value.
    ''' </summary>
    Private Sub TrackBarCPUResources_ValueChanged(sender As Object, e As EventArgs) Handles TrackBarCPUResources.ValueChanged
        LabelCPUResources.Text = String.Format("CPU Resources: {0}%", TrackBarCPUResources.Value)
    End Sub
End Class
