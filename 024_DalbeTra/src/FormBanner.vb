''' <summary>
''' Shows the text passed to Initialize in LabelMessage on load, so Initialize must run before the
''' form is shown.
''' </summary>
Public Class FormBanner

    Private _message As String = ""

    Public Sub Initialize(msg As String)
        _message = msg
    End Sub

    Private Sub FormBanner_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.LabelMessage.Text = _message
    End Sub
End Class
