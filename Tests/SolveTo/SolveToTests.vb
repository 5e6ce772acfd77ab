Imports SolveTo

Public Class SolveToTests

    <Fact>
    Public Sub PayPeriodList_GivesTextForCodeIgnoringCase()
        Dim L As New PayPeriodList
        Assert.Equal("Monthly", L.GetText("m1"))
        Assert.Equal("Four Weekly", L.GetText("W4"))
        Assert.Equal("", L.GetText("ZZ"))
    End Sub

    <Fact>
    Public Sub TaxYear_RunsFromSixthAprilToFifthApril()
        Dim SD, ED As Date
        GlobalProcs.GetTaxYrDate(#4/5/2024#, SD, ED)
        Assert.Equal(#4/6/2023#, SD)
        Assert.Equal(#4/5/2024#, ED)
        GlobalProcs.GetTaxYrDate(#4/6/2024#, SD, ED)
        Assert.Equal(#4/6/2024#, SD)
        Assert.Equal(#4/5/2025#, ED)
        Assert.Equal(#4/6/2024#, GlobalProcs.GetTaxYrStartDate(#3/1/2025#))
        Assert.Equal(#4/5/2025#, GlobalProcs.GetTaxYrEndDate(#3/1/2025#))
    End Sub

    <Fact>
    Public Sub PeriodNumbers_CountTaxMonthsAndWeeksRoundedUpToThePeriod()
        Assert.Equal(1, GlobalProcs.CalcMonthNo(#5/5/2024#, 1))
        Assert.Equal(2, GlobalProcs.CalcMonthNo(#5/6/2024#, 1))
        Assert.Equal(12, GlobalProcs.CalcMonthNo(#3/10/2025#, 1))
        Assert.Equal(6, GlobalProcs.CalcMonthNo(#7/10/2024#, 3))
        Assert.Equal(1, GlobalProcs.CalcWeekNo(#4/12/2024#, 1))
        Assert.Equal(2, GlobalProcs.CalcWeekNo(#4/13/2024#, 1))
        Assert.Equal(53, GlobalProcs.CalcWeekNo(#4/5/2025#, 1))
        ' The pay-frequency code picks months or weeks; irregular counts as weekly, annual is 12.
        Assert.Equal(6, GlobalProcs.CalcPerNoOld("M3", #7/10/2024#))
        Assert.Equal(4, GlobalProcs.CalcPerNoOld("W2", #4/25/2024#))
        Assert.Equal(3, GlobalProcs.CalcPerNoOld("IR", #4/25/2024#))
        Assert.Equal(12, GlobalProcs.CalcPerNoOld("MA", #4/25/2024#))
    End Sub

    <Fact>
    Public Sub Amounts_AreReadFromTextAndFormatted()
        Assert.Equal(1234.5D, GlobalProcs.CDecS("1,234.5"))
        Assert.Equal(12D, GlobalProcs.CDecS("12abc"))
        Assert.Equal("1210.50", GlobalProcs.AddVString("1,200.5", "10"))
        Assert.Equal("7", GlobalProcs.AddVString("", "7"))
        Assert.Equal("1,234.50", GlobalProcs.FormatC("1234.5"))
        Assert.Equal("", GlobalProcs.FormatC(""))
        Assert.Equal("3.14", GlobalProcs.FormatN("3.14159", 2))
        Dim S As String = "A"
        GlobalProcs.AddString(S, "B", ", ")
        Assert.Equal("A, B", S)
        Assert.True(GlobalProcs.SToB("yes"))
        Assert.False(GlobalProcs.SToB("no"))
    End Sub

    <Fact>
    Public Sub SetOnP32_TotalsStatutoryRecoveryAndTakesAllowanceOffAmountDue()
        Dim R As New P32Rec With {.PAYEIncTax = "1,000.00", .GrossNICs = "400", .AmountDue = "5000",
            .EmpAllow = "1200", .SMPRec = "10", .OSPPRec = "1", .ASPPRec = "2", .SAPRec = "3", .SPBPRec = "4",
            .SMPNIComp = "0.5", .OSPPNIComp = "0.5", .ASPPNIComp = "0", .SAPNIComp = "0", .SPBPNIComp = "1"}
        Dim Rpt As New EmpPaytSchedRpt("2024-04-06", "2024-05-05")
        Rpt.SetOnP32(R)
        Assert.Equal(1000D, Rpt.Tax)
        Assert.Equal(22D, Rpt.StatPaytRec)
        Assert.Equal(3800D, Rpt.AmtDue)
    End Sub

    <Fact>
    Public Sub SummaryPayments_SortByDayThenSubmittedFirst_AndDropRefundsWithSubmission()
        Dim C As New SummaryPaymentsCollection
        C.Add("3", #5/1/2024 10:00:00 AM#, False, False, 50D)
        C.Add("2", #5/1/2024#, True, False, 99D)
        C.Add("1", #4/1/2024#, False, False, 10D)
        C.Add("9", #6/1/2024#, False, True, 5D, "7")
        C.SortList()
        Assert.Equal(3, C.Count)
        Assert.Equal({1L, 2L, 3L}, C.Select(Function(P) P.index).ToArray())
        Assert.Equal(3L, C.LastPaymentID)
        Assert.Equal(-1L, New SummaryPaymentsCollection().LastPaymentID)
    End Sub
End Class
