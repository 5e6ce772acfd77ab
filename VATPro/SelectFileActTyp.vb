' Lets the user pick one file from a list and choose whether to view its reply or its receipt. The
' caller fills the list through Add, which keeps each row's key in the item's Tag, then shows the
' form as a dialog and reads Action and Key. Action stays Cancelled unless a view button was used,
' and Key is set only when a row was selected.
Imports VATPro.RefsCol

Friend Class SelectFileActTyp
	Inherits System.Windows.Forms.Form

    Enum ActionTyp
        Cancelled
        ViewReply
        ViewReceipt
    End Enum

	Private m_key As String
	Public m_Action As ActionTyp = ActionTyp.Cancelled
	''' <summary>
	''' Each row shows Name plus a status column; a status other than the three handled leaves the
	''' row with no second column, and Ky is handed back later through Key.
	''' </summary>
	Public Sub Add(ByVal Ky As String, ByVal Name As String, ByVal Sta As Ref.DocStatus)
		With ListView1.Items.Add(Name)
			.Tag = Ky
			Select Case Sta
				Case Ref.DocStatus.Submitted
					.SubItems.Add("Submitted")
				Case Ref.DocStatus.Validated
					.SubItems.Add("Validated")
				Case Ref.DocStatus.Errored
					.SubItems.Add("Has Errors")
			End Select
		End With
	End Sub
	
	Public ReadOnly Property Action() As ActionTyp
		Get
			Action = m_Action
		End Get
	End Property
	
	Public ReadOnly Property Key() As String
		Get
			Key = m_key
		End Get
	End Property

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        SetKey()
    End Sub

    ''' <summary>
    ''' Copies the first selected row's Tag into m_key and closes with OK; with nothing selected it
    ''' does nothing, so Key keeps its earlier value.
    ''' </summary>
    Private Sub SetKey()
        If ListView1.SelectedItems.Count > 0 Then
            m_key = CStr(ListView1.SelectedItems(0).Tag)
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs)
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file.", MsgBoxStyle.Information, "Select File")
        Else
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
            SetKey()
        End If
    End Sub

	Private Sub SelectFile_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
	End Sub
	

    Private Sub CancelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub ViewRecBtn_Click(sender As Object, e As EventArgs) Handles ViewRecBtn.Click
        ' Checking the selection first means ViewReceipt is never reported without a row chosen.
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file.", MsgBoxStyle.Information, "Select File")
        Else
            m_Action = ActionTyp.ViewReceipt
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
            SetKey()
        End If
    End Sub

    Private Sub ViewRepBtn_Click(sender As Object, e As EventArgs) Handles ViewRepBtn.Click
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file.", MsgBoxStyle.Information, "Select File")
        Else
            m_Action = ActionTyp.ViewReply
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
            SetKey()
        End If
    End Sub
End Class
