''' <summary>
''' A dialog for choosing a mapping profile from lstH, showing the chosen profile's pairings in
''' lvPairings through the PopulateMappingProfDlg delegate, which is passed the item's Ref.
''' _ProfileName holds that Ref, and IsOK turns True only when OK is pressed with a selection, so
''' callers read both after the form closes. The delegate must be set before any item is selected,
''' because showProfile invokes it without a null check.
''' </summary>
Friend Class frmSelMpProf
    Public IsOK As Boolean = False
    Public SubTyp As String = ""
    Public _ProfileName As String = ""
    Public PopulateMappingProfDlg As cImportBase.dlg_PopulateMappingProf

    Private Sub CancelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelBtn.Click

        Me.Close()

    End Sub


    Private Sub lstH_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstH.SelectedIndexChanged

        showProfile()

    End Sub
    Private Sub showProfile()
        ' Cleared first so an empty selection leaves no stale profile name behind.
        _ProfileName = ""
        Dim prof_fld = CType(lstH.SelectedItem, LandaVio.Lists.ListFld)
        If prof_fld Is Nothing Then
            lvPairings.Items.Clear()
            Exit Sub
        End If

        _ProfileName = prof_fld.Ref
        PopulateMappingProfDlg.Invoke(lvPairings, prof_fld.Ref)
    End Sub

    Private Sub frmSelMpProf_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        showProfile()

    End Sub

    Private Sub OkBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkBtn.Click
        ' Cancel and the close box both leave IsOK False.
        If lstH.SelectedIndex < 0 Then

            MsgBox("Please select a profile to be used.", MsgBoxStyle.Exclamation, "   Invalid Value")
            Exit Sub
        Else
            IsOK = True
        End If

        Me.Close()

    End Sub
End Class
