''' <summary>
''' Lists license statuses in three parallel list boxes and keeps their selections aligned. Process
''' appends one row per status whose entity code is not 200, putting the description in
''' LBProductsAndPlugins and mapping entity type and license type through three-entry name arrays,
''' so those values must be 0 to 2; earlier rows are not cleared. Because every row adds one item to
''' each box, a shared index picks matching entries, and each SelectedIndexChanged handler copies
''' its box's index to the other two. The Ok and Cancel buttons both just close the form.
''' </summary>
Public Class FormLicenseStatus
    Public Sub Process(ptr_list_status As vaxocr_api_dotnet.LicenseStatus())
        Dim VAXOCR_ITEM = New String() {"Unavailable", "Product", "Plugin"}
        Dim VAXOCR_LICENSE = New String() {"Unavailable", "Trial", "Perpetual"}

        For Each this_status In ptr_list_status
            If Not this_status.GetEntityCode() = 200 Then
                LBProductsAndPlugins.Items.Add(this_status.GetEntityDescription())
                LBItemType.Items.Add(VAXOCR_ITEM(this_status.GetEntityType))
                LBLicenseType.Items.Add((VAXOCR_LICENSE(this_status.GetLicenseType)))
            End If
        Next
    End Sub

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        Me.Close()
    End Sub

    Private Sub SelectSameIndex(index As Integer)
        LBProductsAndPlugins.SelectedIndex = index
        LBProductsAndPlugins.SelectedIndex = index
        LBProductsAndPlugins.SelectedIndex = index
    End Sub

    Private Sub LBProductsAndPlugins_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBProductsAndPlugins.SelectedIndexChanged
        LBItemType.SelectedIndex = LBProductsAndPlugins.SelectedIndex
        LBLicenseType.SelectedIndex = LBProductsAndPlugins.SelectedIndex
    End Sub

    Private Sub LBItemType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBItemType.SelectedIndexChanged
        LBProductsAndPlugins.SelectedIndex = LBItemType.SelectedIndex
        LBLicenseType.SelectedIndex = LBItemType.SelectedIndex
    End Sub

    Private Sub LBLicenseType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LBLicenseType.SelectedIndexChanged
        LBProductsAndPlugins.SelectedIndex = LBLicenseType.SelectedIndex
        LBItemType.SelectedIndex = LBLicenseType.SelectedIndex
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub
End Class
