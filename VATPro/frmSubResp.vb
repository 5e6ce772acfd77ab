Imports VATPro.RTI
Imports LandaVio.GlobalProcs

Friend Class frmSubResp

    ''' <summary>
    ''' Call this before showing the form; the form loads nothing on its own.
    ''' </summary>
    Public Sub Init(ByVal subID As Int64)
        ' Fills the form off the database record

        Dim resp As LandaVio.SubResponse
        resp = My.Application.DataCon.GetSubmissionResponse(subID)

        vrn.Text = resp.VRN
        CompName.Text = resp.CompanyName
        periodEndDate.Text = FormatDt(resp.periodEndDate)
        periodStartDate.Text = FormatDt(resp.periodStartDate)
        returnDueDate.Text = FormatDt(resp.returnDueDate)
        RecID.Text = resp.RecID
        subTimeStamp.Text = FormatTs(resp.TimeStamp)
        subSignature.Text = resp.Signature
        ErrorMsg.Text = resp.ErrorMsg
        PeriodKey.Text = resp.PeriodKey
        chkMTD.Checked = SToB(resp.IsMTDSub)

        ' All three panels share one spot in the group box, so these flags alone decide what
        ' shows. The success flag and the hidden MTD checkbox drive the choice.
        pnlMTD.Visible = chkMTD.Checked AndAlso SToB(resp.IsSuccess)
        pnlNonMTD.Visible = Not chkMTD.Checked AndAlso SToB(resp.IsSuccess)
        pnlError.Visible = Not SToB(resp.IsSuccess)

        ' Fill in the panels if we are successful, otherwise display error message
        If SToB(resp.IsSuccess) Then
            processingDate.Text = FormatTs(resp.processingDate)
            PaymentIndicator.Text = resp.PaymentIndicator
            formBundleNumber.Text = resp.formBundleNumber
            chargeRefNumber.Text = resp.chargeRefNumber

            paytDueDate.Text = FormatDt(resp.PaytDueDate)
            vatDecRef.Text = resp.VATDecRef
            paytNotNarr.Text = resp.PaytNotNarr
            netVATDue.Text = FormatCurrStringPS(resp.NetVATDue)

            ' Work out the payment indicator
            If SToB(resp.NilPaytInd) Then
                ' The nil flag is tested first, so if both flags are set this shows NIL. If
                ' neither is set the box is left blank.
                PaytInd.Text = "NIL"
            ElseIf SToB(resp.RepaytInd) Then
                PaytInd.Text = "Repayment"
            Else
                PaytInd.Text = ""
            End If

            DDColDate.Text = FormatDt(resp.DDColDate)
            DDInstrStat.Text = resp.DDInstrStat

            AASBalPayt.Text = FormatCurrStringPS(resp.AASBalPayt)
            InfNotNarr.Text = resp.InfNotNarr
        End If

    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
End Class
