''' <summary>
''' Shows one agent's invitations in the list view lvSucc and lets the user accept, reject, delete,
''' copy a URL from, or export the rows. The caller sets the agent through LoadAgent. Each row
''' action takes the invitation ID from the first selected row, builds a new EvtaNor.cVATSub from
''' application-wide connection, settings and licence values, and calls it synchronously. After a
''' successful action, RefreshLV lists requests on a background thread, and cVATSub raises Finish,
''' which moves back to the UI thread before replacing the rows.
''' </summary>
Friend Class frmInvRpt

    Private fgShown As Boolean = False
    ''' <summary>
    ''' Agent ID used by delete and refresh; it stays 0 unless LoadAgent is called first.
    ''' </summary>
    Private Agent_SndrID As Long
    Public Sub LoadAgent(ID As Long)
        Agent_SndrID = ID
    End Sub

    Private Sub S_ExpToExcBtn_Click(sender As System.Object, e As System.EventArgs) Handles S_ExpToExcBtn.Click
        Try
            ' One format string for each of the eight sized columns; only positions 2, 5 and 6 are
            ' non-empty. Export errors go to dispErr instead of propagating.
            exportToExcel(Me.lvSucc, New String() {"", "", "d", "", "", "G", "d", ""})
        Catch ex As Exception
            dispErr(ex)
        End Try
    End Sub

    Private Sub frm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The flag makes the column sizing run only the first time this handler runs.
        If fgShown = False Then
            fgShown = True

            'Setting The LV column widths proportional to form width
            'Run on initialization and shown only
            Dim lvFormWidth As Int32 = Me.lvSucc.Width
            ' Each column gets a fixed fraction of the list width, rounded by CInt, and the eight
            ' fractions add up to about 96 percent. For a 1000-pixel list, column 0 gets 96 pixels
            ' and column 7 gets 200.
            Me.lvSucc.Columns(0).Width = CInt(0.09566517189835576 * lvFormWidth)
            Me.lvSucc.Columns(1).Width = CInt(0.14947683109118087 * lvFormWidth)
            Me.lvSucc.Columns(2).Width = CInt(0.10463378176382661 * lvFormWidth)
            Me.lvSucc.Columns(3).Width = CInt(0.09118086696562033 * lvFormWidth)
            Me.lvSucc.Columns(4).Width = CInt(0.08819133034379671 * lvFormWidth)
            Me.lvSucc.Columns(5).Width = CInt(0.12705530642750373 * lvFormWidth)
            Me.lvSucc.Columns(6).Width = CInt(0.10463378176382661 * lvFormWidth)
            Me.lvSucc.Columns(7).Width = CInt(0.20029895366218237 * lvFormWidth)

        End If

    End Sub

    Private Sub CloseBtn_Click(sender As System.Object, e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub AcceptBtn_Click(sender As System.Object, e As System.EventArgs) Handles AcceptBtn.Click
        Dim InvID As String = ""

        If lvSucc.SelectedItems.Count = 0 Then
            MsgBox("Please select an invitation to accept", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Accept Invitation")
            Exit Sub
        End If

        ' Sub-item 8 lies past the eight sized columns and holds the ID passed to the API; only
        ' the first selected row is used.
        InvID = lvSucc.SelectedItems(0).SubItems(8).Text

        Try
            'Comhandler
            Dim SubAPI As New EvtaNor.cVATSub(My.Application.DataCon, RTI.SToB(Properties.SERVSTAT), Nothing, True, Properties.UserSettingsFile, Properties.xmlPath, Licensing.SerNo, Licensing.PinNo, Licensing.LicNo, Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, True)

            ' True marks acceptance, and the reject handler makes the same call with False. A
            ' False return shows no message and leaves the list as it is.
            If SubAPI.AccetoInvitation(InvID, True) Then
                MsgBox("Invitation Accepted")
                RefreshLV()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "   Error Occurred")
        End Try
    End Sub

    Private Sub RejectBtn_Click(sender As System.Object, e As System.EventArgs) Handles RejectBtn.Click
        Dim InvID As String = ""

        If lvSucc.SelectedItems.Count = 0 Then
            MsgBox("Please select an invitation to reject", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Reject Invitation")
            Exit Sub
        End If

        InvID = lvSucc.SelectedItems(0).SubItems(8).Text

        Try
            'Comhandler
            Dim SubAPI As New EvtaNor.cVATSub(My.Application.DataCon, RTI.SToB(Properties.SERVSTAT), Nothing, True, Properties.UserSettingsFile, Properties.xmlPath, Licensing.SerNo, Licensing.PinNo, Licensing.LicNo, Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, True)

            If SubAPI.AccetoInvitation(InvID, False) Then
                MsgBox("Invitation rejected")
                RefreshLV()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "   Error Occurred")
        End Try
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim InvID As String = ""

        If lvSucc.SelectedItems.Count = 0 Then
            MsgBox("Please select an invitation to cancel", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Cancel Invitation")
            Exit Sub
        End If

        InvID = lvSucc.SelectedItems(0).SubItems(8).Text

        Try
            'Comhandler
            Dim SubAPI As New EvtaNor.cVATSub(My.Application.DataCon, RTI.SToB(Properties.SERVSTAT), Nothing, False, Properties.UserSettingsFile, Properties.xmlPath, Licensing.SerNo, Licensing.PinNo, Licensing.LicNo, Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, True)
            ' Deletion uses the agent ID from LoadAgent. A False return shows the API's
            ' LastErrDesc, while exceptions are caught below.
            If SubAPI.DeleteInvitation(Agent_SndrID, InvID) Then
                MsgBox("Invitation Deleted")
                RefreshLV()
            Else
                MsgBox(SubAPI.LastErrDesc, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "   Error Occurred")
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "   Error Occurred")
        End Try
    End Sub

    Private Sub CopyURLBtn_Click(sender As System.Object, e As System.EventArgs) Handles CopyURLBtn.Click
        Dim URL As String = ""
        If lvSucc.SelectedItems.Count = 0 Then
            MsgBox("Please select an invitation to copy the URL for.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Copy URL")
            Exit Sub
        End If

        ' Sub-item 7 holds the URL, which replaces whatever text the clipboard held.
        URL = lvSucc.SelectedItems(0).SubItems(7).Text

        Clipboard.Clear()
        Clipboard.SetText(URL)
    End Sub

    Private Sub RefreshLV()
        ' Scopes the listing to the single agent set through LoadAgent.
        Dim ResList() As Long = {Agent_SndrID}

        'Comhandler
        Dim SubAPI As New EvtaNor.cVATSub(My.Application.DataCon, RTI.SToB(Properties.SERVSTAT), ResList, False, Properties.UserSettingsFile, Properties.xmlPath, Licensing.SerNo, Licensing.PinNo, Licensing.LicNo, Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
        ' The handler and UseAltLVOrder are set before the thread starts, so the completion event
        ' cannot fire unobserved.
        AddHandler SubAPI.Finish, AddressOf Finish
        SubAPI.UseAltLVOrder = True

        ' ListAuthRequests runs off the UI thread so the form stays responsive. The thread is
        ' never joined, and results arrive only through Finish.
        Dim thThread As New Threading.Thread(AddressOf SubAPI.ListAuthRequests)
        thThread.Start()
    End Sub

    Public Sub Finish(ByVal API As EvtaNor.cVATSub, ByVal Proc As EvtaNor.cVATSub.Process, ByVal RV As Boolean)
        'This sub will run in a new thread; therefore, cannot access ANY form control direct
        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Exit Sub
        If Me.InvokeRequired Then
            ' Calls itself again on the UI thread with the same arguments. The filter swallows
            ' InvalidOperationException only if the form was disposed in between, and other errors
            ' reach the worker thread.
            Dim del As New dlg_Finish(AddressOf Finish)
            Dim args() As Object = {API, Proc, RV}
            Try
                Me.Invoke(del, args)
            Catch ex As InvalidOperationException When Me.IsDisposed OrElse Not Me.IsHandleCreated
            End Try
            Exit Sub
        End If

        ' Only ListAuthReq completions are handled; other Process values are ignored.
        Select Case Proc
            Case EvtaNor.cVATSub.Process.ListAuthReq
                If RV = True Then
                    ' Replaces all rows with the API's Success items. On failure the old rows stay
                    ' and the error text is shown.
                    lvSucc.Items.Clear()
                    lvSucc.Items.AddRange(API.Success.ToArray)
                Else
                    MsgBox(API.LastErrDesc, MsgBoxStyle.Exclamation, "List Invitations")
                End If

        End Select
    End Sub
End Class
