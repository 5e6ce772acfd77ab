' Lets the user pick a sender from a combo box and returns its Ref in ID. Callers run LoadList
' first and show the form only when it returns True; OK fills ID.
Option Strict Off
Option Explicit On
Imports LandaVio
Friend Class CapSender
	Inherits System.Windows.Forms.Form
	
	
    Public ID As String = ""
	
	
	Public Function LoadList(ByRef NoSender As Boolean) As Boolean
		
		' Clearing first means Cancel leaves ID empty rather than holding an earlier choice.
		ID = ""
		
		My.Application.DataCon.PopulateRegCB(cboSender, True, False)
		
		Select Case cboSender.Items.Count
			Case 0
				NoSender = True
				LoadList = False
			' A single sender is taken at once, so False tells the caller the form needn't be
			' shown.
			Case 1
				NoSender = False
				Dim lfd As Lists.ListFld = cboSender.Items(0)
                ID = lfd.Ref
                LoadList = False
            Case Else
				'full list
				NoSender = False
                LoadList = True
        End Select

    End Function

    Private Sub CancelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    Private Sub OkBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkBtn.Click
        On Error GoTo Err_Handler

        Dim lfd As Lists.ListFld
        lfd = cboSender.SelectedItem
		' With no selection the form stays open for another try.
		If lfd Is Nothing Then
			MsgBox("Please select a sender", MsgBoxStyle.Exclamation, "   Missing Value")
			cboSender.Focus()
			Exit Sub
        End If

        ID = lfd.Ref
        Me.Close()
        Exit Sub
Err_Handler:
        Call DispErr()
    End Sub
End Class
