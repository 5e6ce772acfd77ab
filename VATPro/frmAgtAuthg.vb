''' <summary>
''' Holds the agent sender ID that callers set through LoadAgent (it stays 0 otherwise) and passes
''' it to the dialogs this form opens. Listing authorisation requests runs on a background thread,
''' and its Finish event is routed to Finish. Finish moves the call onto the UI thread, then shows
''' either a report of the successful items or the error description.
''' </summary>
Public Class frmAgtAuthg
    Private Agent_SndrID As Long
    Public Sub LoadAgent(ByVal ID As Long)
        Agent_SndrID = ID
    End Sub
    Private Sub frmAgtAuthg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim ReqAuth As New frmReqAuth
        ReqAuth.LoadAgent(Agent_SndrID)
        ReqAuth.ShowDialog()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim ListIDs() As Long = {Agent_SndrID}
        Dim ListAuth As New EvtaNor.cVATSub(My.Application.DataCon, SToB(SERVSTAT), ListIDs, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
        AddHandler ListAuth.Finish, AddressOf Me.Finish
        ListAuth.UseAltLVOrder = True
        ' The listing call runs off the UI thread, so its results arrive only through the Finish
        ' handler attached above.
        Dim LA As New Threading.Thread(AddressOf ListAuth.ListAuthRequests)
        LA.Start()
    End Sub

    Public Sub Finish(ByVal API As EvtaNor.cVATSub, ByVal Proc As EvtaNor.cVATSub.Process, ByVal RV As Boolean)
        ' Finish can fire after the form has closed, so it returns early rather than touching a
        ' disposed window.
        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Return
        If Me.InvokeRequired Then
            Dim F As New dlg_Finish(AddressOf Finish)
            Try
                ' Invoke re-enters Finish on the UI thread with the same arguments, where
                ' InvokeRequired is false and the Select runs.
                Me.Invoke(F, New Object() {API, Proc, RV})
            Catch ex As InvalidOperationException When Me.IsDisposed OrElse Not Me.IsHandleCreated
            End Try
            Return
        End If
        Select Case Proc
            Case EvtaNor.cVATSub.Process.ListAuthReq
                If RV Then
                    Dim Rp As New frmInvRpt
                    Rp.LoadAgent(Agent_SndrID)
                    ' The report's GroupBox2 is shown only when SERVSTAT equals "1".
                    Rp.GroupBox2.Visible = (SERVSTAT = "1")
                    Rp.lvSucc.Items.Clear()
                    Rp.lvSucc.Items.AddRange(API.Success.ToArray)
                    Rp.ShowDialog()
                Else
                    MsgBox(API.LastErrDesc, MsgBoxStyle.Exclamation, "List Invitations")
                End If
        End Select
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim CheckAu As New frmCheckRel
        CheckAu.LoadAgent(Agent_SndrID)
        CheckAu.ShowDialog()
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
End Class
