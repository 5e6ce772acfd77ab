''' <summary>
''' Shows the financial details HMRC holds for a penalty charge: the totals, the documents and
''' their line items.
''' </summary>
Friend Class frmFinDets

    ''' <summary>
    ''' LoadRec formats the seven account totals with FCurr and then rebuilds both lists from F.
    ''' Both lists are cleared first, so calling it again for another charge replaces the rows
    ''' instead of appending to them.
    ''' </summary>
    Public Sub LoadRec(ByVal F As VATProTypes.FinancialDetails)
        totalOverdue.Text = MiscFunctions.FCurr(F.totalOverdue)
        totalNotYetDue.Text = MiscFunctions.FCurr(F.totalNotYetDue)
        totalBalance.Text = MiscFunctions.FCurr(F.totalBalance)
        totalCredit.Text = MiscFunctions.FCurr(F.totalCredit)
        totalCleared.Text = MiscFunctions.FCurr(F.totalCleared)
        totalAccountPostedInterest.Text = MiscFunctions.FCurr(F.totalAccountPostedInterest)
        totalAccountAccruingInterest.Text = MiscFunctions.FCurr(F.totalAccountAccruingInterest)

        lvDocs.Items.Clear()
        lvItems.Items.Clear()
        ' Each document becomes one lvDocs row. The posting date is the item text and the six
        ' later values are subitems in the order added, so that order must match the lvDocs
        ' columns.
        For Each D As VATProTypes.FinancialDetails.cdocumentDetails In F.documentDetails
            Dim LI As New ListViewItem(MiscFunctions.FDate(D.postingDate))
            LI.SubItems.Add(MiscFunctions.FDate(D.issueDate))
            LI.SubItems.Add(MiscFunctions.FCurr(D.documentTotalAmount))
            LI.SubItems.Add(MiscFunctions.FCurr(D.documentClearedAmount))
            LI.SubItems.Add(MiscFunctions.FCurr(D.documentOutstandingAmount))
            LI.SubItems.Add(MiscFunctions.FCurr(D.interestPostedAmount))
            LI.SubItems.Add(MiscFunctions.FCurr(D.interestAccruingAmount))
            lvDocs.Items.Add(LI)
            ' The line items of every document go into the single lvItems list in document order.
            ' No column ties an item row back to its document row, so selecting a document does
            ' not filter the items.
            For Each I As VATProTypes.FinancialDetails.clineItemDetails In D.lineItemDetails
                Dim LI2 As New ListViewItem(I.chargeDescription)
                LI2.SubItems.Add(MiscFunctions.FDate(I.periodFromDate))
                LI2.SubItems.Add(MiscFunctions.FDate(I.periodToDate))
                ' periodKey is shown as received; apart from chargeDescription, it is the only
                ' line-item value not passed through FDate or FCurr.
                LI2.SubItems.Add(I.periodKey)
                LI2.SubItems.Add(MiscFunctions.FDate(I.netDueDate))
                LI2.SubItems.Add(MiscFunctions.FCurr(I.amount))
                LI2.SubItems.Add(MiscFunctions.FCurr(I.interestPostedAmount))
                LI2.SubItems.Add(MiscFunctions.FCurr(I.interestAccruingAmount))
                lvItems.Items.Add(LI2)
            Next
        Next
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
End Class
