Imports VATPro.RefsCol

''' <summary>
''' Lists the tracked documents and returns the chosen one's key through Key when the dialog ends
''' with OK.
''' </summary>
Friend Class SelectFile

    Private m_key As String = ""

    ''' <summary>
    ''' Each row's Tag holds the caller's key. A status other than the three listed leaves the
    ''' Status column blank.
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

    Public ReadOnly Property Key() As String
        Get
            Key = m_key
        End Get
    End Property

    Private Sub SetKey()
        If ListView1.SelectedItems.Count = 0 Then
            MsgBox("Please select a file.", MsgBoxStyle.Information, "Select File")
        Else
            m_key = CStr(ListView1.SelectedItems(0).Tag)
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        SetKey()
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        SetKey()
    End Sub

    Private Sub CancelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub
End Class
