' Stands in for HMRC's sandbox (see HmrcSandbox.vb). This file: the VAT API of one organisation.
' Its obligations are the quarters from its registration date up to today; a return submitted for
' an open, ended quarter is checked and kept, fulfilling the obligation. A return that owes VAT is
' a liability; when it came by its due date the direct debit collects it on receipt (a payment),
' else it stays outstanding. A return received late earns a late-submission penalty point, and
' VAT outstanding past its due date a late-payment penalty and interest.
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq

Partial Public Class HmrcSandbox

    Private Class VatRet
        Public Body As JObject
        Public Start, [End], Due As Date
        Public Received As DateTime
        Public Key, FormBundle, ChargeRef, PaymentIndicator As String
        Public Owed As Decimal

        Public ReadOnly Property Paid As Boolean
            Get
                Return PaymentIndicator = "DD"
            End Get
        End Property

        Public ReadOnly Property IsLate As Boolean
            Get
                Return Received.Date > Due
            End Get
        End Property
    End Class

    Private Structure Period
        Public Start, [End], Due As Date
        Public Key As String
    End Structure

    ''' <summary>
    ''' The quarters from the registration date that have begun by today.
    ''' </summary>
    Private Function Periods(O As Org) As List(Of Period)
        Dim L As New List(Of Period)
        Dim S As Date = O.RegDate
        Do While S <= Today
            Dim E As Date = S.AddMonths(3).AddDays(-1)
            L.Add(New Period With {.Start = S, .End = E, .Due = E.AddMonths(1).AddDays(7), .Key = E.ToString("yy") & "A" & ((E.Month - 1) \ 3 + 1)})
            S = E.AddDays(1)
        Loop
        Return L
    End Function

    Private Function Money(D As Decimal) As JValue
        Return New JValue(Decimal.Round(D, 2))
    End Function

    Private Sub VatApi(Ctx As HttpListenerContext, M As String, VRN As String, What As String, Arg As String)
        If Not Text.RegularExpressions.Regex.IsMatch(VRN, "^\d{9}$") Then
            Fail(Ctx, 400, "VRN_INVALID", "The provided Vrn is invalid")
            Return
        End If
        Dim O As Org = Nothing
        If Not Orgs.TryGetValue(VRN, O) Then
            Fail(Ctx, 403, "CLIENT_OR_AGENT_NOT_AUTHORISED", "The client and/or agent is not authorised")
            Return
        End If
        Dim Q = Ctx.Request.QueryString
        Dim FromDt, ToDt As Date
        If What = "obligations" OrElse What = "liabilities" OrElse What = "payments" Then
            Dim OpenOnly As Boolean = What = "obligations" AndAlso Q("status") = "O"
            If What = "obligations" AndAlso Q("status") IsNot Nothing AndAlso Q("status") <> "O" AndAlso Q("status") <> "F" Then
                Fail(Ctx, 400, "INVALID_STATUS", "Invalid status")
                Return
            End If
            If Not DateRange(Ctx, Q, OpenOnly, FromDt, ToDt) Then Return
        End If
        Select Case What & " " & M
            Case "obligations GET"
                Dim A As New JArray
                For Each P In Periods(O)
                    Dim R As VatRet = If(O.Returns.ContainsKey(P.Key), O.Returns(P.Key), Nothing)
                    If Q("status") = "O" AndAlso R IsNot Nothing OrElse Q("status") = "F" AndAlso R Is Nothing Then Continue For
                    If Q("from") IsNot Nothing AndAlso (P.End < FromDt OrElse P.Start > ToDt) Then Continue For
                    Dim J As New JObject From {{"start", IsoDate(P.Start)}, {"end", IsoDate(P.End)}, {"due", IsoDate(P.Due)}, {"status", If(R Is Nothing, "O", "F")}, {"periodKey", P.Key}}
                    If R IsNot Nothing Then J("received") = IsoDate(R.Received)
                    A.Add(J)
                Next
                If A.Count = 0 Then NotFound(Ctx) Else Json(Ctx, 200, New JObject From {{"obligations", A}})
            Case "returns POST"
                SubmitReturn(Ctx, O)
            Case "returns GET"
                If Arg = "" OrElse Not O.Returns.ContainsKey(Arg) Then
                    NotFound(Ctx)
                Else
                    Dim J As JObject = CType(O.Returns(Arg).Body.DeepClone, JObject)
                    J.Remove("finalised")
                    Json(Ctx, 200, J)
                End If
            Case "liabilities GET"
                Dim A As New JArray(From R In O.Returns.Values Where R.Owed > 0 AndAlso R.End >= FromDt AndAlso R.Start <= ToDt Order By R.Start
                                    Select New JObject From {{"taxPeriod", New JObject From {{"from", IsoDate(R.Start)}, {"to", IsoDate(R.End)}}},
                                        {"type", "VAT Return Debit Charge"}, {"originalAmount", Money(R.Owed)}, {"outstandingAmount", Money(If(R.Paid, 0D, R.Owed))}, {"due", IsoDate(R.Due)}})
                If A.Count = 0 Then NotFound(Ctx) Else Json(Ctx, 200, New JObject From {{"liabilities", A}})
            Case "payments GET"
                Dim A As New JArray(From R In O.Returns.Values Where R.Paid AndAlso R.Received.Date >= FromDt AndAlso R.Received.Date <= ToDt Order By R.Received
                                    Select New JObject From {{"amount", Money(R.Owed)}, {"received", IsoDate(R.Received)}})
                If A.Count = 0 Then NotFound(Ctx) Else Json(Ctx, 200, New JObject From {{"payments", A}})
            Case "penalties GET"
                Json(Ctx, 200, Penalties(O))
            Case "financial-details GET"
                Dim R As VatRet = O.Returns.Values.SelectMany(Function(X) {X, PenaltyCharge(X)}).FirstOrDefault(Function(X) X IsNot Nothing AndAlso X.ChargeRef <> "" AndAlso X.ChargeRef = Arg)
                If R Is Nothing Then NotFound(Ctx) Else Json(Ctx, 200, FinancialDetails(R))
            Case Else
                Fail(Ctx, 404, "MATCHING_RESOURCE_NOT_FOUND", "A resource with the name in the request can not be found in the API")
        End Select
    End Sub

    Private Sub NotFound(Ctx As HttpListenerContext)
        Fail(Ctx, 404, "NOT_FOUND", "The remote endpoint has indicated that no data can be found")
    End Sub

    ''' <summary>
    ''' The from and to dates of a query: both given, in order and at most a year apart (they may
    ''' both be left out when Optional).
    ''' </summary>
    Private Function DateRange(Ctx As HttpListenerContext, Q As Collections.Specialized.NameValueCollection, IsOptional As Boolean, ByRef FromDt As Date, ByRef ToDt As Date) As Boolean
        Dim Fmt As String = "yyyy-MM-dd"
        Dim Inv = Globalization.CultureInfo.InvariantCulture
        If IsOptional AndAlso Q("from") Is Nothing AndAlso Q("to") Is Nothing Then Return True
        If Not Date.TryParseExact(Q("from"), Fmt, Inv, Globalization.DateTimeStyles.None, FromDt) Then
            Fail(Ctx, 400, "INVALID_DATE_FROM", "Invalid date from")
        ElseIf Not Date.TryParseExact(Q("to"), Fmt, Inv, Globalization.DateTimeStyles.None, ToDt) Then
            Fail(Ctx, 400, "INVALID_DATE_TO", "Invalid date to")
        ElseIf ToDt < FromDt OrElse (ToDt - FromDt).TotalDays > 366 Then
            Fail(Ctx, 400, "INVALID_DATE_RANGE", "Invalid date range")
        Else
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' A VAT return: checked field by field and against the boxes' sums, then against the
    ''' organisation's obligations; kept with HMRC's receipt.
    ''' </summary>
    Private Sub SubmitReturn(Ctx As HttpListenerContext, O As Org)
        Dim B As JObject = ReadJson(Ctx)
        Dim Errs As New JArray
        Dim Boxes As String() = {"vatDueSales", "vatDueAcquisitions", "totalVatDue", "vatReclaimedCurrPeriod", "netVatDue",
                                 "totalValueSalesExVAT", "totalValuePurchasesExVAT", "totalValueGoodsSuppliedExVAT", "totalAcquisitionsExVAT"}
        If B Is Nothing Then
            Fail(Ctx, 400, "INVALID_REQUEST", "Invalid request")
            Return
        End If
        Dim V As New Dictionary(Of String, Decimal)
        For Each N In Boxes
            Dim T As JToken = B(N)
            If T Is Nothing OrElse (T.Type <> JTokenType.Float AndAlso T.Type <> JTokenType.Integer) Then
                Errs.Add(New JObject From {{"code", "INVALID_MONETARY_AMOUNT"}, {"message", "amounts should be a monetary value (to 2 decimal places), between -9,999,999,999,999.99 and 9,999,999,999,999.99"}, {"path", "/" & N}})
            Else
                V(N) = CDec(T)
            End If
        Next
        If CStr(B("periodKey")) Is Nothing OrElse Not Text.RegularExpressions.Regex.IsMatch(CStr(B("periodKey")), "^(\d{2}[A-Z][A-Z0-9]|#\d{3})$") Then
            Errs.Add(New JObject From {{"code", "INVALID_PERIODKEY"}, {"message", "period key should be a 4 character string"}, {"path", "/periodKey"}})
        End If
        If Errs.Count = 0 Then
            If V("totalVatDue") <> V("vatDueSales") + V("vatDueAcquisitions") Then
                Errs.Add(New JObject From {{"code", "VAT_TOTAL_VALUE"}, {"message", "totalVatDue should be equal to vatDueSales + vatDueAcquisitions"}, {"path", "/totalVatDue"}})
            End If
            If V("netVatDue") <> Math.Abs(V("totalVatDue") - V("vatReclaimedCurrPeriod")) Then
                Errs.Add(New JObject From {{"code", "VAT_NET_VALUE"}, {"message", "netVatDue should be the difference between the largest and the smallest values among totalVatDue and vatReclaimedCurrPeriod"}, {"path", "/netVatDue"}})
            End If
        End If
        If Errs.Count > 0 Then
            Fail(Ctx, 400, "INVALID_REQUEST", "Invalid request", Errs)
            Return
        End If
        Dim Key As String = CStr(B("periodKey"))
        Dim P As Period = Periods(O).FirstOrDefault(Function(X) X.Key = Key)
        If B("finalised") Is Nothing OrElse B("finalised").Type <> JTokenType.Boolean OrElse Not CBool(B("finalised")) Then
            Fail(Ctx, 403, "NOT_FINALISED", "User has not declared VAT return as final")
        ElseIf O.Returns.ContainsKey(Key) Then
            Fail(Ctx, 403, "DUPLICATE_SUBMISSION", "The VAT return was already submitted for the given period.")
        ElseIf P.Key Is Nothing Then
            Fail(Ctx, 403, "NOT_FOUND", "The remote endpoint has indicated that there is no obligation for the given period key.")
        ElseIf P.End >= Today Then
            Fail(Ctx, 403, "TAX_PERIOD_NOT_ENDED", "The remote endpoint has indicated that the submission is for a tax period that has not ended.")
        Else
            Dim R As New VatRet With {.Body = B, .Key = Key, .Start = P.Start, .End = P.End, .Due = P.Due, .Received = DateTime.UtcNow,
                .FormBundle = NewID("0123456789", 12), .Owed = V("totalVatDue") - V("vatReclaimedCurrPeriod")}
            If R.Owed > 0 Then
                R.ChargeRef = "XM00" & NewID("0123456789", 10)
                R.PaymentIndicator = If(R.IsLate, "BANK", "DD")
            Else
                R.PaymentIndicator = "BANK"
            End If
            O.Returns(Key) = R
            Dim J As New JObject From {{"processingDate", IsoStamp(R.Received)}, {"paymentIndicator", R.PaymentIndicator}, {"formBundleNumber", R.FormBundle}}
            If R.ChargeRef <> "" Then J("chargeRefNumber") = R.ChargeRef
            Dim Answer As String = J.ToString(Newtonsoft.Json.Formatting.None)
            Ctx.Response.Headers("X-CorrelationId") = Guid.NewGuid.ToString
            Ctx.Response.Headers("Receipt-ID") = Guid.NewGuid.ToString
            Ctx.Response.Headers("Receipt-Timestamp") = IsoStamp(R.Received)
            Using SHA As SHA256 = SHA256.Create()
                Ctx.Response.Headers("Receipt-Signature") = Convert.ToBase64String(SHA.ComputeHash(Text.Encoding.UTF8.GetBytes(Answer)))
            End Using
            Reply(Ctx, 201, "application/json", Answer)
        End If
    End Sub

    ''' <summary>
    ''' A late-submission point for each return received after its due date (a charge of £200 at
    ''' the threshold of 4 points), and a late-payment penalty (2%) on each charge still
    ''' outstanding after its due date, accruing until it is charged.
    ''' </summary>
    Private Function Penalties(O As Org) As JObject
        Dim Late = O.Returns.Values.Where(Function(R) R.IsLate).OrderBy(Function(R) R.Start).ToList
        Dim Unpaid = O.Returns.Values.Where(Function(R) R.Owed > 0 AndAlso Not R.Paid AndAlso R.Due < Today).OrderBy(Function(R) R.Start).ToList
        Dim LSP As New JArray
        For I As Integer = 0 To Late.Count - 1
            Dim R = Late(I)
            Dim D As New JObject From {{"penaltyNumber", (I + 1).ToString("000000000000")}, {"penaltyOrder", (I + 1).ToString("00")}, {"penaltyCategory", If(I >= 3, "T", "P")},
                {"penaltyStatus", "ACTIVE"}, {"frequencyAdjustmentPointIndicator", ""}, {"penaltyCreationDate", IsoDate(R.Received)},
                {"penaltyExpiryDate", IsoDate(R.Received.AddMonths(24))}, {"communicationsDate", IsoDate(R.Received)},
                {"lateSubmissions", New JArray(New JObject From {{"lateSubmissionID", "001"}, {"taxPeriod", R.Key}, {"taxReturnStatus", "Fulfilled"},
                    {"taxPeriodStartDate", IsoDate(R.Start)}, {"taxPeriodEndDate", IsoDate(R.End)}, {"taxPeriodDueDate", IsoDate(R.Due)}, {"returnReceiptDate", IsoDate(R.Received)}})},
                {"appealInformation", New JArray}}
            If I >= 3 Then
                D("chargeReference") = "XP" & R.FormBundle
                D("chargeAmount") = Money(200)
                D("chargeOutstandingAmount") = Money(200)
                D("chargeDueDate") = IsoDate(R.Received.AddDays(30))
            End If
            LSP.Add(D)
        Next
        Dim LPP As New JArray
        For Each R In Unpaid
            Dim C As VatRet = PenaltyCharge(R)
            Dim Posted As Decimal = If(C Is Nothing, 0D, C.Owed)
            Dim J As New JObject From {{"principalChargeReference", R.ChargeRef}, {"penaltyCategory", "LPP1"}, {"penaltyStatus", If(C Is Nothing, "A", "P")},
                {"penaltyAmountAccruing", Money(R.Owed * 0.02D - Posted)}, {"penaltyAmountPosted", Money(Posted)}, {"penaltyAmountPaid", Money(0)}, {"penaltyAmountOutstanding", Money(Posted)},
                {"latePaymentPenalty1LowerRateCalculationAmount", Money(R.Owed)}, {"latePaymentPenalty1LowerRatePercentage", 2.0},
                {"latePaymentPenalty1HigherRateCalculationAmount", Money(R.Owed)}, {"latePaymentPenalty1HigherRatePercentage", 2.0},
                {"latePaymentPenalty2Days", "31"}, {"latePaymentPenalty2Percentage", 4.0}, {"penaltyChargeCreationDate", IsoDate(If(C?.Received, Today))},
                {"communicationsDate", IsoDate(If(C?.Received, Today))}, {"penaltyChargeDueDate", IsoDate(If(C?.Due, Today.AddDays(30)))}, {"appealInformation", New JArray},
                {"principalChargeDocNumber", R.FormBundle}, {"principalChargeMainTransaction", "4700"}, {"principalChargeSubTransaction", "1174"},
                {"principalChargeBillingFrom", IsoDate(R.Start)}, {"principalChargeBillingTo", IsoDate(R.End)}, {"principalChargeDueDate", IsoDate(R.Due)},
                {"principalChargeLatestClearing", Nothing}, {"timeToPay", New JArray}}
            If C IsNot Nothing Then J("penaltyChargeReference") = C.ChargeRef
            LPP.Add(J)
        Next
        Dim Points As Integer = Late.Count
        Return New JObject From {
            {"totalisations", New JObject From {{"lateSubmissionPenaltyTotalValue", Money(200 * Math.Max(0, Points - 3))},
                {"penalisedPrincipalTotal", Money(Unpaid.Sum(Function(R) R.Owed))}, {"latePaymentPenaltyPostedTotal", Money(Unpaid.Sum(Function(R) If(PenaltyCharge(R)?.Owed, 0D)))},
                {"latePaymentPenaltyEstimateTotal", Money(Unpaid.Sum(Function(R) R.Owed * 0.02D - If(PenaltyCharge(R)?.Owed, 0D)))}}},
            {"lateSubmissionPenalty", New JObject From {{"summary", New JObject From {{"activePenaltyPoints", Points}, {"inactivePenaltyPoints", 0},
                {"regimeThreshold", 4}, {"penaltyChargeAmount", Money(200 * Math.Max(0, Points - 3))}}}, {"details", LSP}}},
            {"latePaymentPenalty", New JObject From {{"details", LPP}}}}
    End Function

    ''' <summary>
    ''' The late-payment penalty of a return's charge left unpaid, once it is charged: 30 days after
    ''' the VAT fell due, under its own reference, due 30 days later.
    ''' </summary>
    Private Function PenaltyCharge(R As VatRet) As VatRet
        If R.Owed <= 0 OrElse R.Paid OrElse (Today - R.Due).TotalDays <= 30 Then Return Nothing
        Return New VatRet With {.ChargeRef = "XL" & R.FormBundle, .Owed = Decimal.Round(R.Owed * 0.02D, 2), .Start = R.Start, .End = R.End, .Key = R.Key,
            .Received = R.Due.AddDays(30), .Due = R.Due.AddDays(60), .PaymentIndicator = "BANK"}
    End Function

    ''' <summary>
    ''' The charge of a return or of its penalty: what it came to, what is cleared and what is outstanding, with the
    ''' interest running on it since its due date (7.75% a year).
    ''' </summary>
    Private Function FinancialDetails(R As VatRet) As JObject
        Dim Outstanding As Decimal = If(R.Paid, 0D, R.Owed)
        Dim Days As Integer = Math.Max(0, (Today - R.Due).Days)
        ' Interest here runs at a fixed 7.75% a year on each day past the due date, whereas HMRC's
        ' late payment interest rate moves with the Bank of England base rate.
        Dim Interest As Decimal = Decimal.Round(Outstanding * 0.0775D * Days / 365, 2)
        Dim Overdue As Decimal = If(R.Due < Today, Outstanding, 0D)
        Return New JObject From {
            {"totalisation", New JObject From {{"totalOverdue", Money(Overdue)}, {"totalNotYetDue", Money(Outstanding - Overdue)}, {"totalBalance", Money(Outstanding)},
                {"totalCredit", Money(0)}, {"totalCleared", Money(R.Owed - Outstanding)},
                {"additionalReceivableTotalisations", New JObject From {{"totalAccountPostedInterest", Money(0)}, {"totalAccountAccruingInterest", Money(Interest)}}}}},
            {"documentDetails", New JArray(New JObject From {{"postingDate", IsoDate(R.Received)}, {"issueDate", IsoDate(R.Received)},
                {"documentTotalAmount", Money(R.Owed)}, {"documentClearedAmount", Money(R.Owed - Outstanding)}, {"documentOutstandingAmount", Money(Outstanding)},
                {"documentInterestTotals", New JObject From {{"interestPostedAmount", Money(0)}, {"interestAccruingAmount", Money(Interest)}}},
                {"lineItemDetails", New JArray(New JObject From {{"chargeDescription", If(R.ChargeRef.StartsWith("XL"), "VAT Late Payment Penalty", "VAT Return")}, {"periodFromDate", IsoDate(R.Start)}, {"periodToDate", IsoDate(R.End)},
                    {"periodKey", R.Key}, {"netDueDate", IsoDate(R.Due)}, {"amount", Money(R.Owed)},
                    {"lineItemInterestDetails", New JObject From {{"interestKey", "01"}, {"interestStartDate", IsoDate(R.Due)}, {"currentInterestRate", 7.75},
                        {"interestPostedAmount", Money(0)}, {"interestAccruingAmount", Money(Interest)}}}})}})}}
    End Function

End Class
