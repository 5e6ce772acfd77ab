''' <summary>
''' Shows one penalty record. LoadRec copies its fields into the form's controls, formatting dates
''' and amounts through MiscFunctions, and fills two list views with one row per late submission and
''' one per appeal. It also stores the record ID so that ViewFDBtn can pass it, with the charge
''' reference shown in CRef, to GetFinalDets.GetDets, so LoadRec must run before that button is
''' used.
''' </summary>
Public Class frmPnltyLS
    ''' <summary>
    ''' Set only by LoadRec and stays 0 until LoadRec runs.
    ''' </summary>
    Public VRID As Long

    Public Sub LoadRec(ByVal P As VATProTypes.Penalties.Penalty_Details, ByVal fvrID As Long)
        VRID = fvrID
        PNumber.Text = P.penaltyNumber
        POrder.Text = P.penaltyOrder
        PCategory.Text = P.penaltyCategory
        PStatus.Text = P.penaltyStatus
        FAPInd.Text = P.FAPIndicator
        CreationDt.Text = MiscFunctions.FDate(P.penaltyCreationDate)
        ExpiryDt.Text = MiscFunctions.FDate(P.penaltyExpiryDate)
        ExpiryReason.Text = P.expiryReason
        CommDt.Text = MiscFunctions.FDate(P.communicationsDate)

        ' Clearing first makes a repeat LoadRec call replace the rows rather than append to them,
        ' and each list view gets its rows in a single AddRange call.
        lvLS.Items.Clear()
        Dim LL As New List(Of ListViewItem)
        For Each LS As VATProTypes.Penalties.LateSubmission_Details In P.LateSubmission
            Dim LLi As New ListViewItem
            ' The subitem order must match the column order: ID, period, status, start, end, due
            ' and receipt.
            LLi.Text = LS.lateSubmissionID
            LLi.SubItems.Add(LS.taxPeriod)
            LLi.SubItems.Add(LS.taxReturnStatus)
            LLi.SubItems.Add(MiscFunctions.FDate(LS.taxPeriodStartDate))
            LLi.SubItems.Add(MiscFunctions.FDate(LS.taxPeriodEndDate))
            LLi.SubItems.Add(MiscFunctions.FDate(LS.taxPeriodDueDate))
            LLi.SubItems.Add(MiscFunctions.FDate(LS.returnReceiptDate))
            LL.Add(LLi)
        Next
        lvLS.Items.AddRange(LL.ToArray)

        lvAI.Items.Clear()
        Dim AL As New List(Of ListViewItem)
        For Each AI As VATProTypes.Penalties.appealInformation_Details In P.appealInformation
            Dim AIl As New ListViewItem
            AIl.Text = AI.appealStatus
            AIl.SubItems.Add(AI.appealLevel)
            AL.Add(AIl)
        Next
        lvAI.Items.AddRange(AL.ToArray)

        CRef.Text = P.chargeReference
        CAmt.Text = MiscFunctions.FCurr(P.chargeAmount)
        COutstand.Text = MiscFunctions.FCurr(P.chargeOutstandingAmount)
        CDueDt.Text = MiscFunctions.FDate(P.chargeDueDate)
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub FAPInd_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FAPInd.TextChanged

    End Sub

    Private Sub ViewFDBtn_Click(sender As Object, e As EventArgs) Handles ViewFDBtn.Click
        ' Reads the reference from CRef, so it is whatever LoadRec put there.
        GetFinalDets.GetDets(Me, VRID, CRef.Text)
    End Sub
End Class
