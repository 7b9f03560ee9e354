''' <summary>
''' Lets the user edit four colors held in FuncsGlobal._liteProperties, using each button's
''' BackColor as the working copy. Load copies the stored colors into the buttons, and each color
''' button opens a ColorDialog that changes only that button. OK writes all four button colors back
''' to the shared properties and closes, while Cancel closes without writing, so choices made here
''' are dropped.
''' </summary>
Public Class FormRoiColors

    Private Sub FormRoiColors_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load

        ' The buttons must be seeded before any edit, since they hold the pending values.
        ButtonRoiInclusion.BackColor = FuncsGlobal._liteProperties._colorRoiInclusion
        ButtonRoiExclusion.BackColor = FuncsGlobal._liteProperties._colorRoiExclusion
        ButtonRoiSelected.BackColor = FuncsGlobal._liteProperties._colorRoiSelected
        ButtonSnapPoint.BackColor = FuncsGlobal._liteProperties._colorSnapPoint

    End Sub
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) _
        Handles ButtonOk.Click

        ' All four are written even if unchanged, and an untouched button writes back the value it
        ' loaded.
        FuncsGlobal._liteProperties._colorRoiInclusion = ButtonRoiInclusion.BackColor
        FuncsGlobal._liteProperties._colorRoiExclusion = ButtonRoiExclusion.BackColor
        FuncsGlobal._liteProperties._colorRoiSelected = ButtonRoiSelected.BackColor
        FuncsGlobal._liteProperties._colorSnapPoint = ButtonSnapPoint.BackColor
        Me.Close()

    End Sub
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) _
        Handles ButtonCancel.Click

        ' Nothing is copied back, so the shared colors keep their load-time values.
        Me.Close()
    End Sub
    Private Sub ButtonRoiInclusion_Click(sender As Object, e As EventArgs) _
        Handles ButtonRoiInclusion.Click

        Dim pDialog As New ColorDialog
        ' Any result other than OK, such as closing the dialog, keeps the button's current color.
        If pDialog.ShowDialog(Me) = DialogResult.OK Then
            ButtonRoiInclusion.BackColor = pDialog.Color
        End If
    End Sub
    Private Sub ButtonRoiExclusion_Click(sender As Object, e As EventArgs) _
        Handles ButtonRoiExclusion.Click

        Dim pDialog As New ColorDialog
        If pDialog.ShowDialog(Me) = DialogResult.OK Then
            ButtonRoiExclusion.BackColor = pDialog.Color
        End If
    End Sub
    Private Sub ButtonRoiSelected_Click(sender As Object, e As EventArgs) _
        Handles ButtonRoiSelected.Click

        Dim pDialog As New ColorDialog
        If pDialog.ShowDialog(Me) = DialogResult.OK Then
            ButtonRoiSelected.BackColor = pDialog.Color
        End If
    End Sub
    Private Sub ButtonSnapPoint_Click(sender As Object, e As EventArgs) _
        Handles ButtonSnapPoint.Click

        Dim pDialog As New ColorDialog
        If pDialog.ShowDialog(Me) = DialogResult.OK Then
            ButtonSnapPoint.BackColor = pDialog.Color
        End If
    End Sub
End Class
