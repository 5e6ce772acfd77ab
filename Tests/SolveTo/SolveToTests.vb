Imports SolveTo

Public Class SolveToTests

    <Fact>
    Public Sub PayPeriodList_GivesTextForCodeIgnoringCase()
        Dim L As New PayPeriodList
        ' "m1" still finds Monthly, so the code match ignores case; an unknown code gives an empty
        ' string.
        Assert.Equal("Monthly", L.GetText("m1"))
        Assert.Equal("Four Weekly", L.GetText("W4"))
        Assert.Equal("", L.GetText("ZZ"))
    End Sub

    <Fact>
    Public Sub TaxYear_RunsFromSixthAprilToFifthApril()
        Dim SD, ED As Date
        ' 5 April is the last day of a tax year and 6 April the first, so these two dates fall in
        ' different years.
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
        ' Tax month 1 runs from 6 April to 5 May, so 5 May is month 1 and 6 May month 2.
        Assert.Equal(1, GlobalProcs.CalcMonthNo(#5/5/2024#, 1))
        Assert.Equal(2, GlobalProcs.CalcMonthNo(#5/6/2024#, 1))
        Assert.Equal(12, GlobalProcs.CalcMonthNo(#3/10/2025#, 1))
        ' 10 July falls in month 4 (6 July to 5 August), which rounds up to the next multiple of
        ' 3, giving 6.
        Assert.Equal(6, GlobalProcs.CalcMonthNo(#7/10/2024#, 3))
        ' Week 1 runs from 6 to 12 April; 5 April 2025 is day 365, which falls in week 53.
        Assert.Equal(1, GlobalProcs.CalcWeekNo(#4/12/2024#, 1))
        Assert.Equal(2, GlobalProcs.CalcWeekNo(#4/13/2024#, 1))
        Assert.Equal(53, GlobalProcs.CalcWeekNo(#4/5/2025#, 1))
        ' The pay-frequency code picks months or weeks; irregular counts as weekly, annual is 12.
        Assert.Equal(6, GlobalProcs.CalcPerNoOld("M3", #7/10/2024#))
        ' 25 April falls in week 3, which W2 rounds up to 4; IR takes week 3 as it stands.
        Assert.Equal(4, GlobalProcs.CalcPerNoOld("W2", #4/25/2024#))
        Assert.Equal(3, GlobalProcs.CalcPerNoOld("IR", #4/25/2024#))
        Assert.Equal(12, GlobalProcs.CalcPerNoOld("MA", #4/25/2024#))
    End Sub

    <Fact>
    Public Sub Amounts_AreReadFromTextAndFormatted()
        Assert.Equal(1234.5D, GlobalProcs.CDecS("1,234.5"))
        ' Grouping commas are skipped, and reading stops at the first non-numeric character.
        Assert.Equal(12D, GlobalProcs.CDecS("12abc"))
        ' The sum comes back with two decimals and no grouping, but with an empty first amount the
        ' second comes back as given.
        Assert.Equal("1210.50", GlobalProcs.AddVString("1,200.5", "10"))
        Assert.Equal("7", GlobalProcs.AddVString("", "7"))
        Assert.Equal("1,234.50", GlobalProcs.FormatC("1234.5"))
        Assert.Equal("", GlobalProcs.FormatC(""))
        Assert.Equal("3.14", GlobalProcs.FormatN("3.14159", 2))
        Dim S As String = "A"
        ' S is passed ByRef, and the separator goes between the old and new text.
        GlobalProcs.AddString(S, "B", ", ")
        Assert.Equal("A, B", S)
        Assert.True(GlobalProcs.SToB("yes"))
        Assert.False(GlobalProcs.SToB("no"))
    End Sub

    <Fact>
    Public Sub EmpPaytSchedRpt_GroupsRowsByPaymentDateInDateOrderWithSectionAndGrandTotals()
        Dim Con As New OleDb.OleDbConnection("Provider=Microsoft.Jet.Oledb.4.0;Data Source=" & TestData.BlankDatabase())
        Con.Open()
        Call New OleDb.OleDbCommand("CREATE TABLE Payts ([Name] TEXT(50), [PmtDate] DATE, [Net] CURRENCY, [PAYETax] CURRENCY, [TotalNIC] CURRENCY, " &
            "[TotalPension] CURRENCY, [StudentLoan] CURRENCY, [TotNonNICTermPayt] CURRENCY)", Con).ExecuteNonQuery()
        ' Cy's StudentLoan is NULL, so the totals below show that it counts as 0.00.
        For Each V As String In {"'Ann', #5/31/2024#, 1500.5, 300, 120, 50, 0, 0", "'Bob', #4/30/2024#, 1000, 150, 60, 25, 10, 0",
                                 "'Cy', #5/31/2024#, 1000, 200, 80, 30, NULL, 0"}
            Call New OleDb.OleDbCommand("INSERT INTO Payts VALUES (" & V & ")", Con).ExecuteNonQuery()
        Next
        Dim Rpt As New EmpPaytSchedRpt("2024-04-06", "2024-06-05")
        ' Rows arrive in name order, but the sections below come out in date order, with Bob's
        ' April before May.
        Dim DR As OleDb.OleDbDataReader = New OleDb.OleDbCommand("SELECT * FROM Payts ORDER BY [Name]", Con).ExecuteReader()
        While DR.Read()
            Rpt.Add(DR)
        End While
        DR.Close()
        Con.Close()
        Assert.Equal({"2024-04-30", "2024-05-31"}, Rpt.Sects.Keys.ToArray())
        Dim May As EmpPaytSchedRpt.Sect = Rpt.Sects("2024-05-31")
        Assert.Equal({"Ann", "31/05/2024", "1,500.50", "300.00", "120.00", "50.00", "0.00"}, May.Rows(0).DataRow)
        ' Ann and Cy: 1,500.50 + 1,000 = 2,500.50 net, and 300 + 200 = 500 PAYE.
        Assert.Equal({"Totals", "", "2,500.50", "500.00", "200.00", "80.00", "0.00"}, May.DataRow)
        ' Adding Bob's April row gives 3,500.50 net, 650 PAYE and 10 student loan.
        Assert.Equal({"Total", "", "3,500.50", "650.00", "260.00", "105.00", "10.00"}, Rpt.DataRow)
        Assert.Equal(105D, Rpt.PenProv)
    End Sub

    <Fact>
    Public Sub SetOnP32_TotalsStatutoryRecoveryAndTakesAllowanceOffAmountDue()
        Dim R As New P32Rec With {.PAYEIncTax = "1,000.00", .GrossNICs = "400", .AmountDue = "5000",
            .EmpAllow = "1200", .SMPRec = "10", .OSPPRec = "1", .ASPPRec = "2", .SAPRec = "3", .SPBPRec = "4",
            .SMPNIComp = "0.5", .OSPPNIComp = "0.5", .ASPPNIComp = "0", .SAPNIComp = "0", .SPBPNIComp = "1"}
        Dim Rpt As New EmpPaytSchedRpt("2024-04-06", "2024-05-05")
        Rpt.SetOnP32(R)
        Assert.Equal(1000D, Rpt.Tax)
        ' The five recoveries come to 10+1+2+3+4 = 20, and the NI compensation to 0.5+0.5+0+0+1 =
        ' 2, so 22 in all.
        Assert.Equal(22D, Rpt.StatPaytRec)
        ' 5,000 due less the 1,200 allowance gives 3,800.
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
        ' "2" and "3" share a day, and the submitted "2" comes first; the refund "9" is not among
        ' the three left.
        Assert.Equal({1L, 2L, 3L}, C.Select(Function(P) P.index).ToArray())
        Assert.Equal(3L, C.LastPaymentID)
        ' An empty collection gives -1 for the last id.
        Assert.Equal(-1L, New SummaryPaymentsCollection().LastPaymentID)
    End Sub
End Class
