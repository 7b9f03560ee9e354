''' <summary>
''' Edits one Roi's ID, accepting a new value only if it is a positive number within Integer range
''' and not used by another Roi in the collection. Initialize must run before showing, since the
''' Shown handler and validation read the stored Roi; the OK button and the Enter key share one
''' validation path.
''' </summary>
Public Class FormRoiID

    Private _ptr_roi_collection As RoiCollection = Nothing
    Private _ptr_roi_edit As Roi = Nothing

    Public Sub Initialize(roi_list As RoiCollection, ByRef roi_edit As Roi)
        _ptr_roi_collection = roi_list
        _ptr_roi_edit = roi_edit
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        ' VX-18556 : Invalid ROI ID's can be entered for ROI
        process_ok()
    End Sub

    Private Sub process_ok()
        Dim new_roi_id As String = TBRoiID.Text

        If Trim(new_roi_id) = "" Then
            MsgBox("Region of Interest ID should be numeric greater than zero", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If IsNumeric(new_roi_id) = False Then
            MsgBox("Region of Interest ID should be a positive number", MsgBoxStyle.Exclamation)
            Return
        Else
            ' The CDbl range tests run first and OrElse short-circuits, so CInt never overflows;
            ' for example, 3000000000 fails before conversion.
            If CDbl(new_roi_id) > Integer.MaxValue OrElse CDbl(new_roi_id) < Integer.MinValue OrElse CInt(new_roi_id) <= 0 Then
                MsgBox("Region of Interest ID should be a positive number", MsgBoxStyle.Exclamation)
                Return
            End If
        End If
        ' An unchanged ID skips the lookup, so the Roi is not reported as its own duplicate.
        If new_roi_id <> _ptr_roi_edit.RoiID Then
            Dim temp_roi = _ptr_roi_collection.GetRoiByID(new_roi_id)
            If temp_roi IsNot Nothing Then
                MsgBox("Region of Interest ID cannot be duplicated", MsgBoxStyle.Exclamation)
                Return
            End If
        End If
        ' Reached only after every check passes; each failure returns and leaves the dialog open.
        _ptr_roi_edit.RoiID = new_roi_id
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub FormRoiID_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        TBRoiID.Text = _ptr_roi_edit.RoiID
    End Sub

    Private Sub TBRoiID_KeyDown(sender As Object, e As KeyEventArgs) Handles TBRoiID.KeyDown
        If e.KeyCode = Keys.Enter Then
            process_ok()
        End If
    End Sub
End Class
