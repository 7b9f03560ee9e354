' Dialog that adds a camera group or renames an existing one, working directly on a list supplied
' by the caller. Initialize must run before OK is pressed: it stores the list and an index, where
' -1 means add. OK rejects blank or already-used IDs, changes the shared list in place and closes
' with DialogResult OK.
Imports System.Windows.Forms

Public Class FormGroupId
    Private _ptr_list_groups As List(Of CamerasGroup) = Nothing
    Private _idGroup As Integer = -1

    Private Sub FormGroupId_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ViewLayout.ApplyLayout(AppGlobals.ColorsLayout, Me, 3)
    End Sub
 
    Public Sub Initialize(ByRef list_groups As List(Of CamerasGroup), ByVal index_group As Integer)
        _ptr_list_groups = list_groups
        _idGroup = index_group

        If _idGroup <> -1 Then
            TBGroupID.Text = _ptr_list_groups(index_group).Id
        End If
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click

        If String.IsNullOrWhiteSpace(TBGroupID.Text) Then
            MsgBox("Invalid group ID", vbOKOnly Or vbExclamation)
            Return
        End If

        ' The edited group's own current ID also counts as taken, so saving an unchanged ID shows
        ' the duplicate message.
        For Each item As CamerasGroup In _ptr_list_groups
            If item.Id = TBGroupID.Text Then
                MsgBox("The Group ID already exists", vbOKOnly Or vbExclamation)
                Return
            End If
        Next

        If _idGroup = -1 Then
            _ptr_list_groups.Add(New CamerasGroup(TBGroupID.Text))
        Else
            _ptr_list_groups(_idGroup).Id = TBGroupID.Text
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
