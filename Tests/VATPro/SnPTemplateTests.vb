Imports VATPro
Imports XL = Microsoft.Office.Interop.Excel

''' <summary>
''' The import templates shipped in the data folder: the ones View Import Templates opens, filled
''' in by the user, import with no column mapping.
''' </summary>
Public Class SnPTemplateTests

    Private Shared ReadOnly Templates As String = Properties.AppSettingsPath & "\Excel Templates\"

    ''' <summary>A copy of the template with the rows written under its headers, in a temporary folder.</summary>
    Private Shared Function FillIn(Template As String, ParamArray Rows()() As String) As String
        Dim WB As XL.Workbook = New XL.Application().Workbooks.Add(Templates & Template)
        Dim WS As XL.Worksheet = WB.Worksheets(1)
        For R As Integer = 0 To Rows.Length - 1
            For C As Integer = 0 To Rows(R).Length - 1
                WS.Cells(R + 2, C + 1) = Rows(R)(C)
            Next
        Next
        Dim F As String = SnPImportTests.MakeFile(Template, {"x"})
        WB.SaveAs(F)
        Return F
    End Function

    ' Every template View Import Templates offers is there and opens as a new workbook.
    <Fact>
    Public Sub ViewImportTemplates_OpensEachTemplate()
        Using App As New VATProApp
            Dim Out As String = SnPListTests.ExportFolder()
            Dim F As New ObdeVan.frmVTemps
            F.Show()
            Run(Sub()
                    For Each B As Button In All(Of Button)(F).Where(Function(X) X.Text <> "Close")
                        B.PerformClick()
                    Next
                    Application.DoEvents()
                End Sub)
            Assert.Equal({"VAT Purchases1.xlsx", "VAT Return Import1.xlsx", "VAT Return1.xlsx", "VAT Sales1.xlsx", "VAT Txn Purchases1.xlsx", "VAT Txn Sales1.xlsx"},
                         IO.Directory.GetFiles(Out).Select(Function(X) IO.Path.GetFileName(X)).OrderBy(Function(X) X))
            F.Close()
        End Using
    End Sub

    ' The purchases template, and with transaction codes on the sales one with codes, filled in
    ' and imported: every header is known, so no mapping is asked for. An imported sale's code is
    ' then changed in its form.
    <Fact>
    Public Sub ImportTemplates_FilledIn_NeedNoColumnMapping()
        Using App As New VATProApp
            LoadedVR.SelectedVRID = App.AddVATReg("123456782", "Alpha Ltd")
            LoadedVR.SelectedVRN = "123456782"
            Dim F As New lstPrcSls
            F.Show()
            F.Init()
            Assert.Contains("2 records", SnPImportTests.Import(F, FillIn("VAT Purchases.xlsx",
                    {"", "P-1", "Paper", "2026-01-05", "2026-01-06", "100", "20", "20", "0", "120", "N", "N", ""},
                    {"123456782", "P-2", "Ink", "2026-01-07", "", "10", "20", "2", "0", "12", "Y", "", "Note"}),
                Press("MessageBoxForm", "OK")).Single())
            Con.SetProcFuncEnabled("TXNCODE", True)
            F.TabControl1.SelectedTab = F.SalesTab
            Assert.Contains("1 record has", SnPImportTests.Import(F, FillIn("VAT Txn Sales.xlsx",
                    {"", "S-1", "Goods", "2026-01-05", "", "SRS", "100", "20", "120", ""}),
                Press("MessageBoxForm", "OK")).Single())
            Assert.Equal({"05/01/2026||S-1|SRS|Goods|£100.00|£20.00|£120.00"}, Rows(F.lvSales))
            Run(Sub() DoubleClick(F.lvSales, F.lvSales.Items(0)),
                Answer("Sales", Sub(D)
                                    Dim E As Sales = D
                                    E.TxnCode.Text = "ZRS" : E.vatAmt.Text = "0" : E.grossAmt.Text = "100"
                                    Click(E, "Save")
                                End Sub))
            Assert.Equal({"05/01/2026||S-1|ZRS|Goods|£100.00|£0.00|£100.00"}, Rows(F.lvSales))
            Assert.Equal("True", Con.GetPurchases(CLng(F.lvPurchases.Items(0).Tag)).toECMbrState)
            F.Close()
        End Using
    End Sub

    ' Open Template in the registrations import copies the template into the documents folder
    ' for the user to fill in; Import Data then brings in what was entered there.
    <Fact>
    Public Sub OpenTemplate_CopiesItToTheDocumentsFolder_AndImportDataReadsTheUsersEntries()
        Using App As New VATProApp
            Dim F As New OTSnPMenu(SnPMenu._MenuTyp.Reg)
            F.Refs = New RefsCol
            F.Show()
            F.OpenTmpBtn.PerformClick()
            Dim Copy As String = IO.Path.Combine(App.DocsFolder, "REG-" & Format(Today, "yyyyMMdd") & ".xls")
            Dim WB As XL.Workbook = New XL.Application().Workbooks.Open(Copy)
            Dim WS As XL.Worksheet = WB.Worksheets(1)
            Assert.Equal("Company Name", CStr(WS.Cells(1, 1).Text))
            WS.Cells(2, 1) = "Delta Ltd"
            WS.Cells(2, 12) = "'123456782"
            WB.Save()
            Dim Msgs As List(Of String) = Run(Sub() F.CloseBtn.PerformClick(), Press("MessageBoxForm", "OK"))
            Assert.Contains("1 record has been inserted", Msgs.Single())
            Assert.Equal(1L, Con.GetNoVatRegRecs())
        End Using
    End Sub

End Class
