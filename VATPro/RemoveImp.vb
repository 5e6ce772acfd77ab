' Lists earlier imports in the list view when the form loads, then deletes the records of the
' selected import after the user confirms, removing its row only when the deletion succeeds.
Imports LandaVio

Friend Class RemoveImp

    Private Sub CloseBtn_Click(sender As System.Object, e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub RemoveImp_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        popLV()
    End Sub

    Private Sub RemImpBtn_Click(sender As System.Object, e As System.EventArgs) Handles RemImpBtn.Click
        If lvImps.SelectedItems.Count = 0 Then
            MsgBox("Please select an import to remove", MsgBoxStyle.Exclamation, "   Remove Imported Data")
            Exit Sub
        End If
        ' DefaultButton2 makes No the default, so pressing Enter does not delete.
        If MsgBox("Are you sure that you wish to remove the records that were imported?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "   Remove Imported Data") = vbYes Then
            Dim mess As String = ""
            ' The item's Name is kept as the key for removing the row; its Tag carries the import
            ' ID.
            Dim key As String = lvImps.SelectedItems(0).Name
            Dim impID As Long = GlobalProcs.cLongS(CStr(lvImps.SelectedItems(0).Tag))
            ' On failure, the message filled into mess is shown and the row stays in the list.
            If Not My.Application.DataCon.DeleteImport(impID, mess) Then
                MsgBox(mess, MsgBoxStyle.Exclamation, "   Remove Imported Data")
            Else
                lvImps.Items.RemoveByKey(key)
            End If
        End If

    End Sub

    Private Sub popLV()
        My.Application.DataCon.ListImports(lvImps)
    End Sub

End Class
