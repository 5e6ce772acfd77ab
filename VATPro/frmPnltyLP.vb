' Shows one late-payment penalty: LoadRec copies each field of the supplied record into the form's
' controls, formatting amounts with MiscFunctions.FCurr and dates with FDate. It also fills two
' list views, one with appeal rows and one with time-to-pay rows. The VAT return ID passed to
' LoadRec is kept in VRID, and the view-details button hands it to GetFinalDets.GetDets along with
' the displayed charge reference. LoadRec therefore has to run before that button is used.
Imports HSDVATControls
Public Class frmPnltyLP
    ''' <summary>
    ''' Set only in LoadRec; until then it holds the Long default of 0.
    ''' </summary>
    Private VRID As Long
    Public Sub LoadRec(ByVal P As VATProTypes.Penalties.latePaymentPenalty_Details, ByVal fvrID As Long)
        VRID = fvrID
        principalChargeReference.Text = P.principalChargeReference
        penaltyCategory.Text = P.penaltyCategory
        penaltyStatus.Text = P.penaltyStatus
        penaltyAmountAccruing.Text = MiscFunctions.FCurr(P.penaltyAmountAccruing)
        penaltyAmountPosted.Text = MiscFunctions.FCurr(P.penaltyAmountPosted)
        penaltyAmountPaid.Text = MiscFunctions.FCurr(P.penaltyAmountPaid)
        penaltyAmountOutstanding.Text = MiscFunctions.FCurr(P.penaltyAmountOutstanding)

        latePaymentPenalty1LowerRateCalculationA.Text = MiscFunctions.FCurr(P.LPP1LRCalculationAmount)
        latePaymentPenalty1LowerRatePercentage.Text = P.LPP1LRPercentage
        latePaymentPenalty1HigherRateCalculation.Text = MiscFunctions.FCurr(P.LPP1HRCalculationAmount)
        latePaymentPenalty1HigherRatePercentage.Text = P.LPP1HRPercentage

        latePaymentPenalty2Days.Text = P.LPP2Days
        latePaymentPenalty2Percentage.Text = P.LPP2Percentage

        penaltyChargeCreationDate.Text = MiscFunctions.FDate(P.penaltyChargeCreationDate)
        communicationsDate.Text = MiscFunctions.FDate(P.communicationsDate)
        penaltyChargeReference.Text = P.penaltyChargeReference
        penaltyChargeDueDate.Text = MiscFunctions.FDate(P.penaltyChargeDueDate)

        '-----------------------------------------------------------
        '   Appeal Information
        '-----------------------------------------------------------
        lvAI.Items.Clear()
        ' The rows were cleared just above, so calling LoadRec again replaces the list instead of
        ' appending to it. Rows are gathered here and added with a single AddRange.
        Dim LVIs1 As New List(Of ListViewItem)
        For Each AI As VATProTypes.Penalties.appealInformation_Details In P.appealInformation
            Dim NewLvi As New ListViewItem
            ' The status is the item text and the level is its first subitem, so the columns run
            ' status, then level.
            NewLvi.Text = AI.appealStatus
            NewLvi.SubItems.Add(AI.appealLevel)
            LVIs1.Add(NewLvi)
        Next

        lvAI.Items.AddRange(LVIs1.ToArray)

        principalChargeDocNumber.Text = P.principalChargeDocNumber
        principalChargeMainTransaction.Text = P.principalChargeMainTransaction
        principalChargeSubTransaction.Text = P.principalChargeSubTransaction
        principalChargeBillingFrom.Text = MiscFunctions.FDate(P.principalChargeBillingFrom)
        principalChargeBillingTo.Text = MiscFunctions.FDate(P.principalChargeBillingTo)
        principalChargeDueDate.Text = MiscFunctions.FDate(P.principalChargeDueDate)
        principalChargeLatestClearing.Text = MiscFunctions.FDate(P.principalChargeLatestClearing)

        '-----------------------------------------------------------
        '   Time To Pay
        '-----------------------------------------------------------
        lvTTP.Items.Clear()
        Dim LVIs2 As New List(Of ListViewItem)
        For Each TTP As VATProTypes.Penalties.timeToPay_Details In P.timeToPay
            Dim NewLvi As New ListViewItem
            ' The start date fills the first column and the end date the second, both formatted by
            ' FDate.
            NewLvi.Text = MiscFunctions.FDate(TTP.TTPStartDate)
            NewLvi.SubItems.Add(MiscFunctions.FDate(TTP.TTPEndDate))
            LVIs2.Add(NewLvi)
        Next
        lvTTP.Items.AddRange(LVIs2.ToArray)
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub


    Private Sub FAPInd_TextChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub ViewFDBtn_Click(sender As Object, e As EventArgs) Handles ViewFDBtn.Click
        ' The reference is read back from the text box, which LoadRec filled from
        ' P.penaltyChargeReference.
        GetFinalDets.GetDets(Me, VRID, penaltyChargeReference.Text)
    End Sub
End Class
