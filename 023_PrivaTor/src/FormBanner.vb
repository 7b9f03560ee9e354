''' <summary>
''' The borderless banner shown while ALPR starts: a message and the progress in percent.
''' </summary>
Public Class FormBanner
    Inherits System.Windows.Forms.Form

    Friend WithEvents LabelMessage As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .ForeColor = Color.White,
        .Font = New Font("Calibri", 14.25!, FontStyle.Bold)}
    Friend WithEvents ProgressBarLaunch As New ProgressBar With {.Dock = DockStyle.Bottom, .Height = 12}

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(900, 60)
        Me.BackColor = Color.FromArgb(51, 51, 51)
        Me.TopMost = True
        Me.ShowInTaskbar = False
        Me.Controls.Add(LabelMessage)
        Me.Controls.Add(ProgressBarLaunch)
    End Sub

    Public Sub Initialize(msg As String)
        LabelMessage.Text = msg
        ProgressBarLaunch.Value = 0
    End Sub

    Public Sub UpdateProgress(perc_completed As Integer)
        ProgressBarLaunch.Value = perc_completed
    End Sub
End Class
