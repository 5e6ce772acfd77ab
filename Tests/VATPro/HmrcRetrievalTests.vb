Imports VATPro

''' <summary>
''' HMRC Data Retrieval on the main menu against the HMRC sandbox stand-in: two registrations,
''' each its own signed-in sender, with returns submitted there first (the first quarter of each
''' late, the fourth of the first on time, paid by direct debit).
''' </summary>
Public Class HmrcRetrievalTests

    ''' <summary>The two registrations and the obligations each had open before the returns.</summary>
    Friend Shared Function TwoRegistrations(ByRef Open As VATProTypes.Obligation()()) As LandaVio.VATReg()
        VATRetSubmitTests.UseSandbox()
        Dim H As New HmrcTests(Con)
        ' Both arrays have two elements, indexes 0 and 1; ReDim replaces whatever the caller
        ' passed in Open (the callers pass Nothing), so Open(I) always lines up with Regs(I).
        Dim Regs(1) As LandaVio.VATReg
        ReDim Open(1)
        ' Each registration gets its own sender, signed in before its obligations are read. Open
        ' therefore holds the obligations as they were before any return below, and later tests
        ' index quarters by position in it.
        For I As Integer = 0 To 1
            Dim SndrID As Long
            Regs(I) = H.NewClient(SndrID)
            H.SignIn(SndrID)
            Open(I) = H.Obligations(Regs(I), "O")
        Next
        ' Three returns, as sales and purchases VAT: registration 0 quarters 0 and 3, and
        ' registration 1 quarter 0. The nets the reports later show follow from these: 500 − 200 =
        ' £300, 800 − 100 = £700 and 90 − 30 = £60. Indexing Open(0)(3) needs at least four open
        ' obligations, and the first test reads up to index 4.
        For Each R As Long In {H.NewReturn(Regs(0), Open(0)(0), 500D, 200D), H.NewReturn(Regs(0), Open(0)(3), 800D, 100D), H.NewReturn(Regs(1), Open(1)(0), 90D, 30D)}
            ' A separate cVATSub submits each return, always with a one-element array, so one
            ' refusal does not hide the others.
            Dim C As New EvtaNor.cVATSub(Con, True, {R}, False, Properties.UserSettingsFile, Properties.xmlPath, "", "", "", 800, 600, "VAT Pro", "1.0", False)
            ' The assertion message joins LastErrDesc with the last column of every failed row, so
            ' a refused submission shows its reason.
            Assert.True(C.SubmitReturns(), C.LastErrDesc & String.Join(";", C.Failed.Select(Function(I) I.SubItems(I.SubItems.Count - 1).Text)))
        Next
        Return Regs
    End Function

    ''' <summary>
    ''' Runs Click as SnPForms.Run does, then keeps the screen working while the retrieval's worker
    ''' runs, until the step answering the report named Report has been taken.
    ''' </summary>
    Friend Shared Function Retrieve(Click As Action, Report As String, ParamArray Steps() As Tuple(Of String, Action(Of Form))) As List(Of String)
        ' Captured by the closures below and set only after the report's own step has run; the
        ' pumping loop stops on it.
        Dim Done As Boolean = False
        Return Run(Sub()
                       Click()
                       ' The 60-second limit ends the loop even if the report never opens. It also
                       ' applies when Report names no step at all, because then Done is never set.
                       Dim Until As Date = Now.AddSeconds(60)
                       Do Until Done OrElse Now > Until
                           ' Pumping messages keeps the form thread handling events while Click's
                           ' work runs, so the windows it opens appear and their steps can answer
                           ' them.
                           Application.DoEvents()
                           Threading.Thread.Sleep(20)
                       Loop
                   End Sub, Steps.Select(Function(S) If(S.Item1 <> Report, S, Answer(Report, Sub(F)
                                                                                              S.Item2.Invoke(F)
                                                                                              Done = True
                                                                                          End Sub))).ToArray)
    End Function

    Private Shared Function D(ByVal Dt As Date) As String
        ' Day and month are zero-padded and the year has four digits, the form the reports and
        ' prompts use, so expected rows can be compared as plain strings.
        Return Format(Dt, "dd/MM/yyyy")
    End Function

    ' Open obligations of both registrations (no dates), then the fulfilled ones in a
    ' date range, after a range longer than a year is refused by the prompt; each list exported.
    <Fact>
    Public Sub Obligations_OpenAndFulfilled_LongRangeRefused_Exported()
        ' Disposing App at End Using ends each test's application run.
        Using App As New VATProApp
            Dim Open As VATProTypes.Obligation()() = Nothing
            Dim Regs As LandaVio.VATReg() = TwoRegistrations(Open)
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Dim Listed As List(Of String) = Nothing
            ' The folder whose export ExportedRows reads back after the report's Excel export.
            Dim Out As String = SnPListTests.ExportFolder()
            Retrieve(Sub() F.DR_ObligBtn.PerformClick(), "frmObligRpt",
                     Answer("frmRetOblig", Sub(P)
                                               Dim O As frmRetOblig = P
                                               ' Open obligations with both date boxes blank, so no
                                               ' range is sent.
                                               O.optOpenOb.Checked = True : O.fromDt.Text = "" : O.toDt.Text = ""
                                               Click(O, "OK")
                                           End Sub),
                     Answer("frmObligRpt", Sub(R)
                                               Dim O As frmObligRpt = R
                                               ' The rows are read before the export, while the
                                               ' report is still open.
                                               Listed = Rows(O.lvSucc)
                                               O.S_ExpToExcBtn.PerformClick()
                                               Click(O, "Close")
                                           End Sub))
            ' The expected report row: company, VRN, start, end and due dates, status, received
            ' date and period key, joined with "|" as Rows joins cells.
            Dim Row = Function(Reg As LandaVio.VATReg, O As VATProTypes.Obligation, Stat As String, Received As String) _
                          String.Join("|", Reg.CompanyName, Reg.VRN, D(O.Start), D(O.End), D(O.Due), Stat, Received, O.PeriodKey)
            ' Quarters 0 and 3 of registration 0 and quarter 0 of registration 1 are now
            ' fulfilled, so only 1, 2, 4 and 1–4 remain: seven rows, registration 0 first.
            Assert.Equal({1, 2, 4}.Select(Function(I) Row(Regs(0), Open(0)(I), "Open", "")).Concat({1, 2, 3, 4}.Select(Function(I) Row(Regs(1), Open(1)(I), "Open", ""))), Listed)
            ' The export header has seven columns, without the period key the report rows carry.
            Assert.Equal("Company Name|VAT Reg No|Period Start Date|Period End Date|Due Date|Status|Received Date", SnPListTests.ExportedRows(Out)(0))
            ' One header line plus the seven open obligations.
            Assert.Equal(8, SnPListTests.ExportedRows(Out).Count)

            Dim Csv As String = IO.Path.Combine(Out, "fulfilled.csv")
            Dim Msgs As List(Of String) = Retrieve(Sub() F.ObligationsToolStripMenuItem.PerformClick(), "frmObligRpt",
                     Answer("frmRetOblig", Sub(P)
                                               Dim O As frmRetOblig = P
                                               O.optFullOb.Checked = True
                                               ' The to date is a year and one day after the from
                                               ' date, which the prompt refuses with the message
                                               ' checked below; the prompt stays open for a second
                                               ' try.
                                               Type(O.fromDt, D(Open(0)(0).Start)) : Type(O.toDt, D(Open(0)(0).Start.AddYears(1).AddDays(1)))
                                               Click(O, "OK")
                                               ' Retyped to exactly one year after the start, which
                                               ' the prompt accepts.
                                               Type(O.toDt, D(Open(0)(0).Start.AddYears(1)))
                                               Click(O, "OK")
                                           End Sub),
                     Press("MessageBoxForm", "OK"),
                     Answer("frmObligRpt", Sub(R)
                                               Dim O As frmObligRpt = R
                                               ' Failed rows are appended after the successful
                                               ' ones, so any registration the retrieval failed for
                                               ' would break the equality below.
                                               Listed = Rows(O.lvSucc).Concat(Rows(O.lvFailed)).ToList
                                               O.S_ExpToCSVBtn.PerformClick()
                                               Click(O, "Close")
                                           End Sub),
                     ChooseFile(Csv))
            ' The only message box is the refusal of the over-long range; the text keeps its three
            ' leading spaces.
            Assert.Equal({"   Invalid Selection: The return to date cannot be more than 366 days after the return from date"}, Msgs)
            ' Received dates are compared with the UTC date, the day the returns were submitted in
            ' TwoRegistrations.
            Dim Today As String = D(Date.UtcNow)
            ' Exactly the three submitted returns are fulfilled, in registration then quarter
            ' order.
            Assert.Equal({Row(Regs(0), Open(0)(0), "Fulfilled", Today), Row(Regs(0), Open(0)(3), "Fulfilled", Today), Row(Regs(1), Open(1)(0), "Fulfilled", Today)}, Listed)
            ' One header line and three obligations.
            Assert.Equal(4, IO.File.ReadAllLines(Csv).Length)
            F.Close()
        End Using
    End Sub

    ' The returns submitted in a date range, one viewed (its nine boxes) and printed,
    ' the list exported; then the liabilities and the payments in that range, each exported.
    <Fact>
    Public Sub ReturnsLiabilitiesPayments_IntoTheirReports_ViewedPrintedExported()
        Using App As New VATProApp
            Dim Open As VATProTypes.Obligation()() = Nothing
            Dim Regs As LandaVio.VATReg() = TwoRegistrations(Open)
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            ' The three prompts are different form types, so the date boxes are found by name; the
            ' range starts one day after quarter 0 begins and ends a year after it.
            Dim Range = Sub(P As Form)
                            Type(All(Of TextBox)(P).Single(Function(T) T.Name = "fromDt"), D(Open(0)(0).Start.AddDays(1)))
                            Type(All(Of TextBox)(P).Single(Function(T) T.Name = "toDt"), D(Open(0)(0).Start.AddYears(1)))
                            Click(P, "OK")
                        End Sub
            Dim Listed As New List(Of String), Boxes As String = Nothing
            Dim Out As String = SnPListTests.ExportFolder()
            Retrieve(Sub() F.DR_VATRetBtn.PerformClick(), "frmRetRpt", Answer("frmRetReturns", Range),
                     Answer("frmRetRpt", Sub(R)
                                             Dim O As frmRetRpt = R
                                             ' Only the first five cells of each successful row
                                             ' are kept: company, VRN, period start, period end
                                             ' and the net amount.
                                             Listed = Rows(O.lvSucc).Select(Function(L) String.Join("|", L.Split("|"c).Take(5))).Concat(Rows(O.lvFailed)).ToList
                                             ' Item 1 is registration 0's quarter-3 return, whose
                                             ' summary window is answered by the vatRetSum step.
                                             DoubleClick(O.lvSucc, O.lvSucc.Items(1))
                                             O.S_ExpToExcBtn.PerformClick()
                                             Click(O, "Select All")
                                             ' Prints all three returns from the report after
                                             ' Select All.
                                             Click(O, "Print Selected VAT Returns")
                                             Click(O, "Close")
                                         End Sub),
                     Answer("vatRetSum", Sub(V)
                                             Dim S As vatRetSum = V
                                             ' Period end and the nine boxes in order, joined for
                                             ' one comparison.
                                             Boxes = String.Join("|", S.periodEndDate.Text, S.VATSales.Text, S.VATAquisitions.Text, S.VATTotal.Text, S.VATPurchases.Text, S.VATNet.Text, S.totalSales.Text, S.totalPurchase.Text, S.totalSupplies.Text, S.totalAquisitions.Text)
                                             Click(S, "Print Return")
                                             Click(S, "Close")
                                         End Sub))
            Dim Co As String() = Regs.Select(Function(R) R.CompanyName & "|" & R.VRN & "|").ToArray
            Dim Q As String() = {D(Open(0)(0).Start) & "|" & D(Open(0)(0).End), D(Open(0)(3).Start) & "|" & D(Open(0)(3).End)}
            Assert.Equal({Co(0) & Q(0) & "|£300.00", Co(0) & Q(1) & "|£700.00", Co(1) & Q(0) & "|£60.00"}, Listed)
            ' Box 1 £800 and box 4 £100 are the amounts submitted for quarter 3, and box 5 is
            ' their difference, £700; box 6 £4,000 and box 7 £500 are compared as the screen shows
            ' them.
            Assert.Equal(D(Open(0)(3).End) & "|£800.00|£0.00|£800.00|£100.00|£700.00|£4,000.00|£500.00|£0.00|£0.00", Boxes)
            ' The return viewed is printed from its window, and all three from the report.
            Dim Pdfs As String() = IO.Directory.GetFiles(IO.Path.Combine(Properties.AppDataPath, "Printouts"), "VAT Return " & Regs(0).VRN & "*.pdf")
            ' Registration 0 has two returns printed from the report plus the one printed from its
            ' summary window.
            Assert.Equal(3, Pdfs.Length)
            ' The PDFs are read as code page 1252 so the £ sign matches. The text operator with
            ' £4,000.00 appears only in the two printouts of the quarter-3 return.
            Assert.Equal(2, Pdfs.Where(Function(P) IO.File.ReadAllText(P, System.Text.Encoding.GetEncoding(1252)).Contains("(£4,000.00) Tj")).Count)
            ' Registration 1's single return is printed once, from the report.
            Assert.Single(IO.Directory.GetFiles(IO.Path.Combine(Properties.AppDataPath, "Printouts"), "VAT Return " & Regs(1).VRN & "*.pdf"))
            Dim Sheet As List(Of String) = SnPListTests.ExportedRows(Out)
            ' Sheet(2) is the second data row, the quarter-3 return, and its tenth column holds
            ' £4,000.00.
            Assert.Equal({"Company Name", "£4,000.00"}, {Sheet(0).Split("|"c)(0), Sheet(2).Split("|"c)(9)})

            Dim Due As String() = {D(Open(0)(0).Due), D(Open(0)(3).Due)}
            ' Each job is the menu button, the prompt and report form names, and the expected
            ' rows. The quarter-3 liability has £0.00 outstanding and its payment of £700 is dated
            ' today, while registration 1 has no payment row, only a message row.
            For Each Job In {Tuple.Create(F.DR_LiabBtn, "frmRetLiab", "frmLiabRpt", {Co(0) & Q(0) & "|VAT Return Debit Charge|£300.00|£300.00|" & Due(0), Co(0) & Q(1) & "|VAT Return Debit Charge|£700.00|£0.00|" & Due(1), Co(1) & Q(0) & "|VAT Return Debit Charge|£60.00|£60.00|" & Due(0)}),
                             Tuple.Create(F.DR_PaytBtn, "frmRetPayt", "frmPaytRpt", {Co(0) & "£700.00|" & D(Date.UtcNow), Co(1) & "No VAT Payments for the period"})}
                ' A fresh folder for each job so ExportedRows reads only this job's export.
                Out = SnPListTests.ExportFolder()
                Retrieve(Sub() Job.Item1.PerformClick(), Job.Item3, Answer(Job.Item2, Range),
                         Answer(Job.Item3, Sub(R)
                                               ' The liability and payment reports are different
                                               ' types, so their lists and buttons are found by
                                               ' name.
                                               Listed = Rows(All(Of ListView)(R).Single(Function(L) L.Name = "lvSucc")).Concat(Rows(All(Of ListView)(R).Single(Function(L) L.Name = "lvFailed"))).ToList
                                               All(Of Button)(R).Single(Function(B) B.Name = "S_ExpToExcBtn").PerformClick()
                                               Click(R, "Close")
                                           End Sub))
                Assert.Equal(Job.Item4, Listed)
                ' Only rows with an amount appear in the export, so the "No VAT Payments" message
                ' row is dropped before comparing with the data rows after the header.
                Assert.Equal(Job.Item4.Where(Function(L) L.Contains("£")), SnPListTests.ExportedRows(Out).Skip(1))
            Next
            F.Close()
        End Using
    End Sub

    ''' <summary>Keeps the screen working until a window of type T is open; returns it.</summary>
    Friend Shared Function WaitFor(Of T As Form)() As T
        ' 30 seconds at most; afterwards Single throws if no window of type T is visible, or if
        ' more than one is.
        Dim Until As Date = Now.AddSeconds(30)
        Do Until Application.OpenForms.OfType(Of T).Any(Function(F) F.Visible) OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return Application.OpenForms.OfType(Of T).Single(Function(F) F.Visible)
    End Function

    ' The penalties of both registrations (HMRC Data Retrieval → VAT Penalties), a late
    ' submission's and a late payment's details, and the financial details of the penalty charged.
    <Fact>
    Public Sub Penalties_LateSubmissionAndPaymentDetails_FinancialDetails()
        Using App As New VATProApp
            Dim Open As VATProTypes.Obligation()() = Nothing
            Dim Regs As LandaVio.VATReg() = TwoRegistrations(Open)
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Dim Listed As List(Of String) = Nothing, LS As String = Nothing, LP As String = Nothing, Fin As String = Nothing
            ' The item is found by its text, including the & that marks its access key.
            Dim Item As ToolStripItem = F.RetrieveDataFromHMRCToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem).Single(Function(I) I.Text = "VAT P&enalties")
            ' The penalties prompt is accepted with its default settings.
            Retrieve(Sub() Item.PerformClick(), "frmPntlyRpt", Press("frmRetPntly", "OK"),
                     Answer("frmPntlyRpt", Sub(R)
                                               Dim P As frmPntlyRpt = R
                                               Listed = Rows(P.lvSucc).Concat(Rows(P.lvFailed)).ToList
                                               ' Each details window is opened for the focused row,
                                               ' set here before clicking.
                                               P.lvSucc.FocusedItem = P.lvSucc.Items(0)
                                               Click(P, "View Details")
                                               ' The details window is waited for here, inside this
                                               ' step, rather than being answered by a later step.
                                               Dim S As frmPnltyLS = WaitFor(Of frmPnltyLS)()
                                               LS = String.Join("|", S.PNumber.Text, S.PStatus.Text, S.CRef.Text, String.Join(";", Rows(S.lvLS)))
                                               ' Closed before the next row is focused, so WaitFor
                                               ' finds a single visible window.
                                               S.Close()
                                               P.lvSucc.FocusedItem = P.lvSucc.Items(1)
                                               Click(P, "View Details")
                                               Dim L As frmPnltyLP = WaitFor(Of frmPnltyLP)()
                                               LP = String.Join("|", L.principalChargeReference.Text, L.penaltyStatus.Text, L.penaltyAmountPosted.Text, L.penaltyChargeReference.Text, L.penaltyChargeDueDate.Text)
                                               Click(L, "View Financial Details")
                                               Dim Dets As frmFinDets = WaitFor(Of frmFinDets)()
                                               Fin = String.Join("|", Dets.totalBalance.Text, Dets.totalOverdue.Text, String.Join(";", Rows(Dets.lvDocs)), String.Join(";", Rows(Dets.lvItems)))
                                               Dets.Close() : L.Close()
                                               Click(P, "Close")
                                           End Sub))
            Dim Due0 As Date = Open(0)(0).Due, Today As String = D(Date.UtcNow)
            ' Column 8 holds the charge reference generated for each late-payment penalty. It is
            ' read from the list and reused in the expected rows, which are 1 and 3.
            Dim Ref As String() = Listed.Select(Function(L) L.Split("|"c)(8)).ToArray
            ' Per registration, one late-submission row and one late-payment row. The payment
            ' penalties are 2% of each quarter-0 liability: 300 × 0.02 = £6.00 and 60 × 0.02 =
            ' £1.20. Both use registration 0's quarter-0 due date, plus 30 and 60 days.
            Assert.Equal({Regs(0).CompanyName & "|" & Regs(0).VRN & "|Late Submission|000000000001|P|ACTIVE|" & Today & "|" & Today & "|||",
                          Regs(0).CompanyName & "|" & Regs(0).VRN & "|Late Payment||LPP1|P|" & D(Due0.AddDays(30)) & "|" & D(Due0.AddDays(30)) & "|" & Ref(1) & "|£6.00|" & D(Due0.AddDays(60)),
                          Regs(1).CompanyName & "|" & Regs(1).VRN & "|Late Submission|000000000001|P|ACTIVE|" & Today & "|" & Today & "|||",
                          Regs(1).CompanyName & "|" & Regs(1).VRN & "|Late Payment||LPP1|P|" & D(Due0.AddDays(30)) & "|" & D(Due0.AddDays(30)) & "|" & Ref(3) & "|£1.20|" & D(Due0.AddDays(60))}, Listed)
            Assert.Equal("000000000001|ACTIVE||001|" & Open(0)(0).PeriodKey & "|Fulfilled|" & D(Open(0)(0).Start) & "|" & D(Open(0)(0).End) & "|" & D(Due0) & "|" & Today, LS)
            ' The penalty charge reference is generated, so only its shape, XL followed by twelve
            ' digits, is checked.
            Assert.Matches("^" & Ref(1) & "\|P\|£6.00\|XL\d{12}\|" & D(Due0.AddDays(60)) & "$", LP)
            ' Balances and the first document's fields are checked as a prefix, since the rest of
            ' Fin varies.
            Assert.StartsWith("£6.00|£6.00|" & D(Due0.AddDays(30)) & "|" & D(Due0.AddDays(30)) & "|£6.00|£0.00|£6.00|£0.00|", Fin)
            ' The item row for the penalty names quarter 0's period and period key and is due 60
            ' days after the due date.
            Assert.Contains("|VAT Late Payment Penalty|" & D(Open(0)(0).Start) & "|" & D(Open(0)(0).End) & "|" & Open(0)(0).PeriodKey & "|" & D(Due0.AddDays(60)) & "|£6.00|", Fin)
            F.Close()
        End Using
    End Sub

    ' A VAT number checked as requester (the result shown and printed), an unknown one
    ' refused, then a batch of both into the report, exported and printed.
    <Fact>
    Public Sub VATNumberCheck_KnownUnknownAndBatch()
        Using App As New VATProApp
            VATRetSubmitTests.UseSandbox()
            Dim H As New HmrcTests(Con)
            Dim S0, S1 As Long
            ' Both clients are created without signing in; the check needs no sender
            ' authorisation.
            Dim Regs As LandaVio.VATReg() = {H.NewClient(S0), H.NewClient(S1)}
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Dim Res As String = Nothing, Listed As List(Of String) = Nothing
            Dim Out As String = SnPListTests.ExportFolder()
            ' The CSV is written next to the application's data file.
            Dim Csv As String = IO.Path.Combine(IO.Path.GetDirectoryName(App.DataFile), "checks.csv")
            Dim Msgs As List(Of String) = Run(Sub() F.VATNumberCheckToolStripMenuItem.PerformClick(),
                Answer("frmCheckVRN", Sub(C)
                                          Dim V As frmCheckVRN = C
                                          V.txtVRNs.Text = Regs(1).VRN
                                          V.chkReq.Checked = True
                                          ' The requester list holds ListFld entries whose Ref is
                                          ' the registration ID as text; FindIndex gives −1 if
                                          ' none matches.
                                          V.cboVatRegs.SelectedIndex = V.cboVatRegs.Items.Cast(Of LandaVio.Lists.ListFld).ToList.FindIndex(Function(L) L.Ref = CStr(Regs(0).ID))
                                          Click(V, "Check")
                                          ' An unknown number, refused with a message box instead
                                          ' of a result window.
                                          V.txtVRNs.Text = "111111111"
                                          Click(V, "Check")
                                          ' Three numbers on separate lines go to the batch report
                                          ' instead of the result window.
                                          V.txtVRNs.Text = Regs(1).VRN & vbCrLf & "111111111" & vbCrLf & Regs(0).VRN
                                          Click(V, "Check")
                                          Click(V, "Close")
                                      End Sub),
                Answer("frmChkVRNRes", Sub(C)
                                           Dim R As frmChkVRNRes = C
                                           ' Target details, the requester, the consultation
                                           ' number and the process date, joined for one pattern
                                           ' match.
                                           Res = String.Join("|", R.trgtNumber.Text, R.trgtName.Text, R.trgtAddress.Text, R.trgtPostcode.Text, R.trgtCounrty.Text, R.requester.Text, R.reference.Text, R.procDate.Text)
                                           Click(R, "Print")
                                           Click(R, "Close")
                                       End Sub),
                Press("MessageBoxForm", "OK"),
                Answer("frmCVRNRpt", Sub(C)
                                         Dim R As frmCVRNRpt = C
                                         Listed = Rows(R.lvSucc).Concat(Rows(R.lvFailed)).ToList
                                         R.S_ExpToExcBtn.PerformClick()
                                         R.S_ExpToCSVBtn.PerformClick()
                                         Click(R, "Select All")
                                         Click(R, "Print Selected Requests")
                                         Click(R, "Close")
                                     End Sub),
                ChooseFile(Csv))
            ' Only the single unknown check shows a message box; in the batch the unknown number
            ' becomes a failed row.
            Assert.Equal({"   Error Occurred: targetVrn does not match a registered company"}, Msgs)
            ' The address spans two lines, the consultation number is three groups of three
            ' capitals, and the process date carries a time.
            Assert.Matches("^" & Regs(1).VRN & "\|Company \d{4}\|1 High Street\r?\nLeeds\|LS1 1AA\|GB\|" & Regs(0).VRN & "\|[A-Z]{3}-[A-Z]{3}-[A-Z]{3}\|\d\d/\d\d/\d{4} \d\d:\d\d:\d\d$", Res)
            ' Successful rows come first, in input order, reduced to their target number; the
            ' failed row is kept whole with the requester and the reason.
            Assert.Equal({Regs(1).VRN, Regs(0).VRN, "111111111|" & Regs(0).VRN & "|targetVrn does not match a registered company"}, Listed.Select(Function(L) If(L.StartsWith("1111"), L, L.Split("|"c)(0))))
            ' Column 3 is the postcode of each successful row.
            Assert.Equal(Listed.Take(2).Select(Function(L) L.Split("|"c)(3)), {"LS1 1AA", "LS1 1AA"})
            Dim Sheet As List(Of String) = SnPListTests.ExportedRows(Out)
            Assert.Equal("Target VAT Number|Target Name|Address|Postcode|Country Code|Requested By|Consultation Number|Process Date", Sheet(0))
            ' Each CSV data line is the sheet row with every field quoted and comma-separated.
            Assert.Equal(Sheet.Skip(1).Select(Function(L) """" & L.Replace("|", """,""") & """"), IO.File.ReadAllLines(Csv).Skip(1))
            ' Registration 1's number is printed twice: once from the result window and once from
            ' the report.
            Assert.Equal(2, IO.Directory.GetFiles(IO.Path.Combine(Properties.AppDataPath, "Printouts"), "VAT Number Check " & Regs(1).VRN & "*.pdf").Length)
            F.Close()
        End Using
    End Sub

End Class
