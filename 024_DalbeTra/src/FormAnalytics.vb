' A Windows Forms dialog for editing an AnalyticsDoc's dangerous-goods, iSpeed and
' direction-filter settings. The caller passes in the document and license statuses through
' Initialize. On load, DocToForm copies the document into the controls and enables features
' according to the license entity codes. OK runs FormToDoc, which validates the inputs and writes
' them back. Only when that succeeds does it set DialogResult to OK, after which the caller reads
' the result through GetAnalytics.
Imports vaxocr_api_dotnet

Public Class FormAnalytics

    ''' <summary>
    ''' A default instance, so loading and GetAnalytics still work if Initialize was never called.
    ''' </summary>
    Private _analytics As AnalyticsDoc = New AnalyticsDoc
    ''' <summary>
    ''' When this is Nothing, both licensed feature controls are disabled on load.
    ''' </summary>
    Private _ptr_license_status() As LicenseStatus

    Private Sub FormAnalytics_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DocToForm()
    End Sub

    ''' <summary>
    ''' Call this before showing the form, because the Load handler reads both fields.
    ''' </summary>
    Public Sub Initialize(obj_analytics As AnalyticsDoc, ptr_license_status() As LicenseStatus)
        _analytics = obj_analytics
        _ptr_license_status = ptr_license_status
    End Sub

    Public ReadOnly Property GetAnalytics() As AnalyticsDoc
        Get
            Return _analytics
        End Get
    End Property

    Private Sub DocToForm()
        '-------------------------------------------------------------------------
        ' Dangerous Goods
        CBDangerousGoods.Checked = _analytics.EnableDangerousGoods
        '-------------------------------------------------------------------------
        ' iSpeed
        CBEnableSpeed.Checked = _analytics.EnableVehicleSpeedCalculation
        TBiSpeedCalibration.Text = ""
        ResetCalibrationValues()
        ' The value is shown with four decimals, so 1.5 appears as "1.5000".
        TBiSpeedCorrectionFactor.Text = String.Format("{0:0.0000}", _analytics.SpeedCorrectionValue)
        '-------------------------------------------------------------------------
        ' Filter by vehicle direction
        Dim moving_away As Boolean = False
        Dim approaching As Boolean = False
        Dim unknown_direction As Boolean = False
        ' One stored value holds three direction flags; FormToDoc encodes them back the same way.
        AnalyticsDoc.DecodeVehicleDirection(_analytics.FilterByVehicleDirection, moving_away, approaching, unknown_direction)
        CBVehicleMovingAway.Checked = moving_away
        CBVehiclesApproaching.Checked = approaching
        CBVehiclesUnknownDirection.Checked = unknown_direction
        '-------------------------------------------------------------------------
        ' Check feature availability
        If (_ptr_license_status Is Nothing) Then
            CBDangerousGoods.Enabled = False
            GBiSpeed.Enabled = False
        Else
            For Each license_status As LicenseStatus In _ptr_license_status
                Select Case license_status.GetEntityCode
                    ' Codes 102 and 200 both control dangerous goods, so if both are present the
                    ' later array entry wins. Codes not listed leave the controls in their
                    ' designer state.
                    Case 102, 200
                        CBDangerousGoods.Enabled = license_status.IsEnabled
                    Case 108
                        GBiSpeed.Enabled = license_status.IsEnabled
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first invalid input. The two checkbox assignments, and the calibration
    ''' array if it was reached, are already stored by then.
    ''' </summary>
    Private Function FormToDoc() As Boolean
        _analytics.EnableDangerousGoods = CBDangerousGoods.Checked
        _analytics.EnableVehicleSpeedCalculation = CBEnableSpeed.Checked
        '-------------------------------------------------------------------------
        ' Validate calibration values
        Dim input As String = Trim(TBiSpeedCalibration.Text.Replace(vbCrLf, " "))
        Dim values(AnalyticsDoc.ISPEED_CALIBRATION_PARAMS - 1) As Double
        Dim k As Integer = 0
        Dim tokens() As String = System.Text.RegularExpressions.Regex.Split(input, "\s+\s*")
        ' The token count must equal ISPEED_CALIBRATION_PARAMS exactly, which also keeps k inside
        ' the values array.
        If (tokens.Length <> AnalyticsDoc.ISPEED_CALIBRATION_PARAMS) Then
            MsgBox("Invalid iSpeed calibration values", MsgBoxStyle.Exclamation)
            Return False
        End If
        For Each token As String In tokens
            Try
                ' Any exception during conversion rejects the whole set.
                values(k) = StringToDouble(token)
                k = k + 1
            Catch ex As Exception
                MsgBox("Invalid iSpeed calibration values", MsgBoxStyle.Exclamation)
                Return False
            End Try
        Next
        ' The array is stored only after every token has parsed.
        _analytics.SpeedCalibrationValues = values
        '------------------------------------------------------------------------
        ' Validate correction factor
        Try
            _analytics.SpeedCorrectionValue = StringToDouble(TBiSpeedCorrectionFactor.Text)
        Catch x As Exception
            MsgBox("Invalid iSpeed correction factor", MsgBoxStyle.Exclamation)
            Return False
        End Try
        '-------------------------------------------------------------------------
        ' Filter by vehicle direction
        _analytics.FilterByVehicleDirection = AnalyticsDoc.EncodeVehicleDirection(
            CBVehicleMovingAway.Checked, CBVehiclesApproaching.Checked, CBVehiclesUnknownDirection.Checked
        )
        '-------------------------------------------------------------------------
        Return True
    End Function

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        If (FormToDoc()) Then
            ' Invalid input leaves the dialog open with the message shown.
            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub

    Private Sub ButtonPasteCalibration_Click(sender As Object, e As EventArgs) Handles ButtonPasteCalibration.Click
        ' Pasting happens only when the clipboard holds text. The box is cleared first so the
        ' paste replaces its content.
        Dim dataObject As IDataObject = Clipboard.GetDataObject()
        If (dataObject.GetDataPresent(DataFormats.Text)) Then
            TBiSpeedCalibration.Text = ""
            TBiSpeedCalibration.Paste()
        End If
    End Sub

    ''' <summary>
    ''' Discards unsaved edits by reloading the stored values.
    ''' </summary>
    Private Sub ButtonClearCalibration_Click(sender As Object, e As EventArgs) Handles ButtonClearCalibration.Click
        ResetCalibrationValues()
    End Sub

    ''' <summary>
    ''' Values are written with ten decimals and single spaces, for example {1.5, 2} gives
    ''' "1.5000000000 2.0000000000", which FormToDoc's split parses back.
    ''' </summary>
    Private Sub ResetCalibrationValues()
        TBiSpeedCalibration.Clear()
        Dim values() As Double = _analytics.SpeedCalibrationValues
        For k As Integer = 0 To values.Length - 1
            TBiSpeedCalibration.Text += String.Format("{0:0.0000000000}", values(k))
            If (k < values.Length - 1) Then TBiSpeedCalibration.Text += " "
        Next
    End Sub

End Class
