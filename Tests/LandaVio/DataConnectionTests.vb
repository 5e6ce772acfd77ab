Imports LandaVio

''' <summary>
''' The data layer's jobs, through DataConnection as the program calls it, each on a fresh copy of
''' the blank database.
''' </summary>
Public Class DataConnectionTests

    ''' <summary>
    ''' Each test opens one connection here and closes it as its last step.
    ''' </summary>
    Private Function OpenBlank() As DataConnection
        Dim Con As New DataConnection(TestData.BlankDatabase(), "DATA_PASSWORD_PLACEHOLDER")
        Con.Open()
        Return Con
    End Function

    ''' <summary>
    ''' SaveVATReg fills R.ID, which is read back here. The cash flag is stored as the text "True"
    ''' or "False".
    ''' </summary>
    Private Function NewReg(Con As DataConnection, Name As String, VRN As String, Optional Cash As Boolean = False) As Long
        Dim R As New VATReg With {.CompanyName = Name, .VRN = VRN, .cashAcc = CStr(Cash)}
        Con.SaveVATReg(R, False)
        Return R.ID
    End Function

    Private Function NewSale(Con As DataConnection, vrID As Long, Inv As String, Dt As String, Net As Decimal, Vat As Decimal,
                             Optional Paid As String = "", Optional Code As String = "", Optional EC As Boolean = False, Optional ImpID As Long = 0) As Sales
        ' Gross is Net + Vat; e.g. 100 + 20 gives 120, which the sales list shows as "£120.00".
        ' Dates go in as "yyyy-MM-dd", while the lists show "dd/MM/yyyy". ImportID is "" for a row
        ' typed in rather than imported.
        Dim S As New Sales With {.vatRegID = CStr(vrID), .InvoiceNo = Inv, .salesDesc = "Sale " & Inv, .invDate = Dt, .PaytDate = Paid,
            .netAmt = Net, .vatAmt = Vat, .grossAmt = Net + Vat, .TxnCode = Code, .toECMbrState = CStr(EC), .ImportID = If(ImpID > 0, CStr(ImpID), "")}
        Con.SaveSales(S)
        Return S
    End Function

    Private Function NewPurchase(Con As DataConnection, vrID As Long, Inv As String, Dt As String, Net As Decimal, RecVAT As Decimal,
                                 Optional NonRec As Decimal = 0, Optional Code As String = "", Optional EC As Boolean = False, Optional ImpID As Long = 0) As Purchases
        ' Gross adds both VAT parts: 200 + 30 + 10 gives 240 for the EC purchase in the nine-box
        ' test.
        Dim P As New Purchases With {.vatRegID = CStr(vrID), .InvoiceNo = Inv, .purchaseDesc = "Purchase " & Inv, .invDate = Dt,
            .netAmt = Net, .RecVAT = RecVAT, .NonRecVAT = NonRec, .grossAmt = Net + RecVAT + NonRec, .TxnCode = Code, .toECMbrState = CStr(EC),
            .ImportID = If(ImpID > 0, CStr(ImpID), "")}
        Con.SavePurchase(P)
        Return P
    End Function

    ''' <summary>
    ''' As the new-return dialog saves: save, allocate the period's sales and purchases, work out
    ''' the boxes and save again.
    ''' </summary>
    Private Function NewReturn(Con As DataConnection, vrID As Long, PSD As String, PED As String, Due As String,
                               Optional UseTxnCode As Boolean = False, Optional AdjVATSales As Decimal = 0) As VATReturn
        Dim Ret As New VATReturn With {.vatRegistrationID = CStr(vrID), .calcVatTots = "True", .periodStartDate = PSD, .periodEndDate = PED,
            .returnDueDate = Due, .AdjVATSales = AdjVATSales}
        ' The first save gives the return its vatRetID. The allocations need that id to tag rows,
        ' so they cannot come before it.
        Assert.True(Con.SaveVATRet(Ret, False))
        ' Allocation is bounded by the period end only. A later return's rows are excluded by the
        ' end date, and earlier ones because they already carry a return.
        Con.AllocSales(Ret.vatRetID, Ret.periodEndDate, vrID)
        Con.AllocPurchases(Ret.vatRetID, Ret.periodEndDate, vrID)
        ' Works the boxes out from the rows just allocated, so it must follow both allocations.
        ' The second save then stores the boxes, and the return is read back to check what was
        ' kept.
        Ret.CalcAmounts(Con, UseTxnCode)
        Con.SaveVATRet(Ret, False)
        Return Con.GetVatRet(Ret.vatRetID)
    End Function

    Private Function Texts(lv As ListView) As String()
        Return lv.Items.Cast(Of ListViewItem).Select(Function(I) I.Text).ToArray
    End Function

    ''' <summary>
    ''' In the order of boxes 1 to 9 on the VAT return.
    ''' </summary>
    Private Function Boxes(R As VATReturn) As Decimal()
        Return {R.VATSales, R.VATAquisitions, R.VATTotal, R.VATPurchases, R.VATNet, R.totalSales, R.totalPurchases, R.totalSupplies, R.totalAquisitions}
    End Function

    <Fact>
    Public Sub VATRegistrations_AreSavedListedFoundByVRNAndDeleted()
        Dim Con = OpenBlank()
        Dim A As Long = NewReg(Con, "Acme Ltd", "123456789")
        NewReg(Con, "Bolt plc", "987654321")
        Dim lv As New ListView
        ' With an empty search, every registration is listed by company name. The VRN shows
        ' grouped 3-4-2, so "123456789" appears as "123 4567 89".
        Con.PopulateVatRegLV(lv, "", "", False)
        Assert.Equal({"Acme Ltd", "Bolt plc"}, Texts(lv))
        Assert.Equal("123 4567 89", lv.Items(0).SubItems(1).Text)
        ' A search for "bolt" finds "Bolt plc", so the name filter ignores case.
        Con.PopulateVatRegLV(lv, "bolt", "", False)
        Assert.Equal({"Bolt plc"}, Texts(lv))
        Assert.Equal(A, Con.GetvrIDforVRN("123456789"))
        ' An unknown VRN gives 0 rather than an error.
        Assert.Equal(0L, Con.GetvrIDforVRN("111111111"))
        Con.DeleteVatReg(Con.GetVATReg(A))
        Assert.Equal(0L, Con.GetvrIDforVRN("123456789"))
        Assert.Equal(1L, Con.GetNoVatRegRecs())
        Con.Close()
    End Sub

    <Fact>
    Public Sub EncryptedColumns_AreStoredEncryptedAndReadBackAsSaved()
        Dim Con = OpenBlank()
        Dim R As New VATReg With {.CompanyName = "Acme Ltd", .VRN = "123456789", .ContactSur = "Smith", .CompanyAddress1 = "1 High St",
            .CompanyPostcode = "AB1 2CD", .VatRegDate = "2020-04-01"}
        Con.SaveVATReg(R, False)
        ' Read through the raw connection, past DataConnection's decryption, to see what is
        ' stored.
        Dim Raw As OleDb.OleDbDataReader = New OleDb.OleDbCommand("SELECT EncContactSur FROM VatRegs", Con.DB_Con).ExecuteReader
        Raw.Read()
        Dim Stored As String = CStr(Raw.Item(0))
        Raw.Close()
        Assert.NotEqual("Smith", Stored)
        Assert.NotEqual("", Stored)
        Dim Back As VATReg = Con.GetVATReg(R.ID)
        Assert.Equal({"Smith", "1 High St", "AB1 2CD", "2020-04-01"}, {Back.ContactSur, Back.CompanyAddress1, Back.CompanyPostcode, Back.VatRegDate})

        Dim S As New SenderRec With {.SenderName = "Agent", .ARN = "XARN1234567"}
        Con.SaveSenderRec(S, False)
        ' After the keys are saved, the sender reads back with both tokens decrypted, with
        ' HMRCAuth "True", and with the ARN saved on the sender record.
        Con.API_SaveKeys(New API_Base With {.sndrID = CStr(S.sndrID), .AccessToken = "at-1", .RefreshToken = "rt-1", .ExpDateUTC = "2030-01-01 10:00:00Z"}, True)
        Dim B As API_Base = Con.API_GetVATRetDataBaseDataForSender(S.sndrID)
        Assert.Equal({"at-1", "rt-1", "XARN1234567", "True"}, {B.AccessToken, B.RefreshToken, B.ARN, B.HMRCAuth})

        Dim Sale As Sales = NewSale(Con, R.ID, "S1", "2024-01-15", 1234.56D, 246.91D)
        Dim SBack As Sales = Con.GetSales(Sale.salesID)
        ' Amounts come back to the penny, e.g. 1234.56 + 246.91 = 1481.47.
        Assert.Equal({1234.56D, 246.91D, 1481.47D}, {SBack.netAmt, SBack.vatAmt, SBack.grossAmt})
        Assert.Equal("Sale S1", SBack.salesDesc)
        Con.Close()
    End Sub

    <Fact>
    Public Sub Senders_AreSavedListedLinkedToRegistrationsAndDeleted()
        Dim Con = OpenBlank()
        Dim A As Long = NewReg(Con, "Acme Ltd", "123456789")
        Dim S As New SenderRec With {.SenderName = "Agent One"}
        Con.SaveSenderRec(S, False)
        Dim lv As New ListView
        Con.PopulateSendersLV(lv)
        Assert.Equal({"Agent One"}, Texts(lv))

        Con.SetLinks(A, S.sndrID)
        ' The linked registration comes back ticked, with its company name in the third column.
        Con.PopulateLinkedVRs(lv, S.sndrID, "", "", True)
        Assert.True(lv.Items(0).Checked)
        Assert.Equal("Acme Ltd", lv.Items(0).SubItems(2).Text)
        ' A linked sender is refused, an unlinked one removed.
        Dim Msg As String = ""
        ' A sender still linked to a registration is not deleted, and the reason comes back in
        ' Msg.
        Con.DeleteSenderRec(S, Msg)
        Assert.NotEqual("", Msg)
        Assert.Equal(1L, Con.GetNoOfSndrs())
        Con.ClearLinks(A, S.sndrID)
        ' Msg still held the first refusal's text before this call, so the "" below shows that the
        ' call resets it.
        Con.DeleteSenderRec(S, Msg)
        Assert.Equal("", Msg)
        Con.PopulateSendersLV(lv)
        Assert.Empty(Texts(lv))
        Con.Close()
    End Sub

    <Fact>
    Public Sub SalesAndPurchases_AreListedByRegistrationAndPeriodAndDuplicatesFound()
        Dim Con = OpenBlank()
        Dim A As Long = NewReg(Con, "Acme Ltd", "123456789")
        Dim B As Long = NewReg(Con, "Bolt plc", "987654321")
        Dim Imp As Long = Con.CreateImportRec("sales.xlsx", "SALES")
        Dim S1 As Sales = NewSale(Con, A, "S1", "2024-01-15", 100D, 20D, ImpID:=Imp)
        NewSale(Con, A, "S2", "2024-04-15", 50D, 10D)
        NewSale(Con, B, "S3", "2024-01-20", 70D, 14D)
        NewPurchase(Con, A, "P1", "2024-02-01", 30D, 6D)
        NewPurchase(Con, A, "P2", "2024-05-01", 40D, 8D)
        Dim lv As New ListView
        ' Only S1 falls in January to March for registration A. S2 is dated April, and S3 belongs
        ' to B.
        Con.PopulateSalesLv(lv, A, "01/01/2024", "31/03/2024", False, False, "", "", False, True, False, False)
        Assert.Equal({"15/01/2024"}, Texts(lv))
        ' The first two columns are skipped. The rest are the invoice, the description, and net,
        ' VAT and gross formatted as pounds with two decimals.
        Assert.Equal({"S1", "Sale S1", "£100.00", "£20.00", "£120.00"}, lv.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(2).Select(Function(I) I.Text).ToArray)
        ' Registration 0, with the ninth argument True, lists the sales of both registrations:
        ' three rows.
        Con.PopulateSalesLv(lv, 0, "", "", False, False, "", "", True, True, False, False)
        Assert.Equal(3, lv.Items.Count)
        ' With no start date, everything up to 31 March is listed: P1 of February, but not P2 of
        ' May.
        Con.PopulatePurchasesLv(lv, A, "", "31/03/2024", False, False, "", "", False, True, False, False)
        Assert.Equal({"01/02/2024"}, Texts(lv))

        ' The same sale again from another import is a duplicate; another amount is not.
        Dim ImpDt As String = ""
        Dim Again As New Sales With {.vatRegID = CStr(A), .InvoiceNo = "S1", .salesDesc = "Sale S1", .invDate = "15/01/2024", .netAmt = 100D,
            .vatAmt = 20D, .grossAmt = 120D, .toECMbrState = "False"}
        ' The same invoice, date and amounts from another import (Imp + 1) counts as a duplicate.
        ' ImpDt comes back holding today's date, which is when the import record was made.
        Assert.True(Con.CheckSalesDuplicate(Again, ImpDt, False, Imp + 1))
        Assert.Equal(Format(Now, "yyyy-MM-dd"), ImpDt)
        Again.netAmt = 101D
        ' A one-pound difference in net makes it a different sale.
        Assert.False(Con.CheckSalesDuplicate(Again, ImpDt, False, Imp + 1))
        Dim PImp As Long = Con.CreateImportRec("purchases.xlsx", "PURCHASES")
        Dim P As Purchases = NewPurchase(Con, B, "P9", "2024-03-03", 10D, 2D, Code:="SRP", ImpID:=PImp)
        ' Cleared so the saved purchase is checked as if it were a new row.
        P.purchaseID = 0
        Assert.True(Con.CheckPurchasesDuplicate(P, ImpDt, True, PImp + 1))
        ' Checked against its own import, the row is not a duplicate of itself.
        Assert.False(Con.CheckPurchasesDuplicate(P, ImpDt, True, PImp))
        Con.Close()
    End Sub

    <Fact>
    Public Sub VATReturn_WorksOutTheNineBoxesFromThePeriodsSalesAndPurchases()
        Dim Con = OpenBlank()
        Dim A As Long = NewReg(Con, "Acme Ltd", "123456789")
        NewSale(Con, A, "S1", "2024-01-15", 1000.99D, 200.2D)
        NewSale(Con, A, "S2", "2024-02-15", 500D, 0D, EC:=True)
        NewSale(Con, A, "S3", "2024-04-15", 80D, 16D)
        NewPurchase(Con, A, "P1", "2024-02-01", 300D, 60D)
        NewPurchase(Con, A, "P2", "2024-03-01", 200D, 30D, 10D, EC:=True)
        Dim R As VATReturn = NewReturn(Con, A, "2024-01-01", "2024-03-31", "2024-05-07")
        ' Box 1 is 200.2: the April sale and S2's zero VAT add nothing. Box 2 is 40, P2's 30 + 10;
        ' box 3 is 240.2. Box 4 is 60 + 30 = 90, and box 5 is 240.2 - 90 = 150.2. Box 6 is 1000.99
        ' + 500 = 1500.99, kept as 1500 whole pounds. Box 7 is 300 + 200 = 500. Boxes 8 and 9 are
        ' the EC rows' nets, 500 and 200.
        Assert.Equal({200.2D, 40D, 240.2D, 90D, 150.2D, 1500D, 500D, 500D, 200D}, Boxes(R))
        ' The April sale waits for the next return.
        Dim lv As New ListView
        Con.PopulateSalesForVRLv(lv, R.vatRetID, 0, 0, 0, False)
        ' The return holds only the two January-to-March sales, listed S2 before S1.
        Assert.Equal({"S2", "S1"}, Texts(lv))
        Con.Close()
    End Sub

    <Fact>
    Public Sub VATReturn_WithTransactionCodes_PostsEachCodeToItsBoxesAndAddsTheAdjustment()
        Dim Con = OpenBlank()
        Dim A As Long = NewReg(Con, "Acme Ltd", "123456789")
        NewSale(Con, A, "S1", "2024-01-15", 1000D, 200D, Code:="")
        NewSale(Con, A, "S2", "2024-01-16", 500D, 0D, Code:="ezg")
        NewSale(Con, A, "S3", "2024-01-17", 300D, 0D, Code:="EXS")
        NewPurchase(Con, A, "P1", "2024-02-01", 300D, 60D, Code:="SRP")
        NewPurchase(Con, A, "P2", "2024-02-02", 200D, 40D, Code:="ESP")
        NewPurchase(Con, A, "P3", "2024-02-03", 100D, 20D, Code:="RSP")
        Dim R As VATReturn = NewReturn(Con, A, "2024-01-01", "2024-03-31", "2024-05-07", True, 5D)
        ' The sales alone give box 1 200 and box 6 1800. P3, coded "RSP", adds its VAT 20 and net
        ' 100, making 220 and 1900. Box 2 is the "ESP" purchase's 40. Box 3 is 220 + 40 + 5
        ' adjustment = 265. Box 4 is 60 + 40 + 20 = 120, and box 5 is 265 - 120 = 145. Box 8 takes
        ' the sale coded "ezg" in lower case, 500, and box 9 the "ESP" net, 200.
        Assert.Equal({220D, 40D, 265D, 120D, 145D, 1900D, 600D, 500D, 200D}, Boxes(R))
        ' Box 1 plus the adjustment: 220 + 5 = 225.
        Assert.Equal(225D, R.ActVATSales)
        Con.Close()
    End Sub

    <Fact>
    Public Sub VATReturn_UnderCashAccounting_TakesWhatWasPaidInThePeriod()
        Dim Con = OpenBlank()
        Dim A As Long = NewReg(Con, "Acme Ltd", "123456789", Cash:=True)
        NewSale(Con, A, "S1", "2024-01-15", 100D, 20D, Paid:="2024-02-01")
        NewSale(Con, A, "S2", "2024-02-15", 50D, 10D, Paid:="2024-04-02")
        NewSale(Con, A, "S3", "2024-03-15", 70D, 14D)
        ' Only S1 was paid within January to March. S2 was paid in April, and S3 has no payment
        ' date, so the return takes VAT 20 and sales 100.
        Dim R As VATReturn = NewReturn(Con, A, "2024-01-01", "2024-03-31", "2024-05-07")
        Assert.Equal(20D, R.VATSales)
        Assert.Equal(100D, R.totalSales)
        Con.Close()
    End Sub

    <Fact>
    Public Sub VATReturns_AreListedWithFiltersAndDeletedFreeingTheirSales()
        Dim Con = OpenBlank()
        Dim A As Long = NewReg(Con, "Acme Ltd", "123456789")
        Dim B As Long = NewReg(Con, "Bolt plc", "987654321")
        Dim Sale As Sales = NewSale(Con, A, "S1", "2024-01-15", 100D, 20D)
        Dim R1 As VATReturn = NewReturn(Con, A, "2024-01-01", "2024-03-31", "2024-05-07")
        Dim R2 As VATReturn = NewReturn(Con, A, "2024-04-01", "2024-06-30", "2024-08-07")
        NewReturn(Con, B, "2024-01-01", "2024-03-31", "2024-05-07")
        Dim lv As New ListView
        Con.PopulateVatRetsLv(lv, A, "", "", False, False, False, "", "", False, False)
        ' Listed by period end, newest first. The third column shows R1's box 1 as "£20.00".
        Assert.Equal({"30/06/2024", "31/03/2024"}, Texts(lv))
        Assert.Equal("£20.00", lv.Items(1).SubItems(2).Text)
        ' Across all registrations with the last argument True, the May range catches the two
        ' returns due 07/05/2024 but not R2, which is due in August. Each row's text is then the
        ' grouped VRN.
        Con.PopulateVatRetsLv(lv, 0, "01/05/2024", "31/05/2024", False, False, False, "", "", False, True)
        Assert.Equal({"123 4567 89", "987 6543 21"}, Texts(lv))
        ' Gives R1 a period key, as a submission would record it.
        Con.API_SaveVATRet(New API_VATRetData With {.retID = CStr(R1.vatRetID), .PeriodKey = "24A1"})
        ' The fourth argument True leaves R1 out now that it has a period key; the fifth, at the
        ' next call, keeps only R1.
        Con.PopulateVatRetsLv(lv, A, "", "", True, False, False, "", "", False, False)
        Assert.Equal({"30/06/2024"}, Texts(lv))
        Con.PopulateVatRetsLv(lv, A, "", "", False, True, False, "", "", False, False)
        Assert.Equal({"31/03/2024"}, Texts(lv))

        Assert.True(Con.DeleteVATRet(R1))
        Con.PopulateVatRetsLv(lv, A, "", "", False, False, False, "", "", False, False)
        Assert.Equal({"30/06/2024"}, Texts(lv))
        ' Deleting R1 frees its allocated sale, whose return id is now "".
        Assert.Equal("", Con.GetSales(Sale.salesID).vatRetID)
        Con.Close()
    End Sub

    <Fact>
    Public Sub Submission_IsRecordedAndReadBack()
        Dim Con = OpenBlank()
        Dim A As Long = NewReg(Con, "Acme Ltd", "123456789")
        Dim S As New SenderRec With {.SenderName = "Agent One"}
        Con.SaveSenderRec(S, False)
        Con.SetLinks(A, S.sndrID)
        NewSale(Con, A, "S1", "2024-01-15", 100D, 20D)
        Dim R As VATReturn = NewReturn(Con, A, "2024-01-01", "2024-03-31", "2024-05-07")

        ' As cVATSub records a successful submission.
        Dim VRData As API_VATRetData = Con.API_GetVATRetData(R.vatRetID)
        ' The submission data joins the registration's VRN, the linked sender's name and the
        ' period end in "yyyy-MM-dd" form.
        Assert.Equal({"123456789", "Agent One", "2024-03-31"}, {VRData.VRN, VRData.SndrName, VRData.PeriodEndDate})
        Assert.Equal(20D, VRData.VATSales)
        ' Built as a test-mode submission; IsTest reads back "True", and IsSuccess "Yes" reads
        ' back "True".
        Dim Sb As New SubRec(VRData, True, R.vatRetID) With {.CorrID = "corr-1", .RecID = "rec-1", .TimeStamp = "2024-04-10 09:30:00", .IsSuccess = "Yes"}
        VRData.PeriodKey = "24A1" : VRData.ProcessingDate = "2024-04-10" : VRData.formBundleNumber = "123456789012"
        Con.API_SaveVATRet(VRData)
        Con.SaveSubmission(Sb)
        ' SaveSubmission fills subID.
        Assert.True(Sb.subID > 0)

        Dim Resp As SubResponse = Con.GetSubmissionResponse(Sb.subID)
        Assert.Equal({"corr-1", "rec-1", "True", "True", "24A1", "123456789012", "2024-04-10 09:30:00"},
                     {Resp.CorrID, Resp.RecID, Resp.IsSuccess, Resp.IsTest, Resp.PeriodKey, Resp.formBundleNumber, Resp.TimeStamp})
        Dim lv As New ListView
        ' Filtered to this sender's successful submissions: one row, whose text is the VRN
        ' ungrouped and whose Tag holds the return id as text.
        Con.PopulateSubHistLv(lv, 0, StatFlag.Success, "", "", S.sndrID, False, 0, False, True, True)
        Assert.Equal({"123456789"}, Texts(lv))
        Assert.Equal(CStr(R.vatRetID), lv.Items(0).Tag)
        Con.PopulateSubHistLv(lv, 0, StatFlag.All, "", "", 0, False, 0, True, True, True)
        Assert.Empty(Texts(lv))
        Con.Close()
    End Sub

    <Fact>
    Public Sub Imports_AreListedAndDeletedWithTheirRows()
        Dim Con = OpenBlank()
        Dim A As Long = NewReg(Con, "Acme Ltd", "123456789")
        Dim Imp1 As Long = Con.CreateImportRec("sales.xlsx", "SALES")
        Dim Imp2 As Long = Con.CreateImportRec("purch.xlsx", "PURCHASES")
        Dim Sale As Sales = NewSale(Con, A, "S1", "2024-01-15", 100D, 20D, ImpID:=Imp1)
        NewPurchase(Con, A, "P1", "2024-02-01", 30D, 6D, ImpID:=Imp2)
        Dim lv As New ListView
        Con.ListImports(lv)
        ' Import types "SALES" and "PURCHASES" are shown as "Sales" and "Purchases". They are
        ' sorted here, so the list's own order is not relied on.
        Assert.Equal({"Sales", "Purchases"}, Texts(lv).OrderByDescending(Function(T) T).ToArray)

        Dim RM As String = ""
        Assert.True(Con.DeleteImport(Imp1, RM))
        ' The import's sale went with it. Looking it up now gives a record whose salesID is 0.
        Assert.Equal(0L, Con.GetSales(Sale.salesID).salesID)
        ' Rows already on a VAT return keep their import.
        NewReturn(Con, A, "2024-01-01", "2024-03-31", "2024-05-07")
        ' The import is refused because one of its rows is on a return. RM names purchases, and
        ' the import stays listed.
        Assert.False(Con.DeleteImport(Imp2, RM))
        Assert.Contains("purchases", RM)
        Con.ListImports(lv)
        Assert.Equal({"Purchases"}, Texts(lv))
        Con.Close()
    End Sub

End Class
