Imports VATPro

''' <summary>
''' Generate VAT Return on the Purchases and Sales screen: the period proposed from the invoices,
''' the invoices of the period tied to the return and its nine boxes worked out from them.
''' </summary>
Public Class SnPVATReturnTests

    ''' <summary>A quarterly registration whose year starts in January, selected.</summary>
    Private Shared Function QuarterlyReg(App As VATProApp) As Long
        Dim ID As Long = App.AddVATReg("123456782", "Alpha Ltd")
        Dim VR As LandaVio.VATReg = Con.GetVATReg(ID)
        VR.ReportPeriod = "Q" : VR.StartMonth = "1"
        Con.SaveVATReg(VR, False)
        LoadedVR.SelectedVRID = ID : LoadedVR.SelectedVRN = "123456782" : LoadedVR.SelectedName = "Alpha Ltd"
        Return ID
    End Function

    ''' <summary>
    ''' Presses Generate VAT Return, accepts the proposed period and returns the dates and the nine
    ''' boxes the return window shows.
    ''' </summary>
    Private Shared Function Generate(F As lstPrcSls) As String
        Dim Shown As String = Nothing
        Run(Sub() F.AddRetBtn.PerformClick(),
            Press("newvatRet", "OK"),
            Answer("vatRet", Sub(D)
                                 Dim R As vatRet = D
                                 Shown = String.Join("|", {R.periodStartDate, R.periodEndDate, R.returnDueDate, R.VATSales, R.VATAquisitions, R.VATTotal, R.VATPurchases, R.VATNet, R.totalSales, R.totalPurchase, R.totalSupplies, R.totalAquisitions}.Select(Function(T) T.Text))
                                 Click(R, "Close")
                             End Sub))
        Return Shown
    End Function

    ' The first quarter's sales and purchases, with an EC supply, an EC acquisition and an
    ' overseas service, make the quarter's return; April's sale waits for the next one.
    <Fact>
    Public Sub GenerateVATReturn_FromTheQuartersInvoices_FillsTheNineBoxes()
        Using App As New VATProApp
            Dim ID As Long = QuarterlyReg(App)
            SnPListTests.AddSale(ID, "S-1", "2026-01-05", 1000.99D, 200.2D)
            Dim EC As New LandaVio.Sales With {.vatRegID = CStr(ID), .InvoiceNo = "S-2", .invDate = "2026-02-01", .netAmt = 500D, .vatAmt = 100D, .grossAmt = 600D, .toECMbrState = "True"}
            Con.SaveSales(EC)
            Dim April As Long = SnPListTests.AddSale(ID, "S-3", "2026-04-02", 300D, 60D)
            SnPListTests.AddPurchase(ID, "P-1", "2026-01-10", 400D, 80D)
            Con.SavePurchase(New LandaVio.Purchases With {.vatRegID = CStr(ID), .InvoiceNo = "P-2", .invDate = "2026-02-10", .netAmt = 200D, .RecVAT = 40D, .grossAmt = 240D, .toECMbrState = "True"})
            Con.SavePurchase(New LandaVio.Purchases With {.vatRegID = CStr(ID), .InvoiceNo = "P-3", .invDate = "2026-03-10", .netAmt = 100D, .RecVAT = 20D, .grossAmt = 120D, .OverSeasServTxn = "True"})
            Dim F As New lstPrcSls
            F.Show()
            F.Init()

            Assert.Equal("01/01/2026|31/03/2026|30/04/2026|320.20|40.00|360.20|140.00|220.20|1600|700|500|200", Generate(F))
            Assert.Equal("", Con.GetSales(April).vatRetID)
            F.Close()
        End Using
    End Sub

    ' With transaction codes on, imported invoices carry a code, which alone decides their boxes:
    ' the EC supply's VAT is no output VAT, a reverse-charge service's VAT counts both ways.
    <Fact>
    Public Sub GenerateVATReturn_WithTransactionCodes_BoxesFollowTheCodes()
        Using App As New VATProApp
            QuarterlyReg(App)
            Con.SetProcFuncEnabled("TXNCODE", True)
            Dim F As New lstPrcSls
            F.Show()
            F.Init()
            Dim H As String() = {"Invoice Number", "Invoice Date", "Transaction Code", "Net", "VAT", "Gross"}
            SnPImportTests.Import(F, SnPImportTests.MakeFile("P.csv", H,
                {"P-1", "2026-01-10", "SRP", "400", "80", "480"},
                {"P-2", "2026-02-10", "esp", "200", "40", "240"},
                {"P-3", "2026-03-10", "RSP", "100", "20", "120"}), Press("MessageBoxForm", "OK"))
            F.TabControl1.SelectedTab = F.SalesTab
            SnPImportTests.Import(F, SnPImportTests.MakeFile("S.csv", H,
                {"S-1", "2026-01-05", "SRS", "1000.99", "200.20", "1201.19"},
                {"S-2", "2026-02-01", "EZG", "500", "100", "600"},
                {"S-3", "2026-02-03", "NAS", "70", "14", "84"}), Press("MessageBoxForm", "OK"))
            Assert.Equal({"S-2", "S-1"}, F.lvSales.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text))

            Assert.Equal("01/01/2026|31/03/2026|30/04/2026|220.20|40.00|260.20|140.00|120.20|1600|700|500|200", Generate(F))
            F.Close()
        End Using
    End Sub

End Class
