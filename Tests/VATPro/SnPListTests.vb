Imports VATPro

''' <summary>
''' VAT Processing → Purchases and Sales (lstPrcSls) and the hidden Sales and Purchases screens:
''' listing a registration's invoices, editing one through its form, exporting the list.
''' </summary>
Public Class SnPListTests

    Friend Shared Function AddPurchase(vrID As Long, InvNo As String, InvDate As String, Net As Decimal, VAT As Decimal, Optional Desc As String = "Stock") As Long
        Dim P As New LandaVio.Purchases
        ' The registration ID is stored as text, and the date is passed as a yyyy-MM-dd string.
        P.vatRegID = CStr(vrID) : P.InvoiceNo = InvNo : P.invDate = InvDate : P.purchaseDesc = Desc
        ' Gross is always net plus VAT, which the list then shows with £0.00 non-recoverable VAT.
        P.netAmt = Net : P.RecVAT = VAT : P.grossAmt = Net + VAT
        Con.SavePurchase(P)
        ' The ID is read back from P after SavePurchase.
        Return P.purchaseID
    End Function

    Friend Shared Function AddSale(vrID As Long, InvNo As String, InvDate As String, Net As Decimal, VAT As Decimal, Optional Desc As String = "Goods") As Long
        Dim S As New LandaVio.Sales
        S.vatRegID = CStr(vrID) : S.InvoiceNo = InvNo : S.invDate = InvDate : S.salesDesc = Desc
        ' Gross is net plus VAT here too; a sale has no non-recoverable amount to set.
        S.netAmt = Net : S.vatAmt = VAT : S.grossAmt = Net + VAT
        Con.SaveSales(S)
        Return S.salesID
    End Function

    ''' <summary>The first sheet of the workbook the export left for the user, as rows of cell texts.</summary>
    Friend Shared Function ExportedRows(Folder As String) As List(Of String)
        ' Single() requires exactly one file in the folder, so each export needs a fresh folder
        ' from ExportFolder.
        Dim F As String = IO.Directory.GetFiles(Folder).Single()
        Dim WB As Microsoft.Office.Interop.Excel.Workbook = New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(F)
        Dim WS As Microsoft.Office.Interop.Excel.Worksheet = WB.Worksheets(1)
        Dim U As Microsoft.Office.Interop.Excel.Range = WS.UsedRange
        ' Rows and columns are 1-based. Text is the displayed text, so amounts read as "£300.00".
        ' Cells are joined with "|" in the same shape as the list rows compared elsewhere.
        Return Enumerable.Range(1, U.Rows.Count).Select(Function(R) String.Join("|", Enumerable.Range(1, U.Columns.Count).Select(Function(C) CStr(WS.Cells(R, C).Text)))).ToList()
    End Function

    Friend Shared Function ExportFolder() As String
        Dim D As String = IO.Path.Combine(IO.Path.GetTempPath(), "VATProTests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(D)
        ' The variable is set for the whole process and remains set until the next call replaces
        ' it.
        Environment.SetEnvironmentVariable("VATPRO_EXCEL_OUT", D)
        Return D
    End Function

    ' The list shows every registration's invoices, then the one chosen with Change; a
    ' purchase is edited and a sale deleted through their forms; the list goes to a spreadsheet.
    <Fact>
    Public Sub PurchasesAndSales_ListsARegistrationsInvoices_EditsDeletesAndExports()
        Using App As New VATProApp
            ' Alpha gets two purchases and two sales, Gamma one purchase, and Beta none.
            Dim A As Long = App.AddVATReg("123456782", "Alpha Ltd")
            App.AddVATReg("987654321", "Beta Ltd")
            Dim P1 As Long = AddPurchase(A, "P-1", "2026-01-05", 100D, 20D)
            AddPurchase(A, "P-2", "2026-02-10", 50D, 10D)
            AddPurchase(App.AddVATReg("111111119", "Gamma Ltd"), "P-3", "2026-01-20", 10D, 2D)
            Dim S1 As Long = AddSale(A, "S-1", "2026-01-15", 200D, 40D)
            AddSale(A, "S-2", "2026-02-15", 300D, 60D)

            Dim F As New lstPrcSls
            F.Show()
            F.Init()
            ' With no registration selected, all three purchases are listed and the first column
            ' is the company.
            Assert.Equal(3, F.lvPurchases.Items.Count)
            Assert.Equal("Company", F.lvPurchases.Columns(0).Text)

            Run(Sub() F.ChangeVRBtn.PerformClick(),
                Answer("frmSetVatReg", Sub(D)
                                           Dim L As ListView = All(Of ListView)(D).Single()
                                           L.SelectedItems.Clear()
                                           ' The existing selection is cleared first, so Alpha is
                                           ' the only registration chosen.
                                           L.Items.Cast(Of ListViewItem).Single(Function(I) I.SubItems(1).Text = "Alpha Ltd").Selected = True
                                           Click(D, "Close")
                                       End Sub))
            ' Once Alpha is chosen, the company and VAT number columns are gone. P-2 comes first
            ' as the newer invoice.
            Assert.Equal({"10/02/2026||P-2|Stock|£50.00|£10.00|£0.00|£60.00", "05/01/2026||P-1|Stock|£100.00|£20.00|£0.00|£120.00"}, Rows(F.lvPurchases))
            Assert.Equal(2, F.lvSales.Items.Count)

            ' List items are keyed by the record ID as text.
            Run(Sub() DoubleClick(F.lvPurchases, F.lvPurchases.Items(CStr(P1))),
                Answer("Purchases", Sub(D)
                                        Dim E As Purchases = D
                                        Type(E.netAmt, "110.00") : Type(E.RecVAT, "22.00") : Type(E.grossAmt, "132.00")
                                        Click(E, "Save")
                                    End Sub))
            ' Index 1 is P-1, which sorts after the newer P-2.
            Assert.Equal("05/01/2026||P-1|Stock|£110.00|£22.00|£0.00|£132.00", Rows(F.lvPurchases)(1))
            ' The edit reaches the saved record, not just the list row.
            Assert.Equal(132D, Con.GetPurchases(P1).grossAmt)

            F.TabControl1.SelectedTab = F.SalesTab
            ' On the Sales tab the same button is relabelled for sales.
            Assert.Equal("Import Sales", F.ImpPurchasesBtn.Text)
            Run(Sub() DoubleClick(F.lvSales, F.lvSales.Items(CStr(S1))),
                Answer("Sales", Sub(D) Click(D, "Delete")),
                Press("MessageBoxForm", "Yes"))
            Assert.Equal({"S-2"}, F.lvSales.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text))
            ' Reading a deleted sale gives back a record whose salesID is 0.
            Assert.Equal(0L, Con.GetSales(S1).salesID)

            Dim Out As String = ExportFolder()
            F.ExpToExcBtn.PerformClick()
            ' The sales export has no non-recoverable VAT column, and only S-2 remains after the
            ' deletion.
            Assert.Equal({"Invoice Date|Payment Date|Invoice No|Description|Net Amount|VAT Amount|Gross Amount",
                          "15/02/2026||S-2|Goods|£300.00|£60.00|£360.00"}, ExportedRows(Out))
            F.Close()
        End Using
    End Sub

    ' The hidden Purchases screen, opened as its button would, lists by the filters, adds a
    ' purchase and edits it through the invoice form, and exports what it lists; the Sales screen
    ' lists and exports in the same columns.
    <Fact>
    Public Sub HiddenPurchasesAndSalesScreens_ListFilterAddEditAndExport()
        Using App As New VATProApp
            Dim A As Long = App.AddVATReg("123456782", "Alpha Ltd")
            Dim B As Long = App.AddVATReg("987654321", "Beta Ltd")
            AddPurchase(A, "P-1", "2026-01-05", 100D, 20D, "Paper")
            AddPurchase(B, "P-2", "2026-02-10", 50D, 10D, "Ink")
            AddPurchase(A, "P-3", "2026-03-01", 10D, 2D, "Ink cartridges")
            AddSale(A, "S-1", "2026-01-15", 200D, 40D)

            Dim F As New lstPurchases
            F.Show()
            Dim S As scrPurchases = F.ScrPurchases1
            ' The checkbox starts ticked, and all three purchases are listed before any filter is
            ' applied.
            Assert.True(S.chkUnsub.Checked)
            Assert.Equal(3, S.lvPurchases.Items.Count)
            ' The from date is day first, 1 February. It drops P-1, and the lower-case "ink" still
            ' matches "Ink" and "Ink cartridges".
            Type(S.fromDt, "1/2/2026")
            S.findInvDesc.Text = "ink"
            S.ListBtn.PerformClick()
            Assert.Equal({"Alpha Ltd|123 4567 82||01/03/2026|P-3|Ink cartridges|£10.00|£2.00|£0.00|£12.00",
                          "Beta Ltd|987 6543 21||10/02/2026|P-2|Ink|£50.00|£10.00|£0.00|£60.00"}, Rows(S.lvPurchases))

            Run(Sub() S.AddPurchaseBtn.PerformClick(),
                Answer("Purchases", Sub(D)
                                        Dim E As Purchases = D
                                        E.cboVatRegs.SelectedIndex = E.cboVatRegs.Items.Cast(Of Object).ToList().FindIndex(Function(I) I.ToString() = "Beta Ltd")
                                        E.InvoiceNo.Text = "P-4" : E.invDesc.Text = "Ink"
                                        ' The invoice date is typed as yyyy-MM-dd and the payment
                                        ' date as dd/MM/yyyy; both are shown as dd/mm/yyyy.
                                        Type(E.invDate, "2026-03-20") : Type(E.PaytDate, "25/03/2026")
                                        Type(E.netAmt, "5") : Type(E.RecVAT, "1") : Type(E.grossAmt, "6")
                                        Click(E, "Save")
                                    End Sub))
            Dim Added As ListViewItem = S.lvPurchases.Items.Cast(Of ListViewItem).Single(Function(I) I.SubItems(4).Text = "P-4")
            ' The new purchase is the last row, even though its invoice date is the newest.
            Assert.Equal("Beta Ltd|987 6543 21|25/03/2026|20/03/2026|P-4|Ink|£5.00|£1.00|£0.00|£6.00", Rows(S.lvPurchases).Last())
            ' View acts on the selected row, so the new row is selected first.
            Added.Selected = True
            Run(Sub() S.ViewPurchaseBtn.PerformClick(),
                Answer("Purchases", Sub(D)
                                        DirectCast(D, Purchases).invDesc.Text = "Toner"
                                        Click(D, "Save")
                                    End Sub))
            Assert.Equal("Toner", Added.SubItems(5).Text)
            ' The row's Tag holds the purchase ID used to read the saved record back.
            Assert.Equal("Toner", Con.GetPurchases(CLng(Added.Tag)).purchaseDesc)

            Dim Out As String = ExportFolder()
            S.ExpToExcBtn.PerformClick()
            Dim X As List(Of String) = ExportedRows(Out)
            ' The purchases export includes the Non Recoverable VAT column that the sales export
            ' lacks.
            Assert.Equal("Company Name|VAT Reg No|Payment Date|Invoice Date|Invoice Number|Description|Net Amount|VAT Amount|Non Recoverable VAT|Gross Amount", X(0))
            Assert.Equal("Beta Ltd|987 6543 21|25/03/2026|20/03/2026|P-4|Toner|£5.00|£1.00|£0.00|£6.00", X.Last())
            F.Close()

            Dim G As New lstSales
            G.Show()
            ' The Sales screen lists the one sale with company and VAT number first and no
            ' non-recoverable column.
            Assert.Equal({"Alpha Ltd|123 4567 82||15/01/2026|S-1|Goods|£200.00|£40.00|£240.00"}, Rows(G.ScrSales1.lvSales))
            Out = ExportFolder()
            G.ScrSales1.ExpToExcBtn.PerformClick()
            Assert.Equal("Alpha Ltd|123 4567 82||15/01/2026|S-1|Goods|£200.00|£40.00|£240.00", ExportedRows(Out)(1))
            G.Close()
        End Using
    End Sub

End Class
