' Dialog for editing a ResultsDoc of result-output settings: local saving, a TCP/IP publishing
' address and port, and HTTP-POST XML and JSON targets. The caller hands in the document with
' Initialize before showing the form, the Load handler copies its values into the controls, and OK
' runs FormToDoc to validate and copy them back. The dialog closes with DialogResult.OK only when
' every check passes, after which GetResults gives the edited document.
Imports System.IO

Public Class FormResults

    ''' <summary>
    ''' Starts as a fresh ResultsDoc so the Load handler has something to read even when Initialize
    ''' is never called.
    ''' </summary>
    Private _results As ResultsDoc = New ResultsDoc()

    Private Sub FormResults_Load(sender As Object, e As EventArgs) Handles Me.Load
        DocToForm()
    End Sub

    ''' <summary>
    ''' Must run before the form loads, because the Load handler reads _results once to fill the
    ''' controls.
    ''' </summary>
    Public Sub Initialize(obj_results As ResultsDoc)
        _results = obj_results
    End Sub

    Public ReadOnly Property GetResults() As ResultsDoc
        Get
            Return _results
        End Get
    End Property

    Private Sub DocToForm()
        CBEnableSaveResults.Checked = _results.EnableSaveResults
        TBOutputDir.Text = _results.ResultsDirectory

        TBVaxALPRPortNumber.Text = _results.VaxalprPortNumber.ToString()
        CBEnablePelrarixProtocol.Checked = _results.EnablePublishTcpIp
        TBPelrarixProtocolIP.Text = _results.TcpIpAddress
        TBPelrarixProtocolPort.Text = _results.TcpIpPortNumber.ToString()

        CBEnableHttpPostXML.Checked = _results.EnablehHttpXML
        TBCameraIdXML.Text = _results.CameraIdHttpXML
        TBUrlHttpXML.Text = _results.UrlHttpXML

        CBEnableHttpPostJSON.Checked = _results.EnablehHttpJSON
        TBCameraIdJSON.Text = _results.CameraIdHttpJSON
        TBUrlHttpJSON.Text = _results.UrlHttpJSON
    End Sub

    ''' <summary>
    ''' Checks run in the order they appear and the first failure returns False; settings copied
    ''' into _results before that failure stay assigned.
    ''' </summary>
    Private Function FormToDoc() As Boolean
        ' Any port from 1 to 65535 passes; for example, 0 or 70000 stops the method here.
        If Not FuncsGlobal.proc_integer_value(_results.VaxalprPortNumber, TBVaxALPRPortNumber.Text, 1, 65535, "EvroNor Plates Internal Port Number") Then
            Return False
        End If

        _results.EnablePublishTcpIp = CBEnablePelrarixProtocol.Checked
        _results.TcpIpAddress = TBPelrarixProtocolIP.Text
        ' The address format is checked only when publishing is enabled, yet the port below is
        ' checked either way.
        If _results.EnablePublishTcpIp AndAlso Not FuncsGlobal.TestIPAddressFormat(_results.TcpIpAddress) Then
            MsgBox("Invalid VXPlates TCP/IP Publishing Address", MsgBoxStyle.Exclamation)
            Return False
        End If
        If Not FuncsGlobal.proc_integer_value(_results.TcpIpPortNumber, TBPelrarixProtocolPort.Text, 1, 65535,
                                  "VXPlates TCP/IP Publishing Port Number") Then
            Return False
        End If

        ' Empty camera ID or URL blocks saving only when the XML post is enabled; when it is
        ' disabled, whatever text is present is stored unchecked.
        If CBEnableHttpPostXML.Checked Then
            If TBCameraIdXML.Text = "" Then
                MsgBox("Invalid Camera ID in HTTP-POST XML section", MsgBoxStyle.Exclamation)
                Return False
            End If
            If TBUrlHttpXML.Text = "" Then
                MsgBox("Invalid URL in HTTP-POST XML section", MsgBoxStyle.Exclamation)
                Return False
            End If
        End If
        _results.EnablehHttpXML = CBEnableHttpPostXML.Checked
        _results.CameraIdHttpXML = TBCameraIdXML.Text
        _results.UrlHttpXML = TBUrlHttpXML.Text

        If CBEnableHttpPostJSON.Checked Then
            If TBCameraIdJSON.Text = "" Then
                MsgBox("Invalid Camera ID in HTTP-POST JSON section", MsgBoxStyle.Exclamation)
                Return False
            End If
            If TBUrlHttpJSON.Text = "" Then
                MsgBox("Invalid URL in HTTP-POST JSON section", MsgBoxStyle.Exclamation)
                Return False
            End If
        End If
        _results.EnablehHttpJSON = CBEnableHttpPostJSON.Checked
        _results.CameraIdHttpJSON = TBCameraIdJSON.Text
        _results.UrlHttpJSON = TBUrlHttpJSON.Text

        _results.EnableSaveResults = CBEnableSaveResults.Checked
        _results.ResultsDirectory = TBOutputDir.Text
        ' The directory must exist only when saving is enabled; the user may create it, and any
        ' creation error is shown and stops the save.
        If _results.EnableSaveResults AndAlso
           Not Directory.Exists(_results.ResultsDirectory) Then
            If MsgBox("Output directory does not exists. Create? (Yes/No)", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Try
                    Directory.CreateDirectory(_results.ResultsDirectory)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                    Return False
                End Try
            Else
                MsgBox("Output directory does not exists. Please disable", MsgBoxStyle.Exclamation)
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        ' On a validation failure the form stays open so the user can correct the field named in
        ' the message.
        If FormToDoc() Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Closes without setting DialogResult to OK, so a caller checking for OK treats this as
    ''' cancelled.
    ''' </summary>
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub ButtonDirectory_Click(sender As Object, e As EventArgs) Handles ButtonDirectory.Click
        Using fd As New FolderBrowserDialog()
            If fd.ShowDialog() = DialogResult.OK Then
                TBOutputDir.Text = fd.SelectedPath
            End If
        End Using
    End Sub
End Class
