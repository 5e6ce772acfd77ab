Imports VATPro
Imports NPOI.SS.UserModel

''' <summary>
''' Importing purchases and sales from spreadsheets and CSV files through the Purchases and Sales
''' screen: column mapping, validation, duplicates.
''' </summary>
Public Class SnPImportTests

    ''' <summary>
    ''' Writes the rows to a new .xls, .xlsx or .csv file named Name in a temporary folder: the
    ''' first row holds the headers; in workbooks, yyyy-MM-dd texts go in as dates and numbers as
    ''' numbers.
    ''' </summary>
    Friend Shared Function MakeFile(Name As String, ParamArray Rows()() As String) As String
        ' Each call gets its own GUID-named folder, so files with the same name, such as the two
        ' Bank.xlsx files across tests, never overwrite each other.
        Dim D As String = IO.Path.Combine(IO.Path.GetTempPath(), "VATProTests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(D)
        Dim F As String = IO.Path.Combine(D, Name)
        ' The CSV branch adds no quoting: values are joined with bare commas. A value holding a
        ' comma must arrive already quoted, as with """£1,000.00""" below. The extension test is
        ' case-sensitive, so ".CSV" would be written as a workbook.
        If Name.EndsWith(".csv") Then
            IO.File.WriteAllLines(F, Rows.Select(Function(R) String.Join(",", R)))
            Return F
        End If
        ' ".xls" selects the binary HSSF format. Any other name, ".xlsx" included, gets XSSF. The
        ' CType gives both branches of the If the common type IWorkbook.
        Dim WB As IWorkbook = If(Name.EndsWith(".xls"), New NPOI.HSSF.UserModel.HSSFWorkbook(), CType(New NPOI.XSSF.UserModel.XSSFWorkbook(), IWorkbook))
        ' One style with a dd/mm/yyyy format serves every date cell, so the cells read back as
        ' date-formatted and not as bare numbers.
        Dim DS As ICellStyle = WB.CreateCellStyle()
        DS.DataFormat = WB.CreateDataFormat().GetFormat("dd/mm/yyyy")
        Dim WS As ISheet = WB.CreateSheet("Sheet1")
        For R As Integer = 0 To Rows.Length - 1
            Dim Row As IRow = WS.CreateRow(R)
            For C As Integer = 0 To Rows(R).Length - 1
                Dim V As String = Rows(R)(C), Dt As Date, N As Double
                ' An empty value creates no cell at all. A blank field is therefore a missing cell
                ' rather than empty text, and a row of {""} is an empty row.
                If V = "" Then Continue For
                Dim Cell As ICell = Row.CreateCell(C)
                ' The header row (R = 0) always stays text. Dates are tried before numbers, so
                ' "2026-01-05" becomes a date while "2026-13-45" fails both parses and is written
                ' as text.
                If R > 0 AndAlso Date.TryParseExact(V, "yyyy-MM-dd", Nothing, Globalization.DateTimeStyles.None, Dt) Then
                    Cell.SetCellValue(Dt) : Cell.CellStyle = DS
                ElseIf R > 0 AndAlso Double.TryParse(V, N) AndAlso C > 1 Then
                    Cell.SetCellValue(N)
                Else
                    Cell.SetCellValue(V)
                End If
            Next
        Next
        ' FileMode.Create overwrites, which MakeBook relies on when it rewrites its placeholder
        ' file.
        Using S As New IO.FileStream(F, IO.FileMode.Create)
            WB.Write(S)
        End Using
        Return F
    End Function

    ''' <summary>A workbook (.xls or .xlsx, by Name) with the sheets given as name and rows, as MakeFile writes them.</summary>
    Friend Shared Function MakeBook(Name As String, ParamArray Sheets() As Tuple(Of String, String()())) As String
        ' Passing {""} as the only row writes a workbook of the right format whose one sheet holds
        ' one empty row. It serves only as the starting workbook, and its sheet is removed next.
        Dim F As String = MakeFile(Name, {""})
        ' The bytes are read into memory first, so no handle on F stays open when the file is
        ' rewritten at the end.
        Dim WB As IWorkbook = WorkbookFactory.Create(New IO.MemoryStream(IO.File.ReadAllBytes(F)))
        WB.RemoveSheetAt(0)
        For Each S As Tuple(Of String, String()()) In Sheets
            ' Each sheet is first written through MakeFile to its own file, so its cells get the
            ' same date, number and text typing. It is then read back and copied cell by cell into
            ' the combined workbook.
            Dim One As ISheet = WorkbookFactory.Create(New IO.MemoryStream(IO.File.ReadAllBytes(MakeFile(Name, S.Item2)))).GetSheetAt(0)
            Dim WS As ISheet = WB.CreateSheet(S.Item1)
            For Each R As IRow In One
                ' Row numbers are kept, so blank rows of the source stay as gaps in the copy.
                Dim Row As IRow = WS.CreateRow(R.RowNum)
                For Each C As ICell In R
                    Dim Cell As ICell = Row.CreateCell(C.ColumnIndex)
                    ' The source cell's type decides the copy. Text stays text; a date-formatted
                    ' numeric cell becomes a date with a style created in this workbook, because a
                    ' cell style belongs to the workbook that made it; everything else is copied
                    ' as a number.
                    If C.CellType = CellType.String Then
                        Cell.SetCellValue(C.StringCellValue)
                    ElseIf DateUtil.IsCellDateFormatted(C) Then
                        Cell.SetCellValue(C.DateCellValue)
                        Cell.CellStyle = WB.CreateCellStyle()
                        Cell.CellStyle.DataFormat = WB.CreateDataFormat().GetFormat("dd/mm/yyyy")
                    Else
                        Cell.SetCellValue(C.NumericCellValue)
                    End If
                Next
            Next
        Next
        ' This overwrites the placeholder written at the start of the function.
        Using S As New IO.FileStream(F, IO.FileMode.Create)
            WB.Write(S)
        End Using
        Return F
    End Function

    ''' <summary>
    ''' "Inv Date" is the one header the first import test links by hand in the mapping window.
    ''' </summary>
    Friend Shared ReadOnly PurchaseHeaders As String() = {"VAT Reg No", "Invoice Number", "Description", "Inv Date", "Net Amount", "VAT Amount", "Gross Amount"}

    ''' <summary>Imports the file through the screen's Import button, answering the windows with Steps.</summary>
    Friend Shared Function Import(F As lstPrcSls, File As String, ParamArray Steps() As Tuple(Of String, Action(Of Form))) As List(Of String)
        ' The file chooser is answered with the path before any of the caller's steps. The same
        ' button imports sales when the Sales tab is selected. Callers read the import's closing
        ' message from the returned list, usually with Single().
        Return Run(Sub() F.ImpPurchasesBtn.PerformClick(), {ChooseFile(File)}.Concat(Steps).ToArray())
    End Function

    ''' <summary>Links the spreadsheet header to the field in the column-mapping window.</summary>
    Friend Shared Sub Link(D As Form, Field As String, Header As String)
        Dim H As frmColHdrs = D
        ' Single() throws unless exactly one pairing row has this field text. Focusing that row
        ' selects which field Assign fills.
        H.lvPairings.Items.Cast(Of ListViewItem).Single(Function(I) I.Text = Field).Focused = True
        ' FindIndex gives -1 when no header matches, and setting SelectedIndex to -1 clears the
        ' list's selection.
        H.lstH.SelectedIndex = H.lstH.Items.Cast(Of Object).ToList().FindIndex(Function(I) I.ToString() = Header)
        Click(H, "Assign")
    End Sub

    ' Purchases come in from an .xlsx file whose date column the user links by hand and
    ' saves as the default mapping; .xls and .csv files with the same headers then come in at once.
    <Fact>
    Public Sub ImportPurchases_FromXlsxXlsAndCsv_ThroughASavedColumnMapping()
        Using App As New VATProApp
            ' Alpha is the selected registration. Beta exists so that a row carrying its VAT
            ' number (X-2) is filed under Beta rather than under Alpha.
            LoadedVR.SelectedVRID = App.AddVATReg("123456782", "Alpha Ltd")
            LoadedVR.SelectedVRN = "123456782"
            App.AddVATReg("987654321", "Beta Ltd")
            Dim F As New lstPrcSls
            F.Show()
            F.Init()

            ' X-3 has no VAT number and is still imported. The list check below shows it under
            ' Alpha, the selected registration.
            Dim Msgs As List(Of String) = Import(F, MakeFile("Bank.xlsx", PurchaseHeaders,
                    {"123456782", "X-1", "Paper", "2026-01-05", "100", "20", "120"},
                    {"987654321", "X-2", "Ink", "2026-01-06", "50.5", "10.1", "60.6"},
                    {"", "X-3", "Desk", "2026-02-07", "200", "40", "240"}),
                Answer("frmColHdrs", Sub(D)
                                         ' Only InvDate is linked here; every other field is left
                                         ' as the mapping window offers it.
                                         Link(D, "InvDate", "Inv Date")
                                         Click(D, "OK")
                                     End Sub),
                Answer("frmCapMap", Sub(D)
                                        Dim M As frmCapMap = D
                                        ' A name with an apostrophe is saved and found again like any other.
                                        M.ProfileName.Text = "Bob's bank"
                                        ' Ticking the default makes the later .xls and .csv
                                        ' imports skip the mapping window, which is why their
                                        ' steps only press the final message box.
                                        M.chkDef.Checked = True
                                        Click(M, "Yes")
                                    End Sub),
                Press("MessageBoxForm", "OK"))
            ' All three rows are counted, including X-2, which belongs to another registration.
            Assert.Contains("3 records have been imported", Msgs.Single())
            ' The saved mapping stores the field name upper-cased, next to the header text exactly
            ' as linked.
            Assert.Contains("Field=""INVDATE"" Src=""Inv Date""", IO.File.ReadAllText(Properties.xmlPath & "Mappings.xml"))

            Assert.Contains("2 records", Import(F, MakeFile("Bank.xls", PurchaseHeaders,
                    {"123456782", "Y-1", "Chair", "2026-03-01", "10", "2", "12"},
                    {"123456782", "Y-2", "Lamp", "2026-03-02", "30", "6", "36"}),
                Press("MessageBoxForm", "OK")).Single())
            ' Z-1 carries a spaced VAT number and a quoted "£1,000.00" net amount. Both are
            ' accepted, and the net is shown as £1,000.00 in the list below.
            Assert.Contains("2 records", Import(F, MakeFile("Bank.csv", PurchaseHeaders,
                    {"123 456 782", "Z-1", "Fees", "2026-04-01", """£1,000.00""", "200.00", "1200.00"},
                    {"123456782", "Z-2", "Post", "2026-04-03", "5", "1", "6"}),
                Press("MessageBoxForm", "OK")).Single())

            ' The columns are invoice date, payment date, invoice number, description, net, VAT,
            ' non-recoverable VAT and gross, with the newest date first. X-2 is absent because it
            ' went to Beta.
            Assert.Equal({"03/04/2026||Z-2|Post|£5.00|£1.00|£0.00|£6.00",
                          "01/04/2026||Z-1|Fees|£1,000.00|£200.00|£0.00|£1,200.00",
                          "02/03/2026||Y-2|Lamp|£30.00|£6.00|£0.00|£36.00",
                          "01/03/2026||Y-1|Chair|£10.00|£2.00|£0.00|£12.00",
                          "07/02/2026||X-3|Desk|£200.00|£40.00|£0.00|£240.00",
                          "05/01/2026||X-1|Paper|£100.00|£20.00|£0.00|£120.00"}, Rows(F.lvPurchases))
            ' Clearing the selected registration makes Init list every registration, with company
            ' name and formatted VAT number columns in front.
            LoadedVR.SelectedVRID = 0
            F.Init()
            ' Beta's VAT number is shown in groups of 3, 4 and 2 digits: "987 6543 21".
            Assert.Contains("Beta Ltd|987 6543 21|06/01/2026||X-2|Ink|£50.50|£10.10|£0.00|£60.60", Rows(F.lvPurchases))
            F.Close()
        End Using
    End Sub

    ' A row with a bad date or amount is listed with its line and the fault, and nothing of the
    ' file is saved; the list goes to a spreadsheet; the import window stays open, and once the
    ' file is put right Import Data brings it in.
    <Fact>
    Public Sub ImportRows_WithABadDateOrAmount_AreListedAndNothingIsSaved()
        Using App As New VATProApp
            LoadedVR.SelectedVRID = App.AddVATReg("123456782", "Alpha Ltd")
            LoadedVR.SelectedVRN = "123456782"
            Dim F As New lstPrcSls
            F.Show()
            F.Init()
            ' As at the program's start, no document is tracked for purchase imports yet.
            Global.VATPro.My.MyProject.Forms.mainMenu.PurcRefs = New RefsCol
            ' These start as Nothing and -1, so an assertion fails if the window meant to fill
            ' them never appeared.
            Dim Listed As List(Of String) = Nothing, SavedBefore As Integer = -1
            ' The export window's spreadsheet is written to this fresh folder, which ExportedRows
            ' then reads.
            Dim Out As String = SnPListTests.ExportFolder()
            ' The header is "Invoice Date" rather than "Inv Date", and the steps include no
            ' mapping window.
            Dim H As String() = {"VAT Reg No", "Invoice Number", "Description", "Invoice Date", "Net Amount", "VAT Amount", "Gross Amount"}
            ' B-2 has month 13, B-3 has a letter O in its net amount and a gross of "1.234", and
            ' B-4 has a VAT number no registration carries. Only B-1 is fully valid.
            Dim Bad As String = MakeFile("Bad.csv", H,
                    {"123456782", "B-1", "Paper", "2026-01-05", "100", "20", "120"},
                    {"123456782", "B-2", "Ink", "2026-13-45", "50", "10", "60"},
                    {"123456782", "B-3", "Desk", "2026-02-07", "2O0", "40", "1.234"},
                    {"555555555", "B-4", "Lamp", "2026-02-08", "10", "2", "12"})
            Dim Msgs As List(Of String) = Import(F, Bad,
                Answer("frmExc", Sub(D)
                                     ' The listed faults are captured before Export To Excel and
                                     ' OK are pressed.
                                     Listed = Rows(DirectCast(D, frmExc).lvExcs)
                                     Click(D, "Export To Excel")
                                     Click(D, "OK")
                                 End Sub),
                Answer("SnPMenu", Sub(D)
                                      ' The list is reloaded while the import window is still
                                      ' open. A count of 0 shows that even the valid row B-1 was
                                      ' not saved.
                                      F.Init()
                                      SavedBefore = F.lvPurchases.Items.Count
                                      ' The corrected file replaces the bad one at the same path,
                                      ' so Import Data reads the new contents. It drops B-1 and
                                      ' keeps B-2 and B-3, hence "2 records".
                                      IO.File.Copy(MakeFile("Good.csv", H,
                                          {"123456782", "B-2", "Ink", "2026-12-15", "50", "10", "60"},
                                          {"123456782", "B-3", "Desk", "2026-02-07", "200", "40", "240"}), Bad, True)
                                      Click(D, "Import Data")
                                  End Sub),
                Press("MessageBoxForm", "OK"))
            Assert.Equal({"3|Missing or Invalid [Invoice Date]", "4|Missing or Invalid [Net Amount]",
                          "4|Missing or Invalid [Gross Amount]", "5|[VAT Reg No] does not exist"}, Listed)
            ' The exported sheet starts with a header row, skipped here, followed by the same rows
            ' as the window.
            Assert.Equal(Listed, SnPListTests.ExportedRows(Out).Skip(1))
            Assert.Equal(0, SavedBefore)
            Assert.Contains("2 records", Msgs.Single())
            F.Close()
        End Using
    End Sub

    ' Sales come in from the Sales tab; importing a sale already imported shows it in the duplicate
    ' window, and Skip leaves it out while the rest come in.
    <Fact>
    Public Sub ImportSales_ADuplicateInvoice_IsShownAndSkipped()
        Using App As New VATProApp
            LoadedVR.SelectedVRID = App.AddVATReg("123456782", "Alpha Ltd")
            LoadedVR.SelectedVRN = "123456782"
            Dim F As New lstPrcSls
            F.Show()
            F.Init()
            ' With the Sales tab selected, the same Import button imports sales.
            F.TabControl1.SelectedTab = F.SalesTab
            ' There is no VAT Reg No column, so the rows go to the selected registration.
            Dim H As String() = {"Invoice Number", "Description", "Invoice Date", "Payment Date", "Net", "VAT", "Gross"}
            Assert.Contains("2 records", Import(F, MakeFile("Sales.xlsx", H,
                    {"S-1", "Goods", "2026-01-05", "2026-01-20", "100", "20", "120"},
                    {"S-2", "Service", "2026-01-06", "", "50", "10", "60"}),
                Press("MessageBoxForm", "OK")).Single())
            Dim Shown As String = Nothing
            ' Only S-3 is counted ("1 record has"); the duplicate S-2 is skipped.
            Assert.Contains("1 record has", Import(F, MakeFile("Sales.csv", H,
                    {"S-2", "Service", "2026-01-06", "", "50", "10", "60"},
                    {"S-3", "Repair", "2026-01-09", "", "25", "5", "30"}),
                Answer("frmDupMsg", Sub(D)
                                        Shown = DirectCast(D, frmDupMsg).Label1.Text
                                        Click(D, "Skip Import for this record only")
                                    End Sub),
                Press("MessageBoxForm", "OK")).Single())
            Assert.Contains("Invoice No: S-2", Shown)
            ' The sales list shows the newest invoice date first, with the invoice number in the
            ' third column.
            Assert.Equal({"S-3", "S-2", "S-1"}, F.lvSales.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text))
            F.Close()
        End Using
    End Sub

    ' A workbook with several sheets: the user picks the one to import. With "search for tabs"
    ' on, the Sales and Purchases tabs of one workbook come in together.
    <Fact>
    Public Sub ImportWorkbook_PicksTheSheet_OrBothTabsBySearchingTabNames()
        Using App As New VATProApp
            LoadedVR.SelectedVRID = App.AddVATReg("123456782", "Alpha Ltd")
            LoadedVR.SelectedVRN = "123456782"
            Dim F As New lstPrcSls
            F.Show()
            F.Init()
            Dim H As String() = {"Invoice Number", "Invoice Date", "Net", "VAT", "Gross"}
            ' Sheets are created in the order Notes, Sales, Purchases. Notes holds one text cell
            ' and no headers.
            Dim Book As String = MakeBook("Year.xlsx",
                Tuple.Create("Notes", New String()() {New String() {"Nothing here"}}),
                Tuple.Create("Sales", New String()() {H, New String() {"S-1", "2026-01-05", "100", "20", "120"}}),
                Tuple.Create("Purchases", New String()() {H, New String() {"P-1", "2026-01-06", "10", "2", "12"}, New String() {"P-2", "2026-01-07", "5", "1", "6"}}))
            Dim Sheets As List(Of String) = Nothing
            Assert.Contains("2 records", Import(F, Book,
                Answer("SelectWorkSheet", Sub(D)
                                              Dim W As SelectWorkSheet = D
                                              Sheets = W.ListBox1.Items.Cast(Of Object).Select(Function(I) I.ToString()).ToList()
                                              W.ListBox1.SelectedIndex = Sheets.IndexOf("Purchases")
                                              Click(W, "OK")
                                          End Sub),
                Press("MessageBoxForm", "OK")).Single())
            ' The picker lists the sheets in alphabetical order, not in workbook order.
            Assert.Equal({"Notes", "Purchases", "Sales"}, Sheets)

            ' With tab searching on, the steps have no sheet picker. The tabs named "sales "
            ' (trailing space) and "PURCHASES" are still found, so tab names match regardless of
            ' case and surrounding spaces.
            Con.SetProcFuncEnabled("SRCHFORTAB", True)
            ' "3 records" counts S-2, P-3 and P-4. The Total row has no invoice date and is not
            ' imported.
            Assert.Contains("3 records", Import(F, MakeBook("Next.xls",
                Tuple.Create("sales ", New String()() {H, New String() {"S-2", "2026-02-05", "100", "20", "120"}}),
                Tuple.Create("PURCHASES", New String()() {H, New String() {"P-3", "2026-02-06", "10", "2", "12"}, New String() {"P-4", "2026-02-07", "5", "1", "6"}, New String() {"Total", "", "15", "3", "18"}})),
                Press("MessageBoxForm", "OK")).Single())
            F.Init()
            ' P-1 and P-2 come from the first import; the Total row never appears.
            Assert.Equal({"P-4", "P-3", "P-2", "P-1"}, F.lvPurchases.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text))
            Assert.Equal({"S-2"}, F.lvSales.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text))
            F.Close()
        End Using
    End Sub

    ' With "no invoice numbers" on, rows without one get the next number of their registration,
    ' written into the file imported, and the next import carries on from there.
    <Fact>
    Public Sub ImportWithoutInvoiceNumbers_NumbersRowsOnFromTheRegistrationsLast()
        Using App As New VATProApp
            LoadedVR.SelectedVRID = App.AddVATReg("123456782", "Alpha Ltd")
            LoadedVR.SelectedVRN = "123456782"
            ' The invoice-number option is switched on before the screen opens.
            Con.SetProcFuncEnabled("NOINVNO", True)
            Dim F As New lstPrcSls
            F.Show()
            F.Init()
            Dim H As String() = {"Invoice Number", "Invoice Date", "Net", "VAT", "Gross"}
            ' The two blank-numbered rows are dated 5 and 7 January; K-9 keeps its own number.
            Dim Book As String = MakeFile("Bank.xlsx", H, {"", "2026-01-05", "100", "20", "120"}, {"K-9", "2026-01-06", "10", "2", "12"}, {"", "2026-01-07", "5", "1", "6"})
            Import(F, Book, Press("MessageBoxForm", "OK"))
            Dim Csv As String = MakeFile("Bank.csv", H, {"", "2026-02-05", "7", "1.40", "8.40"})
            Import(F, Csv, Press("MessageBoxForm", "OK"))
            ' Generated numbers are "MIP", the current two-digit year and a five-digit counter; in
            ' 2026 the first is "MIP2600001". The expected values therefore follow the clock at
            ' run time.
            Dim Y As String = Format(Now, "yy")
            ' The 5 January row gets 00001 and the 7 January row gets 00002. The CSV row continues
            ' at 00003, and the list shows the newest date first.
            Assert.Equal({"MIP" & Y & "00003", "MIP" & Y & "00002", "K-9", "MIP" & Y & "00001"}, F.lvPurchases.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text))
            Dim WB As Microsoft.Office.Interop.Excel.Workbook = New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(Book)
            ' Cell (4, 1), read through Excel, is the third data row's invoice number, because the
            ' header is row 1. The generated number was written back into the workbook.
            Assert.Equal("MIP" & Y & "00002", CStr(CType(WB.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet).Cells(4, 1).Text))
            Assert.StartsWith("MIP" & Y & "00003,", IO.File.ReadAllLines(Csv)(1))
            F.Close()
        End Using
    End Sub

    ' Under cash accounting an unpaid sale is left out. A sale imported unpaid and then again with
    ' its payment date is offered for update, and only its payment date changes.
    <Fact>
    Public Sub ImportSales_UnpaidLeftOutUnderCashAccounting_PaymentDateUpdatesAnUnpaidSale()
        Using App As New VATProApp
            ' Cash Ltd is switched to cash accounting, while Accrual Ltd keeps the default. No
            ' registration is selected, so rows are assigned by their VAT Reg No column.
            Dim Cash As LandaVio.VATReg = Con.GetVATReg(App.AddVATReg("123456782", "Cash Ltd"))
            Cash.cashAcc = "True"
            Con.SaveVATReg(Cash, False)
            App.AddVATReg("987654321", "Accrual Ltd")
            Dim F As New lstPrcSls
            F.Show()
            F.Init()
            F.TabControl1.SelectedTab = F.SalesTab
            Dim H As String() = {"VAT Reg No", "Invoice Number", "Invoice Date", "Payment Date", "Net", "VAT", "Gross"}
            ' C-1, unpaid under cash accounting, is left out. C-2 is paid, and A-1 belongs to the
            ' accrual registration, so both count.
            Assert.Contains("2 records", Import(F, MakeFile("Sales.csv", H,
                    {"123456782", "C-1", "2026-01-05", "", "100", "20", "120"},
                    {"123456782", "C-2", "2026-01-06", "2026-01-20", "10", "2", "12"},
                    {"987654321", "A-1", "2026-01-07", "", "50", "10", "60"}),
                Press("MessageBoxForm", "OK")).Single())
            ' In the all-registrations view the invoice number is the fifth column, after company,
            ' VAT number and the two dates.
            Assert.Equal({"A-1", "C-2"}, F.lvSales.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(4).Text))

            Assert.Contains("1 record has", Import(F, MakeFile("Paid.csv", H,
                    {"987654321", "A-1", "2026-01-07", "2026-02-01", "50", "10", "60"}),
                Press("frmUpdatePDMsg", "Update existing record with paid date from import file"),
                Press("MessageBoxForm", "OK")).Single())
            ' Only the payment date is filled in; the amounts and the empty description match the
            ' first import.
            Assert.Equal("Accrual Ltd|987 6543 21|07/01/2026|01/02/2026|A-1||£50.00|£10.00|£60.00", Rows(F.lvSales).First())
            F.Close()
        End Using
    End Sub

    ' Two saved mappings and no default: the user loads one in the mapping window. A mapping edited
    ' in Edit Column Mappings and made the default is used by the next import without asking.
    <Fact>
    Public Sub ColumnMappings_LoadedWhenNoneIsDefault_EditedAndMadeDefault()
        Using App As New VATProApp
            LoadedVR.SelectedVRID = App.AddVATReg("123456782", "Alpha Ltd")
            LoadedVR.SelectedVRN = "123456782"
            ' The file is written before the screen opens and holds two purchase profiles, neither
            ' marked as the default. Bank maps only INVDATE to "Dated".
            IO.File.WriteAllText(Properties.xmlPath & "Mappings.xml",
                "<mappings><section Type=""Purchases""><Profile Name=""Bank""><Map Field=""INVDATE"" Src=""Dated"" /></Profile>" &
                "<Profile Name=""Shop""><Map Field=""INVOICENUMBER"" Src=""Invoice Number"" /><Map Field=""INVDATE"" Src=""Day"" /><Map Field=""NETAMOUNT"" Src=""Goods"" />" &
                "<Map Field=""RECVAT"" Src=""VAT"" /><Map Field=""GROSSAMOUNT"" Src=""Gross"" /></Profile></section></mappings>")
            Dim F As New lstPrcSls
            F.Show()
            F.Init()
            Dim Offered As List(Of String) = Nothing
            ' The headers "Day" and "Goods" match no field name, so the mapping window opens.
            Assert.Contains("1 record has", Import(F, MakeFile("Shop.csv", {"Invoice Number", "Day", "Goods", "VAT", "Gross"}, {"T-1", "2026-01-05", "100", "20", "120"}),
                Answer("frmColHdrs", Sub(D)
                                         ' Load Mapping opens the profile picker answered next; OK
                                         ' is pressed only after a profile has been loaded.
                                         Click(D, "Load Mapping")
                                         Click(D, "OK")
                                     End Sub),
                Answer("frmSelMpProf", Sub(D)
                                           Dim S As frmSelMpProf = D
                                           Offered = S.lstH.Items.Cast(Of Object).Select(Function(I) I.ToString()).ToList()
                                           S.lstH.SelectedIndex = Offered.IndexOf("Shop")
                                           Click(S, "OK")
                                       End Sub),
                Press("MessageBoxForm", "OK")).Single())
            Assert.Equal({"Bank", "Shop"}, Offered)

            ' Edit Column Mappings runs with no import, so its window is the only step.
            Run(Sub() AddInsLoad.ShowColsMap(),
                Answer("frmEditMp", Sub(D)
                                        Dim E As frmEditMp = D
                                        E.optP.Checked = True
                                        ' Index 0 is Bank, the first profile, as the picker showed
                                        ' above.
                                        E.lstH.SelectedIndex = 0
                                        E.lvPairings.Items("NetAmount").Selected = True
                                        E.txtSS.Text = "Cost"
                                        ' Save adds "Cost" as Bank's net amount source; Set as
                                        ' default then lets the next purchase import use Bank
                                        ' without asking.
                                        Click(E, "Save")
                                        Click(E, "Set as default")
                                        E.Close()
                                    End Sub))
            ' No mapping window step is given. The import succeeding with the headers "Dated" and
            ' "Cost" shows that Bank, now the default, was applied.
            Assert.Contains("1 record has", Import(F, MakeFile("Bank.csv", {"Invoice Number", "Dated", "Cost", "VAT", "Gross"}, {"T-2", "2026-01-06", "10", "2", "12"}),
                Press("MessageBoxForm", "OK")).Single())
            ' The description is empty because the file has no description column.
            Assert.Equal("06/01/2026||T-2||£10.00|£2.00|£0.00|£12.00", Rows(F.lvPurchases).First())
            F.Close()
        End Using
    End Sub

    ' With "search for data" on, one sheet holds a sales block and a purchases block, each found by
    ' its title; a block ends at its first row without a date.
    <Fact>
    Public Sub ImportSheet_SearchingForData_ReadsTheSalesAndPurchasesBlocks()
        Using App As New VATProApp
            LoadedVR.SelectedVRID = App.AddVATReg("123456782", "Alpha Ltd")
            LoadedVR.SelectedVRN = "123456782"
            Con.SetProcFuncEnabled("SRCHFORDATA", True)
            Dim F As New lstPrcSls
            F.Show()
            F.Init()
            Dim H As String() = {"Invoice Number", "Invoice Date", "Net", "VAT", "Gross"}
            ' Each block has a title row before its header row. {""} rows become empty rows. "3
            ' records" counts S-1, S-2 and P-1; the Total row has no date and ends the purchases
            ' block.
            Assert.Contains("3 records", Import(F, MakeFile("DayBook.xlsx", {"Sales day book"}, H,
                    {"S-1", "2026-01-05", "100", "20", "120"},
                    {"S-2", "2026-01-06", "10", "2", "12"},
                    {""}, {"Purchases day book"}, {""}, H,
                    {"P-1", "2026-01-07", "5", "1", "6"},
                    {"Total", "", "5", "1", "6"}),
                Press("MessageBoxForm", "OK")).Single())
            F.Init()
            Assert.Equal({"P-1"}, F.lvPurchases.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text))
            Assert.Equal({"S-2", "S-1"}, F.lvSales.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text))
            F.Close()
        End Using
    End Sub

End Class
