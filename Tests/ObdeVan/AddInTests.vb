Imports System.IO
Imports LandaVio
Imports NPOI.SS.UserModel
Imports ObdeVan

''' <summary>
''' The add-in screens worked as a user would, each on a fresh blank database: the add-ins dialog,
''' add-in codes, processing functions, transaction codes and the add-in imports (opened as the
''' add-ins dialog opens them once an add-in is active).
''' </summary>
Public Class AddInTests

    Private Function OpenBlank() As DataConnection
        ' Each test opens a connection on the database TestData.BlankDatabase returns and closes
        ' it at the end.
        Dim Con As New DataConnection(TestData.BlankDatabase(), "DATA_PASSWORD_PLACEHOLDER")
        Con.Open()
        Return Con
    End Function

    Private Function TempDir() As String
        ' Format "N" gives the GUID as 32 hex digits without dashes, so each call makes a fresh
        ' folder under VATProTests.
        Dim D As String = Path.Combine(Path.GetTempPath(), "VATProTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Return D
    End Function

    Private Function NewReg(Con As DataConnection, Name As String, VRN As String, Optional ImpFileLoc As String = "") As Long
        Dim R As New VATReg With {.CompanyName = Name, .VRN = VRN, .ImpFileLoc = ImpFileLoc}
        Con.SaveVATReg(R, False)
        ' The ID is read back from the object after SaveVATReg, and tests pass it on as the
        ' registration to work with.
        Return R.ID
    End Function

    ''' <summary>
    ''' Writes a workbook (.xls or .xlsx by the extension) whose sheets hold the rows given; a
    ''' Nothing cell is left empty.
    ''' </summary>
    Private Sub MakeWorkbook(F As String, ParamArray Sheets() As KeyValuePair(Of String, Object()()))
        ' HSSF writes the older binary .xls format and XSSF writes .xlsx; the CType gives both
        ' branches of If the common type IWorkbook.
        Dim WB As IWorkbook = If(F.EndsWith(".xls"), New NPOI.HSSF.UserModel.HSSFWorkbook(), CType(New NPOI.XSSF.UserModel.XSSFWorkbook(), IWorkbook))
        For Each S In Sheets
            Dim Sh As ISheet = WB.CreateSheet(S.Key)
            For r As Integer = 0 To S.Value.Length - 1
                Dim Rw As IRow = Sh.CreateRow(r)
                For c As Integer = 0 To S.Value(r).Length - 1
                    Dim V As Object = S.Value(r)(c)
                    ' Only String, Double and Integer values make a cell; Nothing or any other
                    ' type leaves that column empty in the row.
                    If TypeOf V Is String Then Rw.CreateCell(c).SetCellValue(CStr(V))
                    ' Integers are written as doubles, the only numeric type a cell holds.
                    If TypeOf V Is Double OrElse TypeOf V Is Integer Then Rw.CreateCell(c).SetCellValue(CDbl(V))
                Next
            Next
        Next
        ' FileMode.Create replaces any file already at that path.
        Using FS As New FileStream(F, FileMode.Create)
            WB.Write(FS)
        End Using
    End Sub

    Private Function Sheet(Name As String, ParamArray Rows As Object()()) As KeyValuePair(Of String, Object()())
        ' A sheet given no rows is created empty, as the Summary sheet is below.
        Return New KeyValuePair(Of String, Object()())(Name, Rows)
    End Function

    ''' <summary>A row with the given values at the given 1-based columns.</summary>
    Private Function Row(ParamArray ColsAndValues() As Object) As Object()
        ' Twenty-five slots cover columns 1 to 25; arguments come in pairs, so Row(8, "X", 10,
        ' 1000) puts "X" at index 7 and 1000 at index 9, and a column past 25 or an odd argument
        ' count throws.
        Dim R(24) As Object
        For i As Integer = 0 To ColsAndValues.Length - 1 Step 2
            R(CInt(ColsAndValues(i)) - 1) = ColsAndValues(i + 1)
        Next
        Return R
    End Function

    <Fact>
    Public Sub AddInsDialog_ListsTheAddInsWithNoneInstalled_AndOpensNone()
        Dim Con = OpenBlank()
        ' A made-up code is stored, yet every add-in below still reads Not installed and none
        ' opens.
        Con.PutAddIn("QWERTY-12345")
        Using F As New AddIns With {.Con = Con, .PIN = "1234567"}
            F.Show()
            Assert.Equal(3, F.lvAddIns.Items.Count)
            Assert.All(F.lvAddIns.Items.Cast(Of ListViewItem), Sub(I) Assert.Equal("Not installed", I.SubItems(1).Text))
            F.lvAddIns.Items(0).Selected = True
            ' Run is expected to return the text of each message box shown, here the one Press
            ' answers OK.
            Assert.Equal({"   Add-In Not Installed: This add-in is not installed. Please enter its Add-In Code first."},
                         Run(Sub() Click(F, "Open Add-In"), Press("MessageBoxForm", "OK")))
        End Using
        ' The stored code does not make the program run an add-in in its place.
        Assert.False(AddInChecker.RunAddInInstead(Con, "1234567"))
        Con.Close()
    End Sub

    <Fact>
    Public Sub AddInCode_MadeUp_IsRefusedAndNothingIsInstalled()
        Dim Con = OpenBlank()
        Using F As New AddIns With {.Con = Con, .PIN = "1234567"}
            F.Show()
            Assert.Equal({"   Invalid Value: The Add-In Code that has been entered is not valid"},
                Run(Sub() Click(F, "Enter Add-In Code"),
                    Answer("capAIRef", Sub(D)
                                           Dim C As capAIRef = D
                                           C.txtCode.Text = "ABCD-EFGH-IJKL-MNOP"
                                           Click(C, "OK")
                                           ' After OK with an invalid code the dialog stays open
                                           ' with IsNewCode still False, so Cancel is needed to
                                           ' close it.
                                           Assert.False(C.IsNewCode)
                                           Click(C, "Cancel")
                                       End Sub),
                    Press("MessageBoxForm", "OK")))
            Assert.All(F.lvAddIns.Items.Cast(Of ListViewItem), Sub(I) Assert.Equal("Not installed", I.SubItems(1).Text))
        End Using
        Assert.Empty(Con.ListtAddIn())
        ' GENVR1 stays off because no add-in was installed.
        Assert.False(Con.GetProcFuncEnabled("GENVR1"))
        Con.Close()
    End Sub

    <Fact>
    Public Sub ProcessingFunctions_TickedAndUnticked_KeepPairsExclusive_AndImportOptionsAreSaved()
        Dim X As String = TempDir()
        ' Each test works on its own copy of Addins.xml from the test output folder, so ticking
        ' functions never changes the shipped file.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Addins.xml"), Path.Combine(X, "Addins.xml"))
        ' The options are kept in the data folder's user settings, which the program's set-up puts back.
        Using App As New VATProApp
            Dim Con As DataConnection = Global.VATPro.My.MyProject.Application.DataCon
            Using F As New frmAddInFunct With {.Con = Con, .XML_Path = X}
                F.Show()
                Dim Item = Function(K As String) F.SortedLV1.Items(K)
                ' Ten functions are listed, and GENVR1 is not among them.
                Assert.Equal(10, F.SortedLV1.Items.Count)
                Assert.Null(Item("GENVR1"))
                ' Column scope is the default.
                Assert.True(Item("DATACOLS").Checked)
                Assert.True(Con.GetProcFuncEnabled("DATACOLS"))

                Item("DATAROWS").Checked = True
                ' Row and column scope exclude each other: ticking one unticks the other, and the
                ' enabled flag in the database follows at once, with no save step.
                Assert.False(Item("DATACOLS").Checked)
                Assert.True(Con.GetProcFuncEnabled("DATAROWS"))
                Assert.False(Con.GetProcFuncEnabled("DATACOLS"))
                Item("SRCHFORTAB").Checked = True
                Item("SRCHFORDATA").Checked = True
                ' The search pair works the same way: the later tick, SRCHFORDATA, wins.
                Assert.False(Item("SRCHFORTAB").Checked)
                Assert.Equal({False, True}, {Con.GetProcFuncEnabled("SRCHFORTAB"), Con.GetProcFuncEnabled("SRCHFORDATA")})
                ' Unticking the row scope goes back to the column scope.
                Item("DATAROWS").Checked = False
                Assert.True(Item("DATACOLS").Checked)
                Assert.Equal({False, True}, {Con.GetProcFuncEnabled("DATAROWS"), Con.GetProcFuncEnabled("DATACOLS")})
                Item("NOINVNO").Checked = True
                Assert.True(Con.GetProcFuncEnabled("NOINVNO"))

                F.chkIDF.Checked = True
                F.optCSV.Checked = True
                F.DateFormat.Text = "DDD/MM/YYYY"
                ' An invalid date format makes Close show one message and keep the form open, as
                ' the next assertion checks.
                Assert.Single(Run(Sub() Click(F, "Close"), Press("MessageBoxForm", "OK")))
                Assert.True(F.Visible)
                F.DateFormat.Text = "dd.mm.yyyy"
                F.CloseBtn.PerformClick()
                Assert.False(F.Visible)
            End Using
            Assert.True(Properties.IgnoreFormat)
            ' The accepted format dd.mm.yyyy is stored upper-cased.
            Assert.Equal("DD.MM.YYYY", Properties.DateFormat)
            Assert.Equal("CSV", Properties.DefaultIFT)
        End Using
    End Sub

    <Fact>
    Public Sub TransactionCodes_AreListed_AnAlternativeCodeUpdated_ExportedAndPrinted()
        ' The export is checked with SnPListTests' helpers, which read the rows written to this
        ' folder.
        Dim Out As String = SnPListTests.ExportFolder()
        ' Printing reads and writes the print settings among the user settings, which the set-up puts back.
        Using App As New VATProApp, F As New frmTxnCodes With {.DataCon = Global.VATPro.My.MyProject.Application.DataCon}
            Dim Con As DataConnection = F.DataCon
            F.Show()
            Assert.True(F.lvTxnCodes.Items.Count > 0)
            Assert.True(F.lvTxnCodesPur.Items.Count > 0)
            ' The alternative code cannot be edited until a row is selected.
            Assert.True(F.tcAltRef.ReadOnly)
            Dim Itm As ListViewItem = F.lvTxnCodes.Items(1)
            Itm.Selected = True
            Assert.False(F.tcAltRef.ReadOnly)
            F.tcAltRef.Text = "ALT-9"
            F.UpdBtn.PerformClick()
            Assert.Equal("ALT-9", Itm.SubItems(4).Text)
            ' The row's Tag holds the code's ID, so the change is checked in the database as well
            ' as in the list.
            Assert.Equal("ALT-9", Con.GetTxnCode(CLng(Itm.Tag)).tcAltRef)

            F.S_ExpToExcBtn.PerformClick()
            Dim Exported As List(Of String) = SnPListTests.ExportedRows(Out)
            ' The first exported row holds the column headers joined with |, and each following
            ' row holds the list rows in order.
            Assert.Equal(String.Join("|", F.lvTxnCodes.Columns.Cast(Of ColumnHeader).Select(Function(C) C.Text)), Exported(0))
            Assert.Equal(Rows(F.lvTxnCodes), Exported.Skip(1))
            ' Exported(2) is Items(1), the row that was edited, because Exported(0) holds the
            ' headers.
            Assert.EndsWith("|ALT-9", Exported(2))

            Dim Pdf As String = Assert.Single(TestData.Printed("SalesTxnCodes*.pdf", Sub() F.S_PrintBtn.PerformClick()))
            ' Reading the PDF as Windows-1252 text lets the test find its PDF text-showing
            ' operators, (text) Tj, as plain strings.
            Dim Printed As String = File.ReadAllText(Pdf, Text.Encoding.GetEncoding(1252))
            Assert.Contains("(Sales Transaction Codes) Tj", Printed)
            Assert.Contains("(ALT-9) Tj", Printed)
        End Using
    End Sub

    ''' <summary>Each row of the list: registration, date, description and amounts.</summary>
    Private Function Lines(lv As ListView) As String()
        ' Index 1 and any empty text are dropped before the rest is joined with |.
        Return lv.Items.Cast(Of ListViewItem).Select(Function(I) String.Join("|", I.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(S) S.Text).Where(Function(T, n) n <> 1 AndAlso T <> ""))).ToArray
    End Function

    <Fact>
    Public Sub BatchImport_SavesEachRegistrationsFilesAsPurchasesAndSales_AndMovesThemToProcessed()
        Dim Con = OpenBlank()
        Dim D1 As String = TempDir(), D2 As String = TempDir()
        NewReg(Con, "Acme Ltd", "123456789", D1)
        NewReg(Con, "Bolt plc", "987654321", D2)
        ' Cogs Ltd points at a folder that does not exist, and the import still counts only the
        ' three workbooks.
        NewReg(Con, "Cogs Ltd", "111111111", Path.Combine(D2, "missing"))
        Dim Period = Row(1, "End Accounting Period :", 2, "31/03/2024")
        ' Codes sit in column 8 with amounts in columns 10 to 13; the row after END OF REPORT (9,
        ' 9, 9) must not be imported, and the February file shows the end marker matches
        ' regardless of case.
        MakeWorkbook(Path.Combine(D1, "jan.xls"), Sheet("Report", Row(1, "Tax report"), Period,
            Row(8, "2OUTPUT-20.0", 10, 1000, 11, 200, 13, 1200),
            Row(8, "IVATCOL-20.0", 10, 500, 11, 100, 12, 0, 13, 600),
            Row(2, "END OF REPORT"), Row(8, "2OUTPUT-20.0", 10, 9, 11, 9, 13, 9)))
        MakeWorkbook(Path.Combine(D1, "feb.xlsx"), Sheet("Report", Period, Row(8, "0VATDED-5.0", 10, 40, 11, 2, 12, 0, 13, 42), Row(2, "End of report")))
        MakeWorkbook(Path.Combine(D2, "mar.xlsx"), Sheet("Report", Period, Row(8, "2OUTPUT-EXEMPT", 10, 70, 11, 5, 13, 70), Row(2, "END OF REPORT")))
        ' A file that is not a workbook is neither counted nor moved.
        File.WriteAllText(Path.Combine(D2, "notes.txt"), "not a spreadsheet")

        Using F As New frmDateImpV1 With {.Con = Con}
            Assert.Equal({"   Process Complete: 3 files have been imported."},
                         Run(Sub() F.ShowDialog(), Answer("frmDateImpV1", Sub(D) Return), Press("MessageBoxForm", "OK")))
        End Using
        Dim lv As New ListView
        Con.PopulateSalesLv(lv, 0, "", "", False, False, "", "", True, True, False, False)
        ' 2OUTPUT rows go to sales; for 2OUTPUT-EXEMPT the sheet's VAT of 5 shows as £0.00, with
        ' net and total both £70.00.
        Assert.Equal({"Acme Ltd|31/03/2024|2OUTPUT-20.0|£1,000.00|£200.00|£1,200.00", "Bolt plc|31/03/2024|2OUTPUT-EXEMPT|£70.00|£0.00|£70.00"}, Lines(lv))
        Con.PopulatePurchasesLv(lv, 0, "", "", False, False, "", "", True, True, False, False)
        ' IVATCOL and 0VATDED rows go to purchases, which also show column 12.
        Assert.Equal({"Acme Ltd|31/03/2024|0VATDED-5.0|£40.00|£2.00|£0.00|£42.00", "Acme Ltd|31/03/2024|IVATCOL-20.0|£500.00|£100.00|£0.00|£600.00"}, Lines(lv))
        ' Each imported workbook is moved into a Processed folder inside its registration's
        ' folder.
        Assert.Equal({"feb.xlsx", "jan.xls"}, Directory.GetFiles(Path.Combine(D1, "Processed")).Select(Function(P) Path.GetFileName(P)).OrderBy(Function(P) P))
        Assert.Equal({"notes.txt"}, Directory.GetFiles(D2).Select(Function(P) Path.GetFileName(P)))
        Assert.True(File.Exists(Path.Combine(D2, "Processed", "mar.xlsx")))
        Con.Close()
    End Sub

    ''' <summary>A VAT report: sales (ESA) and purchases (ESE) rows with their codes, net and VAT.</summary>
    Private Sub MakeVATReport(F As String)
        ' ESA rows are sales and ESE rows are purchases; sales amounts are negative in the report,
        ' and the row with a blank tax code must not count.
        MakeWorkbook(F, Sheet("VAT", Row(5, "Cust/Vend", 7, "Tax", 13, "Net", 17, "VAT"),
            Row(5, "ESA", 7, "AK", 13, -5000, 17, -1000),
            Row(5, "ESE", 7, "VM", 13, 2000, 17, 400),
            Row(5, "ESA", 7, "A3", 13, -300, 17, 0),
            Row(5, "ESE", 7, "", 13, 99, 17, 99)))
    End Sub

    Private Function Boxes(R As VATReturn) As Decimal()
        ' The order of these nine fields is the order of the expected arrays below.
        Return {R.VATSales, R.VATAquisitions, R.VATTotal, R.VATPurchases, R.VATNet, R.totalSales, R.totalPurchases, R.totalSupplies, R.totalAquisitions}
    End Function

    Private Function OnlyReturn(Con As DataConnection, vrID As Long) As VATReturn
        Dim lv As New ListView
        Con.PopulateVatRetsLv(lv, vrID, "", "", False, False, False, "", "", False, False)
        ' Single throws unless the registration has exactly one return; the row's Tag holds the
        ' return's ID.
        Return Con.GetVatRet(CLng(lv.Items.Cast(Of ListViewItem).Single.Tag))
    End Function

    <Fact>
    Public Sub VATReturn_IsBuiltFromAVATReportAndAnIntrastatSheet()
        Dim Con = OpenBlank()
        Dim D As String = TempDir()
        Dim A As Long = NewReg(Con, "Acme Ltd", "123456789")
        MakeVATReport(Path.Combine(D, "vat.xlsx"))
        ' The Notes sheet's Grand Total of 1 must not count; only the CC sheet's 750.6 does.
        MakeWorkbook(Path.Combine(D, "intrastat.xls"), Sheet("Notes", Row(1, "Grand Total", 3, 1)),
                     Sheet("CC5100", Row(1, "Intrastat arrivals"), Row(2, "Grand total", 4, 750.6)))
        Using F As New frmDataImportV2
            F.InitForm(Con, A)
            F.Show()
            F.periodStartDate.Text = "01/01/2024"
            F.periodEndDate.Text = "31/03/2024"
            F.returnDueDate.Text = "07/05/2024"
            F.ucfVATRep.Folder = Path.Combine(D, "vat.xlsx")
            F.ucfEUA.Folder = Path.Combine(D, "intrastat.xls")
            Assert.Equal({"   Process Complete: The selected files have been imported"}, Run(Sub() Click(F, "OK"), Press("MessageBoxForm", "OK")))
        End Using
        Dim R As VATReturn = OnlyReturn(Con, A)
        ' VATSales 1000 comes from −1000 with its sign flipped; VATNet 600 = 1000 − 400;
        ' totalSales 5300 = 5000 + 300; totalSupplies 300 is the A3 row; the 750.6 arrivals become
        ' 750, losing the fraction; the blank-code row of 99 is not counted.
        Assert.Equal({1000D, 0D, 1000D, 400D, 600D, 5300D, 2000D, 300D, 750D}, Boxes(R))
        Assert.Equal({"2024-01-01", "2024-03-31"}, {Format(CDate(R.periodStartDate), "yyyy-MM-dd"), Format(CDate(R.periodEndDate), "yyyy-MM-dd")})
        Con.Close()
    End Sub

    <Fact>
    Public Sub VATReturn_IsBuiltFromAVATReportAndThreeIntrastatSheets()
        Dim Con = OpenBlank()
        Dim D As String = TempDir()
        Dim A As Long = NewReg(Con, "Acme Ltd", "123456789")
        ' Rows without ESE in column 5 (AZ and C2) are counted as sales.
        MakeWorkbook(Path.Combine(D, "vat.xls"), Sheet("VAT", Row(5, "Cust/Vend", 7, "Tax", 13, "VAT", 18, "Box", 21, "Net"),
            Row(7, "AZ", 13, -150, 21, -750), Row(5, "ESE", 7, "D0", 13, 80, 21, 400), Row(7, "C2", 13, -20)))
        MakeWorkbook(Path.Combine(D, "intra.xlsx"), Sheet("Summary"), Sheet("cc1000", Row(2, "Grand Total", 5, 100)),
                     Sheet("CC2000", Row(1, "Grand Total", 4, 200)), Sheet("CC3000", Row(3, "grand total", 5, 30.5)))
        Using F As New frmDataImportV3
            F.InitForm(Con, A)
            F.Show()
            F.periodStartDate.Text = "01/01/2024"
            F.periodEndDate.Text = "31/03/2024"
            F.ucfVATRep.Folder = Path.Combine(D, "vat.xls")
            Dim i As Integer = 0
            For Each W In {F.UcFolderWDD1, F.UcFolderWDD2, F.UcFolderWDD3}
                W.Folder = Path.Combine(D, "intra.xlsx")
                ' Only the CC worksheets are offered.
                Assert.Equal({"cc1000", "CC2000", "CC3000"}, W.cboWS.Items.Cast(Of Object).Select(Function(O) O.ToString))
                W.cboWS.SelectedIndex = i
                i += 1
            Next
            Assert.Equal({"   Process Complete: The selected files have been imported"}, Run(Sub() Click(F, "OK"), Press("MessageBoxForm", "OK")))
        End Using
        ' VATSales 750 and VATPurchases 400 come from column 21, while totalSales 170 = 150 + 20
        ' and totalPurchases 80 come from column 13; VATNet 350 = 750 − 400; the Intrastat total
        ' 100 + 200 + 30.5 = 330.5 becomes 330.
        Assert.Equal({750D, 0D, 750D, 400D, 350D, 170D, 80D, 20D, 330D}, Boxes(OnlyReturn(Con, A)))
        Con.Close()
    End Sub

    <Fact>
    Public Sub ColumnMappingProfiles_AreCreatedListedSetAsDefaultAndDeleted()
        Using App As New VATProApp, F As New frmAddInFunct With {.Con = Global.VATPro.My.MyProject.Application.DataCon,
                                                                    .XML_Path = Global.VATPro.Properties.xmlPath, .ColMap = AddressOf Global.VATPro.AddInsLoad.ShowColsMap}
            F.Show()
            ' Builds the answer for one frmCapMap: it sets the profile name and the default tick,
            ' then presses OK.
            Dim NewProfile = Function(Name As String, IsDef As Boolean) Answer("frmCapMap", Sub(D)
                                                                                              Dim M As Global.VATPro.frmCapMap = D
                                                                                              M.ProfileName.Text = Name
                                                                                              M.chkDef.Checked = IsDef
                                                                                              Click(M, "OK")
                                                                                          End Sub)
            ' The answers are given in the order the dialogs appear: the mapping editor, then one
            ' frmCapMap for each New, then the Yes that confirms Delete.
            Run(Sub() Click(F, "Edit Column Mappings"),
                Answer("frmEditMp", Sub(D)
                                        Dim E As Global.VATPro.frmEditMp = D
                                        Dim Names = Function() E.lstH.Items.Cast(Of Object).Select(Function(I) I.ToString).ToArray
                                        E.optS.Checked = True
                                        Click(E, "New")
                                        Click(E, "New")
                                        Assert.Equal({"Till (Default)", "Web"}, Names())
                                        E.lstH.SelectedIndex = 1
                                        Click(E, "Set as default")
                                        Assert.Equal({"Till", "Web (Default)"}, Names())
                                        E.lstH.SelectedIndex = 0
                                        Click(E, "Delete")
                                        Assert.Equal({"Web (Default)"}, Names())
                                        E.optP.Checked = True
                                        ' Purchases mappings are kept apart from Sales, so the
                                        ' purchases list is empty.
                                        Assert.Empty(Names())
                                        Click(E, "Close")
                                    End Sub),
                NewProfile("Till", True), NewProfile("Web", False), Press("MessageBoxForm", "Yes"))
            ' Only the Sales section is left, with Web as its default and Till deleted;
            ' DisableFormatting lets the whole file be compared as one string.
            Assert.Equal("<mappings><section Type=""Sales"" Default=""Web""><Profile Name=""Web"" /></section></mappings>",
                         XElement.Load(Global.VATPro.Properties.xmlPath & "Mappings.xml").ToString(SaveOptions.DisableFormatting))
        End Using
    End Sub

End Class
