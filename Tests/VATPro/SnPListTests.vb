Imports VATPro

''' <summary>
''' VAT Processing → Purchases and Sales (lstPrcSls) and the hidden Sales and Purchases screens:
''' listing a registration's invoices, editing one through its form, exporting the list.
''' </summary>
Public Class SnPListTests

    Private Shared ReadOnly Property Con As LandaVio.DataConnection
        Get
            Return Global.VATPro.My.MyProject.Application.DataCon
        End Get
    End Property

    Friend Shared Function AddPurchase(vrID As Long, InvNo As String, InvDate As String, Net As Decimal, VAT As Decimal, Optional Desc As String = "Stock") As Long
        Dim P As New LandaVio.Purchases
        P.vatRegID = CStr(vrID) : P.InvoiceNo = InvNo : P.invDate = InvDate : P.purchaseDesc = Desc
        P.netAmt = Net : P.RecVAT = VAT : P.grossAmt = Net + VAT
        Con.SavePurchase(P)
        Return P.purchaseID
    End Function

    Friend Shared Function AddSale(vrID As Long, InvNo As String, InvDate As String, Net As Decimal, VAT As Decimal, Optional Desc As String = "Goods") As Long
        Dim S As New LandaVio.Sales
        S.vatRegID = CStr(vrID) : S.InvoiceNo = InvNo : S.invDate = InvDate : S.salesDesc = Desc
        S.netAmt = Net : S.vatAmt = VAT : S.grossAmt = Net + VAT
        Con.SaveSales(S)
        Return S.salesID
    End Function

    ''' <summary>The first sheet of the workbook the export left for the user, as rows of cell texts.</summary>
    Friend Shared Function ExportedRows(Folder As String) As List(Of String)
        Dim F As String = IO.Directory.GetFiles(Folder).Single()
        Dim WB As Microsoft.Office.Interop.Excel.Workbook = New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(F)
        Dim WS As Microsoft.Office.Interop.Excel.Worksheet = WB.Worksheets(1)
        Dim U As Microsoft.Office.Interop.Excel.Range = WS.UsedRange
        Return Enumerable.Range(1, U.Rows.Count).Select(Function(R) String.Join("|", Enumerable.Range(1, U.Columns.Count).Select(Function(C) CStr(WS.Cells(R, C).Text)))).ToList()
    End Function

    Friend Shared Function ExportFolder() As String
        Dim D As String = IO.Path.Combine(IO.Path.GetTempPath(), "VATProTests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(D)
        Environment.SetEnvironmentVariable("VATPRO_EXCEL_OUT", D)
        Return D
    End Function

    ' Job 8: the list shows every registration's invoices, then the one chosen with Change; a
    ' purchase is edited and a sale deleted through their forms; the list goes to a spreadsheet.
    <Fact>
    Public Sub PurchasesAndSales_ListsARegistrationsInvoices_EditsDeletesAndExports()
        Using App As New VATProApp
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
            Assert.Equal(3, F.lvPurchases.Items.Count)
            Assert.Equal("Company", F.lvPurchases.Columns(0).Text)

            Run(Sub() F.ChangeVRBtn.PerformClick(),
                Answer("frmSetVatReg", Sub(D)
                                           Dim L As ListView = All(Of ListView)(D).Single()
                                           L.SelectedItems.Clear()
                                           L.Items.Cast(Of ListViewItem).Single(Function(I) I.SubItems(1).Text = "Alpha Ltd").Selected = True
                                           Click(D, "Close")
                                       End Sub))
            Assert.Equal({"10/02/2026||P-2|Stock|£50.00|£10.00|£0.00|£60.00", "05/01/2026||P-1|Stock|£100.00|£20.00|£0.00|£120.00"}, Rows(F.lvPurchases))
            Assert.Equal(2, F.lvSales.Items.Count)

            Run(Sub() DoubleClick(F.lvPurchases, F.lvPurchases.Items(CStr(P1))),
                Answer("Purchases", Sub(D)
                                        Dim E As Purchases = D
                                        Type(E.netAmt, "110.00") : Type(E.RecVAT, "22.00") : Type(E.grossAmt, "132.00")
                                        Click(E, "Save")
                                    End Sub))
            Assert.Equal("05/01/2026||P-1|Stock|£110.00|£22.00|£0.00|£132.00", Rows(F.lvPurchases)(1))
            Assert.Equal(132D, Con.GetPurchases(P1).grossAmt)

            F.TabControl1.SelectedTab = F.SalesTab
            Assert.Equal("Import Sales", F.ImpPurchasesBtn.Text)
            Run(Sub() DoubleClick(F.lvSales, F.lvSales.Items(CStr(S1))),
                Answer("Sales", Sub(D) Click(D, "Delete")),
                Press("MessageBoxForm", "Yes"))
            Assert.Equal({"S-2"}, F.lvSales.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text))
            Assert.Equal(0L, Con.GetSales(S1).salesID)

            Dim Out As String = ExportFolder()
            F.ExpToExcBtn.PerformClick()
            Assert.Equal({"Invoice Date|Payment Date|Invoice No|Description|Net Amount|VAT Amount|Gross Amount",
                          "15/02/2026||S-2|Goods|£300.00|£60.00|£360.00"}, ExportedRows(Out))
            F.Close()
        End Using
    End Sub

End Class
