' Imports VAT return figures from spreadsheets, CSV files, XML submission files or saved database
' records into VATRow values, validates them, and then saves them or reports on their submission.
' ValidateData2013 picks a loader by file type and layout flags. Each loader maps headers or named
' cells to fields, builds rows through a GetRow overload and passes each row to Validate2013,
' which collects exceptions and flags nil returns. The file and list validators keep accepted rows
' in Rows and their count in RC only when no exceptions arise, and ImportData saves those rows, so
' a validate call must come first. Afterwards, GetResDataArr combines response files with the
' Status, ErrorString and Ret_CorrID arrays indexed by XMLFileID, GenerateResSS writes response
' fields into a copy of the spreadsheet, and SetStatus stores one return's outcome.
Imports VATPro.ColMatching.Frmts
Imports Microsoft.Office.Interop

''' <summary>
''' Several members are not declared here: DCols, SCols, Keys, KeyCol2, DC, RC, Sheet and Lbl. They
''' carry the header mapping, the row count, the worksheet selector and the progress label between
''' these methods.
''' </summary>
Friend Class cVATImport
    Inherits cImportBase

#Region "    Class Level Variables"
    ''' <summary>
    ''' Holds the accepted rows from the last successful validation. ImportData and the result
    ''' methods walk it up to RC, while PopLV walks it up to its upper bound.
    ''' </summary>
    Public Rows() As VATRow
    ''' <summary>
    ''' These per-file arrays (Ret_CorrID, Status, ErrorString) are indexed by a row's XMLFileID,
    ''' not by the row's position. GetResDataArr reads all three for every valid row, so they must
    ''' cover every XMLFileID in use.
    ''' </summary>
    Public Ret_CorrID() As String
    Public Status() As String
    Public ErrorString() As String
    Public SenderID As String
    Public vrID() As Long
    ''' <summary>
    ''' GetDataFromDB resets this to Nothing at the start of each database load. It then fills it
    ''' with the position each accepted row took in the row array.
    ''' </summary>
    Public IDSForSubmit() As Long
    ''' <summary>
    ''' RoundVRVals lets AutoRoundDown truncate Box 6 to 9 values that carry pence. CalcVRVals
    ''' forces Boxes 3 and 5 to be recomputed from the other boxes. Both are read once from function
    ''' flags in the constructor.
    ''' </summary>
    Public RoundVRVals As Boolean
    Public CalcVRVals As Boolean
    ''' <summary>
    ''' The constructor copies these layout flags from Properties. ValidateData2013 uses them to
    ''' choose a loader, and the exception dialogs use _IsDataInCols to label their first column Row
    ''' or Column.
    ''' </summary>
    Public _IsDataInCols As Boolean
    Public _IsHdrNotIn1st As Boolean
    Public _UseCellName As Boolean
    ''' <summary>
    ''' HasErrors is set when a saved return's sender lacks a type, ID or password. ErrMsg gathers
    ''' one paragraph per such sender, with blank lines between paragraphs.
    ''' </summary>
    Public HasErrors As Boolean
    Public ErrMsg As New Text.StringBuilder
    ''' <summary>
    ''' IsNil becomes True when Validate2013 accepts a row whose Boxes 1, 2 and 4 are all zero, and
    ''' NilVRN lists those rows' VRNs. _CheckNilImport turns them into a prompt whose answer lands
    ''' in CreateNIL, which ImportData reads.
    ''' </summary>
    Public IsNil As Boolean = False
    Public CreateNIL As Boolean
    Public NilVRN As String
#End Region
#Region "    Properties"
    Protected Overrides ReadOnly Property SectionName As String
        Get
            Return "VATRet"
        End Get
    End Property
    Protected Overrides ReadOnly Property SrchTxt As String
        Get
            Return VATRet_SrchTxt
        End Get
    End Property
#End Region
#Region "    Whether Errored"
    ''' <summary>
    ''' Becomes True as soon as any entry differs from "SUCCESS". When Status is unset there is
    ''' nothing to check, and the result is False.
    ''' </summary>
    Public ReadOnly Property Errored As Boolean
        Get
            Dim i As Integer
            Dim res As Boolean = False
            If Status IsNot Nothing Then
                For i = 0 To UBound(Status)
                    If Status(i) <> "SUCCESS" Then
                        res = True
                        Exit For
                    End If
                Next
            End If
            Return res
        End Get
    End Property
#End Region
#Region "   Returned Data"
    ''' <summary>
    ''' Builds one result per valid row, in row order, skipping invalid rows, and returns Nothing
    ''' when no row is valid. RF holds response file paths and F holds submitted file names, both
    ''' indexed by XMLFileID. Either array may be Nothing.
    ''' </summary>
    Public Function GetResDataArr(RF() As String, F() As String) As LandaVio.ResData()
        Dim res() As LandaVio.ResData = Nothing
        Dim i As Integer = 0

        For n As Integer = 0 To RC - 1
            If Rows(n).IsValid Then
                ReDim Preserve res(i)
                Dim fID As Long = Rows(n).XMLFileID
                Dim RF1 As String = ""
                If RF IsNot Nothing Then RF1 = RF(fID)
                Dim Ret_File As String = ""
                ' Joins the VAT folder and the file name, adding a backslash only when the folder
                ' lacks one, so a folder that ends in a backslash is not doubled.
                If F IsNot Nothing Then
                    Ret_File = Properties.Folder("VAT")
                    Ret_File &= IIf(Right(Ret_File, 1) <> "\", "\", "") & F(fID)
                End If
                ' An existing response file means the return went through. In that case its parsed
                ' data, the row's database ID and GetIRMark's value for the submitted file are
                ' kept. Otherwise a blank result marked not submitted is made. With RF Nothing,
                ' RF1 stays empty and every row takes the second branch.
                If My.Computer.FileSystem.FileExists(RF1) Then
                    res(i) = miscData.GetResData(RF1, True)
                    res(i).ID = Rows(n).DatabaseID
                    res(i).Submitted = True
                    res(i).RecFile = RF1
                    res(i).SubRef = miscData.GetIRMark(Ret_File)
                Else
                    res(i) = New LandaVio.ResData
                    res(i).ID = Rows(n).DatabaseID
                    res(i).Submitted = False
                End If
                ' Status, error text and correlation ID are copied in both branches, so these
                ' arrays must be filled even for rows that were never submitted.
                res(i).SubStat = Status(fID)
                res(i).ErrMsg = ErrorString(fID)
                res(i).CorrID = Ret_CorrID(fID)
                i += 1
            End If
        Next
        Return res

    End Function
    ''' <summary>
    ''' Opens a new workbook in a hidden Excel, using the spreadsheet SN as its template. It writes
    ''' the parsed response fields into each row's original sheet row and saves the result beside SN
    ''' under a timestamped name. It then shows Excel to the user and leaves it open.
    ''' </summary>
    Public Sub GenerateResSS(RF() As String, SN As String)

        Dim oXL As New Excel.Application
        oXL.Visible = False

        Dim oBk As Excel.Workbook = oXL.Workbooks.Add(SN)
        Dim oSht As Excel.Worksheet = oBk.Worksheets.Item(Sheet)

        ' Rows whose entry in RF names no existing file are left untouched. RF must not be Nothing
        ' and must have an entry for every XMLFileID.
        For i As Integer = 0 To RC - 1
            Dim FN As String = RF(Rows(i).XMLFileID)
            Dim RI As Integer = Rows(i).SpreadSheetRowID
            If My.Computer.FileSystem.FileExists(FN) Then
                Dim RD As LandaVio.ResData = miscData.GetResData(FN, True)
                Call SetCellData(oSht, RI, "OutputPaymentDueDate", RD.PaymentDueDate)
                Call SetCellData(oSht, RI, "OutputVATDeclarationReference", RD.VATDeclarationReference)
                Call SetCellData(oSht, RI, "OutputReceiptTimestamp", RD.ReceiptTimestamp)
                Call SetCellData(oSht, RI, "OutputPaymentNotificationNarrative", RD.PaymentNotificationNarrative)
                ' Money values pass through FormatCurrency so they land as grouped text with two
                ' decimals rather than as raw decimals.
                Call SetCellData(oSht, RI, "OutputNetVATDue", FormatCurrency(RD.NetVAT))
                Call SetCellData(oSht, RI, "OutputNilPaymentIndicator", RD.NilPaymentIndicator)
                Call SetCellData(oSht, RI, "OutputRepaymentIndicator", RD.RepaymentIndicator)
                Call SetCellData(oSht, RI, "OutputDirectDebitCollectionDate", RD.DirectDebitCollectionDate)
                Call SetCellData(oSht, RI, "OutputDirectDebitInstructionStatus", RD.PaymentRequestDirectDebitInstructionStatus)
                Call SetCellData(oSht, RI, "OutputAASBalancingPaymentDue", FormatCurrency(RD.AASBalancingPayment))
                Call SetCellData(oSht, RI, "OutputInformationNotificationNarrative", RD.InformationNotificationNarrative)
            End If
        Next

        ' Columns and rows are autofitted after writing so the long narrative texts stay readable.
        oSht.UsedRange.EntireColumn.AutoFit()
        oSht.UsedRange.EntireRow.AutoFit()

        Dim FN2 As String = ""

        ' The prefix goes in front of the file-name part only, keeping the folder. For example,
        ' "folder\returns.xlsx" becomes "folder\Response - <yyyyMMddHHmmss> - returns.xlsx". When
        ' SN has no backslash, the whole name is prefixed.
        Dim NFP As Integer = InStrRev(SN, "\")
        If NFP > 0 Then
            FN2 = Mid(SN, 1, NFP) & "Response - " & Format(Now, "yyyyMMddHHmmss") & " - " & Mid(SN, NFP + 1)
        Else
            FN2 = "Response - " & Format(Now, "yyyyMMddHHmmss") & " - " & SN
        End If

        oBk.SaveAs(FN2)
        ' Excel is made visible instead of quit, which hands the saved workbook to the user.
        oXL.Visible = True

    End Sub
    ''' <summary>
    ''' Writes v into row r, at the sheet column mapped to field N. KeyCol2 maps the uppercased
    ''' field name to a DCols index, and that format's SrcCol points into SCols for the sheet
    ''' column. A negative SrcCol or a column ID of zero means the field was not mapped, and nothing
    ''' is written. A name missing from KeyCol2 makes Collection.Item throw.
    ''' </summary>
    Private Sub SetCellData(SS As Excel.Worksheet, r As Integer, N As String, v As String)

        Dim C As String = ""
        Dim ci As Long = KeyCol2.Item(UCase(N))
        Dim F As Frmts = DCols(ci)
        If F.SrcCol >= 0 Then
            Dim CID As Integer = SCols(F.SrcCol).ColId
            If CID > 0 Then
                SS.Cells.Item(r, CID) = v
            End If
        End If

    End Sub
    ''' <summary>
    ''' Produces grouped thousands and two decimals. For example, 1234.5 becomes "1,234.50", with
    ''' the comma and point being the current culture's separators.
    ''' </summary>
    Private Function FormatCurrency(N As Decimal) As String

        Return Format(N, "#,##0.00")

    End Function
#End Region
    ''' <summary>
    ''' Rebuilds the field catalogue from scratch: DC, Keys and KeyCol2 are reset, then each field
    ''' is registered with the header texts that may name it. The date fields and the nine box
    ''' amounts use their own registration helpers. Each box also accepts its bare number as a
    ''' header, so a header of "5" maps to net VAT.
    ''' </summary>
    Protected Overrides Sub LoadFormats2013()

        DC = 0
        Keys = New Collection
        KeyCol2 = New Collection

        AddFrmt(DCols, DC, Keys, "VATRegNo", {"VAT Registration", "VAT Reg", "Vat Reg No", "VAT Registration No", "VRN"})
        AddDFrmt(DCols, DC, Keys, "PeriodStart", {"VAT Period Start Date", "Start Date", "Period Start Date", "Period Start"})
        AddDFrmt(DCols, DC, Keys, "PeriodEnd", {"VAT Period End Date", "End Date", "Period End Date", "Period End"})
        AddDFrmt(DCols, DC, Keys, "ReturnDue", {"VAT Return Date", "Return Date", "VAT Return Due Date", "Return Due", "Return Due Date"})

        AddCFrmt(DCols, DC, Keys, "VATDueOnOutputs", {"VAT due in the period on sales and other outputs", "Box 1", "VAT Due On Outputs", "VAT due on sales", "1"})
        AddCFrmt(DCols, DC, Keys, "VATDueOnECAcquisitions", {"VAT due in the period on acquisitions from other member states of the EC", "Box 2", "VAT Due On EC Acquisitions", "VAT due on acquisitions", "2"})
        AddCFrmt(DCols, DC, Keys, "TotalVATDue", {"Total VAT due", "Box 3", "Total VAT", "Total VAT Due", "3"})
        AddCFrmt(DCols, DC, Keys, "VATReclaimedOnAllInputs", {"VAT reclaimed in the period on purchases and other inputs (including acquisitions from the EC)", "Box 4", "VAT Reclaimed On Inputs", "VAT reclaimed on purchases", "VAT reclaimed on All Inputs", "4"})
        AddCFrmt(DCols, DC, Keys, "NetVATPaidOrReceived", {"Net VAT to be paid to HMRC or reclaimed", "Box 5", "Net VAT", "Net VAT Paid or Received", "5"})
        AddCFrmt(DCols, DC, Keys, "TotalValueOfAllOutputs", {"Total value of sales and all other outputs excluding any VAT", "Box 6", "Net Sales And Outputs", "Total value of sales", "Total value of All Outputs", "6"})
        AddCFrmt(DCols, DC, Keys, "TotalValueOfAllInputs", {"Total value of purchases and all other inputs excluding any VAT", "Box 7", "Net Purchases And Inputs", "Total value of purchases", "Total value of All Inputs", "7"})
        AddCFrmt(DCols, DC, Keys, "TotalValueOfECSupplies", {"Total value of all supplies of goods and related costs, excluding any VAT, to other EC member states", "Box 8", "Net EC Supplies", "Total value of supplies", "Total value of EC supplies", "8"})
        AddCFrmt(DCols, DC, Keys, "TotalValueOfECAcquisitions", {"Total value of all acquisitions of goods and related costs, excluding any VAT, from other EC member states", "Box 9", "Net EC Acquisitions", "Total value of acquisitions", "Total value of EC acquisitions", "9"})

    End Sub
    ''' <summary>
    ''' Validates saved returns picked from a list, rather than a file, by loading them from the
    ''' database. Exceptions are shown first. Only when there are none are missing sender details
    ''' reported, and only when both checks are clear are the rows kept. Unlike the file paths, this
    ''' path raises no nil-return prompt.
    ''' </summary>
    Public Function ValidateDataFromListivew(vrIDs() As Long) As Boolean
        Dim Res As Boolean = False

        InitPB(True)
        Dim File As String = ""
        Dim Sheet As String = ""
        Dim Hdr As String = ""
        Dim NR As Long
        RC = 0
        Dim EC As Integer
        Dim Rows() As VATRow = Nothing
        Dim Excs() As Exceptions = Nothing
        Dim FlexFrmHdrs = New frmColHdrs
        Dim FlEx As New frmExc
        Application.DoEvents()

        IncPB()
        IncPB()

        GetDataFromDB(vrIDs, Rows, RC, Excs, EC, NR)

        IncPB()

        If EC > 0 Then
            FlEx.Text = "   VAT Return Exceptions"
            FlEx.lvExcs.Columns(0).Text = "Row"
            FlEx.lvExcs.Items.Clear()
            For n = 0 To EC - 1
                With FlEx.lvExcs.Items.Add(Excs(n).R)
                    .Text = Excs(n).R
                    .SubItems.Add(Excs(n).Msg)
                End With
            Next
            FlEx.ShowDialog()
        ElseIf HasErrors Then
            MsgBox(ErrMsg.ToString, MsgBoxStyle.Exclamation, "   Missing Values")
        Else
            Me.Rows = Rows
            Res = True
        End If

        ' Clears the mapping collection. LoadFormats2013 and _GetTextFields each create a fresh
        ' one before the next load.
        Me.Keys = Nothing

        ValidateDataFromListivew = Res
    End Function
#Region "   CSV Validation"
    ''' <summary>
    ''' Validates a delimited file. The whole file is first parsed into a jagged array so header
    ''' detection can scan it. Then each record, or each column when data runs across columns,
    ''' becomes a VATRow. Any exception closes the parser, is shown to the user, and makes the
    ''' result False.
    ''' </summary>
    Public Function CSV_ValidateData2013(File As String) As Boolean

        Dim Res As Boolean = False

        InitPB(True)
        Dim RV As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Dim Excs() As Exceptions = Nothing
        Dim EC As Integer
        Try
            Dim NR As Long = 0
            Dim NoOfCol As Long = 0
            ' ReadAllLines sizes Data with one slot per physical line. The parser yields at most
            ' that many records, so l cannot overrun the array, and any unused trailing slots stay
            ' Nothing.
            Dim Lines() As String = IO.File.ReadAllLines(File)
            Dim Data(Lines.Length - 1)() As String

            RV = New Microsoft.VisualBasic.FileIO.TextFieldParser(File)
            RV.TextFieldType = FileIO.FieldType.Delimited
            RV.SetDelimiters({CSVDelimter})

            Dim l As Long = 0
            Dim NFN As Long
            While Not RV.EndOfData
                Data(l) = RV.ReadFields
                ' A Nothing record is replaced with a single empty field, so later code can index
                ' every record below NR.
                If Data(l) Is Nothing Then Data(l) = {""}
                NFN = Data(l).Length
                ' NoOfCol ends as the field count of the widest record, which is the bound used
                ' when data runs across columns.
                If NFN > NoOfCol Then NoOfCol = NFN
                l += 1
            End While

            NR = l

            RV.Close() : RV = Nothing

            ' The header comes from the parsed data. The mapping must both load and cover the
            ' required boxes before any data row is read.
            Dim SetHdr = LoadCSVColsHdr(Data, _IsDataInCols, NR, NoOfCol, "")

            IncPB()
            IncPB()

            If SetHdr AndAlso _ISValidMapping(False) Then
                Dim Rows() As VATRow = Nothing

                GetDataFromCSV(Data, Rows, RC, Excs, EC, NR, NoOfCol, _IsDataInCols)

                IncPB()

                If EC > 0 Then
                    Dim EFrm As New frmExc
                    EFrm.Text = "   VAT Return Exceptions"
                    EFrm.lvExcs.Items.Clear()
                    If _IsDataInCols Then
                        EFrm.lvExcs.Columns(0).Text = "Column"
                    Else
                        EFrm.lvExcs.Columns(0).Text = "Row"
                    End If

                    For l2 = 0 To EC - 1
                        With EFrm.lvExcs.Items.Add(Excs(l2).R)
                            .Text = Excs(l2).R
                            .SubItems.Add(Excs(l2).Msg)
                        End With
                    Next
                    EFrm.ShowDialog()
                ElseIf _CheckNilImport() Then
                    Me.Rows = Rows
                    Res = True
                End If

            End If
        Catch ex As Exception
            If RV IsNot Nothing Then RV.Close()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try

        CSV_ValidateData2013 = Res


    End Function
#End Region
#Region "   XL Based Import"
    ''' <summary>
    ''' Chooses a loader by file type first, so XML and CSV files are recognised whatever the layout
    ''' flags say. Then named cells, or a header below row 1, mean one return per sheet. Data in
    ''' columns goes to ValidateDataCols, and a sheet with one return per row is handled inline.
    ''' </summary>
    Public Function ValidateData2013(File As String) As Boolean

        Dim Res As Boolean = False
        If IsXML(File) Then
            Res = ValidateXML(File)
        ElseIf IsCSV(File) Then
            Res = CSV_ValidateData2013(File)
        ElseIf _UseCellName Or _IsHdrNotIn1st Then
            Res = ValidateSingleRet(File)
        ElseIf _IsDataInCols Then
            Res = ValidateDataCols(File)
        Else
            InitPB(True)
            Dim File2 As String = ""
            Dim Sheet As String = ""
            Dim Hdr As String = ""
            Dim NR As Long
            RC = 0
            Dim EC As Integer
            Dim Rows() As VATRow = Nothing
            Dim Excs() As Exceptions = Nothing
            Dim FlexFrmHdrs = New frmColHdrs
            Dim FlEx As New frmExc
            Application.DoEvents()

            ' _LoadSSColsHdr returns in Hdr the path of a delimited file holding the sheet's
            ' records, which GetData2013 then parses. NR is also filled by this call.
            Dim SetHdr = _LoadSSColsHdr(File, Hdr, NR, "", False, "", False)

            IncPB()
            IncPB()

            If SetHdr AndAlso _ISValidMapping(False) Then
                ' IsCSV(File) is False on this branch, so GetRow2013 gets the non-CSV reading of
                ' each field.
                GetData2013(Hdr, Rows, RC, Excs, EC, NR, IsCSV(File))

                IncPB()

                If EC > 0 Then
                    FlEx.Text = "   VAT Return Exceptions"
                    FlEx.lvExcs.Items.Clear()
                    FlEx.lvExcs.Columns(0).Text = "Row"
                    For n = 0 To EC - 1
                        With FlEx.lvExcs.Items.Add(Excs(n).R)
                            .Text = Excs(n).R
                            .SubItems.Add(Excs(n).Msg)
                        End With
                    Next
                    FlEx.ShowDialog()
                ElseIf _CheckNilImport() Then
                    Me.Rows = Rows
                    Res = True
                End If
            End If

            Me.Keys = Nothing

            ' The file named by Hdr is deleted after parsing, unless IsCSV recognises it as a CSV,
            ' in which case it stays.
            If Not IsCSV(Hdr) AndAlso My.Computer.FileSystem.FileExists(Hdr) Then My.Computer.FileSystem.DeleteFile(Hdr)

        End If

        ValidateData2013 = Res

    End Function
    ''' <summary>
    ''' Validates a sheet where each return occupies a column. The workbook is opened read-only, the
    ''' row headers give NR and NC, and each column becomes one VATRow. Excel is closed without
    ''' saving on both success and failure. Errors are rethrown to the caller rather than shown.
    ''' </summary>
    Public Function ValidateDataCols(File As String) As Boolean

        Dim Res As Boolean = False
        InitPB(True)
        Dim oXL As Excel.Application
        Dim oBk As Excel.Workbook
        Dim oSht As Excel.Worksheet
        Dim File2 As String = ""
        Dim Sht As String = ""
        Dim Hdr As String = ""
        Dim NR As Long
        Dim NC As Long = 0
        RC = 0
        Dim EC As Integer
        Dim Rows() As VATRow = Nothing
        Dim Excs() As Exceptions = Nothing
        Dim FlexFrmHdrs = New frmColHdrs
        Dim FlEx As New frmExc
        Application.DoEvents()

        oBk = Nothing
        oXL = Nothing
        oSht = Nothing

        Try

            oXL = New Excel.Application
            oBk = oXL.Workbooks.Open(File, ReadOnly:=True)
            oSht = oBk.Worksheets.Item(Sheet)

            Dim SetHdr = _LoadSSRowHdr(oSht, NR, NC)

            IncPB()
            IncPB()

            If SetHdr AndAlso _ISValidMapping(False) Then

                ' NR bounds the columns that are walked and NC the number of cells read from each,
                ' matching the parameter order of GetDataFromCols.
                GetDataFromCols(oSht, Rows, RC, Excs, EC, NR, NC, IsCSV(File))

                IncPB()

                If EC > 0 Then
                    FlEx.Text = "   VAT Return Exceptions"
                    FlEx.lvExcs.Columns(0).Text = "Column"
                    FlEx.lvExcs.Items.Clear()
                    For n = 0 To EC - 1
                        With FlEx.lvExcs.Items.Add(Excs(n).R)
                            .Text = Excs(n).R
                            .SubItems.Add(Excs(n).Msg)
                        End With
                    Next
                    FlEx.ShowDialog()
                ElseIf _CheckNilImport() Then
                    Me.Rows = Rows
                    Res = True
                End If

            End If

            Me.Keys = Nothing

            oBk.Close(False)
            oBk = Nothing
            oXL.Quit()

        Catch ex As Exception
            If oSht IsNot Nothing Then oSht = Nothing
            If oBk IsNot Nothing Then oBk.Close(False) : oBk = Nothing
            If oXL IsNot Nothing Then oXL.Quit() : oXL = Nothing
            Throw ex
        End Try

        ValidateDataCols = Res

    End Function
    ''' <summary>
    ''' Registers the fields, without the bare box-number aliases that LoadFormats2013 adds. In
    ''' named-cell mode it also builds the source list from the workbook's defined names. Outside
    ''' named-cell mode it returns True right after registering and leaves cell lookup to GetText.
    ''' </summary>
    Protected Function _GetTextFields(WS As Excel.Worksheet) As Boolean

        _GetTextFields = True
        DC = 0
        Keys = New Collection
        KeyCol2 = New Collection

        AddFrmt(DCols, DC, Keys, "VATRegNo", {"VAT Registration", "VAT Reg", "Vat Reg No", "VAT Registration No", "VRN"})
        AddFrmt(DCols, DC, Keys, "PeriodStart", {"VAT Period Start Date", "Start Date", "Period Start Date", "Period Start"})
        AddFrmt(DCols, DC, Keys, "PeriodEnd", {"VAT Period End Date", "End Date", "Period End Date", "Period End"})
        AddFrmt(DCols, DC, Keys, "ReturnDue", {"VAT Return Date", "Return Date", "VAT Return Due Date", "Return Due", "Return Due Date"})

        AddFrmt(DCols, DC, Keys, "VATDueOnOutputs", {"VAT due in the period on sales and other outputs", "Box 1", "VAT Due On Outputs", "VAT due on sales"})
        AddFrmt(DCols, DC, Keys, "VATDueOnECAcquisitions", {"VAT due in the period on acquisitions from other member states of the EC", "Box 2", "VAT Due On EC Acquisitions", "VAT due on acquisitions"})
        AddFrmt(DCols, DC, Keys, "TotalVATDue", {"Total VAT due", "Box 3", "Total VAT", "Total VAT Due"})
        AddFrmt(DCols, DC, Keys, "VATReclaimedOnAllInputs", {"VAT reclaimed in the period on purchases and other inputs (including acquisitions from the EC)", "Box 4", "VAT Reclaimed On Inputs", "VAT reclaimed on purchases", "VAT reclaimed on All Inputs"})
        AddFrmt(DCols, DC, Keys, "NetVATPaidOrReceived", {"Net VAT to be paid to HMRC or reclaimed", "Box 5", "Net VAT", "Net VAT Paid or Received"})
        AddFrmt(DCols, DC, Keys, "TotalValueOfAllOutputs", {"Total value of sales and all other outputs excluding any VAT", "Box 6", "Net Sales And Outputs", "Total value of sales", "Total value of All Outputs"})
        AddFrmt(DCols, DC, Keys, "TotalValueOfAllInputs", {"Total value of purchases and all other inputs excluding any VAT", "Box 7", "Net Purchases And Inputs", "Total value of purchases", "Total value of All Inputs"})
        AddFrmt(DCols, DC, Keys, "TotalValueOfECSupplies", {"Total value of all supplies of goods and related costs, excluding any VAT, to other EC member states", "Box 8", "Net EC Supplies", "Total value of supplies", "Total value of EC supplies"})
        AddFrmt(DCols, DC, Keys, "TotalValueOfECAcquisitions", {"Total value of all acquisitions of goods and related costs, excluding any VAT, from other EC member states", "Box 9", "Net EC Acquisitions", "Total value of acquisitions", "Total value of EC acquisitions"})

        If _UseCellName Then
            LoadDefMapping()

            Dim NoRec As Integer = 0
            ' A name belongs to this sheet when its RefersTo starts with =Sheet! or ='Sheet'!.
            ' Excel quotes sheet names that contain spaces or punctuation, so both forms are
            ' checked.
            Dim PMN As String = "=" & WS.Name & "!"
            Dim PMN2 As String = "='" & WS.Name & "'!"
            Dim M As Integer = 0
            For Each N As Excel.Name In WS.Parent.Names

                Dim R As String = N.RefersTo
                If R <> "" Then
                    If R.StartsWith(PMN) OrElse R.StartsWith(PMN2) Then
                        NoRec += 1
                        ' M numbers the accepted names from 0, in enumeration order, giving each
                        ' name a source-column index.
                        AddSSCol(N.Name, M, True)
                        M += 1
                    End If
                End If
            Next
            ' If no names match, the import stops. An imperfect match opens the mapping dialog,
            ' and the dialog's OK result decides. A perfect match skips the dialog.
            If NoRec = 0 Then
                MsgBox("No named cells found", MsgBoxStyle.Exclamation, "   Import Data")
                _GetTextFields = False
            ElseIf Not PerfectMatch() Then
                Dim F2 = New frmColHdrs
                F2.SubTyp = "TxtFlds"
                F2.SetLabel(TitleField, HeaderField)
                PopLists(F2, "TxtFlds")
                F2.Ref = Me
                F2.ShowDialog()
                _GetTextFields = F2.IsOK
            End If

            ' Passing True makes the missing-mapping message say "cells" rather than rows or
            ' columns.
            If _GetTextFields AndAlso Not _ISValidMapping(True) Then _GetTextFields = False

        End If

    End Function
    ''' <summary>
    ''' Reads exactly one return from the configured sheet, using named cells or captioned cells
    ''' found by GetText. Missing required values stop the run before validation. Otherwise the row
    ''' is validated as sheet row 1 and the usual exception or nil-return handling follows. Excel is
    ''' closed in every case, and errors are rethrown.
    ''' </summary>
    Protected Function ValidateSingleRet(File As String) As Boolean

        Dim Res As Boolean = False
        Dim Excs() As Exceptions = Nothing
        Dim EC As Integer

        Dim oXL As Excel.Application = Nothing
        Dim oBk As Excel.Workbook = Nothing
        Dim oSht As Excel.Worksheet = Nothing
        Dim oRg As Excel.Range = Nothing

        Try
            oXL = New Excel.Application
            oBk = oXL.Workbooks.Open(File, ReadOnly:=True)
            oSht = oBk.Worksheets.Item(Sheet)

            IncPBMax(1)
            SC = 0

            If _GetTextFields(oSht) Then
                Dim imp As Boolean = True
                Dim Rows() As VATRow = Nothing
                ' This local RC shadows the inherited count, so it is copied to Me.RC explicitly
                ' on success.
                Dim RC As Integer = 0
                Dim V As VATRow = GetRow2013(oSht, imp)

                If imp Then
                    ' IsNil must be reset here because Validate2013 only ever sets it and never
                    ' clears it.
                    IsNil = False
                    V.SpreadSheetRowID = 1
                    V.XMLFileID = -1
                    If Validate2013(V, 1, Excs, EC) Then
                        ReDim Preserve Rows(RC)
                        Rows(RC) = V
                        RC += 1
                    End If
                    Dim EFrm As New frmExc

                    If EC > 0 Then
                        EFrm.Text = "   VAT Return Exceptions"
                        If _IsDataInCols Then
                            EFrm.lvExcs.Columns(0).Text = "Column"
                        Else
                            EFrm.lvExcs.Columns(0).Text = "Row"
                        End If
                        EFrm.lvExcs.Items.Clear()
                        For l2 = 0 To EC - 1
                            With EFrm.lvExcs.Items.Add(Excs(l2).R)
                                .Text = Excs(l2).R
                                .SubItems.Add(Excs(l2).Msg)
                            End With
                        Next
                        EFrm.ShowDialog()
                    ElseIf _CheckNilImport() Then
                        Me.RC = RC
                        Me.Rows = Rows
                        Res = True
                    End If
                End If

            End If

            oSht = Nothing
            oBk.Close(False)
            oBk = Nothing
            oXL.Quit()

        Catch ex As Exception
            If oSht IsNot Nothing Then oSht = Nothing
            If oBk IsNot Nothing Then oBk.Close(False) : oBk = Nothing
            If oXL IsNot Nothing Then oXL.Quit() : oXL = Nothing
            Throw ex
        End Try

        Return Res

    End Function
    ''' <summary>
    ''' Validates a single submission XML file. GetXML2013 yields at most one row, and the same
    ''' exception dialog and nil prompt follow.
    ''' </summary>
    Protected Function ValidateXML(File As String) As Boolean

        Dim Res As Boolean = False
        InitPB(True)
        Dim File2 As String = ""
        Dim Sheet As String = ""
        Dim NR As Long
        RC = 0
        Dim EC As Integer
        Dim Rows() As VATRow = Nothing
        Dim Excs() As Exceptions = Nothing
        Dim FlEx As New frmExc
        Application.DoEvents()

        IncPB()
        IncPB()

        GetXML2013(File, Rows, RC, Excs, EC, NR)

        IncPB()

        If EC > 0 Then
            FlEx.Text = "   VAT Return Exceptions"
            FlEx.lvExcs.Columns(0).Text = "Row"
            FlEx.lvExcs.Items.Clear()
            For n = 0 To EC - 1
                With FlEx.lvExcs.Items.Add(Excs(n).R)
                    .Text = Excs(n).R
                    .SubItems.Add(Excs(n).Msg)
                End With
            Next
            FlEx.ShowDialog()
        ElseIf _CheckNilImport() Then
            Me.Rows = Rows
            Res = True
        End If

        Me.Keys = Nothing

        ValidateXML = Res

    End Function
    ''' <summary>
    ''' Re-validates rows already in memory, writing each row's result and messages back into RS and
    ''' counting the valid rows in NoVal. Each row's DatabaseID, read as a number (0 if it is not
    ''' numeric), serves as the row number in exception messages. Rows and RC are replaced however
    ''' the method ends; only the return value tells whether errors occurred.
    ''' </summary>
    Public Function ValidateData2013(ByRef RS() As VATRow, ByRef NoVal As Long) As Boolean

        ValidateData2013 = False
        Dim Excs() As Exceptions = Nothing
        Dim EC As Integer
        Dim ExcFrm As New frmExc
        Application.DoEvents()

        NoVal = 0
        IsNil = False

        If RS Is Nothing Then
            'Do nothing
        Else
            For n = 0 To UBound(RS)
                RS(n).Msgs = ""
                ' IsDB is False, so each VRN is looked up and checked against existing returns
                ' again. RS(n) is an array element, so Validate2013's ByRef changes to vrID and
                ' IsNilReturn land in RS itself.
                RS(n).IsValid = Validate2013(RS(n), CInt(Val(RS(n).DatabaseID)), Excs, EC, , RS(n).Msgs, False)
                If RS(n).IsValid Then NoVal += 1
            Next
        End If


        If EC > 0 Then

            ExcFrm.Text = "   VAT Return Exceptions"
            ExcFrm.lvExcs.Columns(0).Text = "Row"

            ExcFrm.lvExcs.Items.Clear()
            For n = 0 To EC - 1
                With ExcFrm.lvExcs.Items.Add(Excs(n).R)
                    .Text = Excs(n).R
                    .SubItems.Add(Excs(n).Msg)
                End With
            Next
            ExcFrm.ShowDialog()

            Me.Rows = RS
            If RS IsNot Nothing Then
                RC = UBound(RS) + 1
            Else
                RC = 0
            End If

        ElseIf Not _CheckNilImport() Then
            Me.Rows = RS
            If RS IsNot Nothing Then
                RC = UBound(RS) + 1
            Else
                RC = 0
            End If
        Else
            Me.Rows = RS
            If RS IsNot Nothing Then
                RC = UBound(RS) + 1
            Else
                RC = 0
            End If

            ValidateData2013 = True
        End If

    End Function
    ''' <summary>
    ''' Walks columns 2 to NR, skipping column 1, and builds one VATRow for each column that
    ''' ValidRow accepts. The column number becomes both SpreadSheetRowID and the exception ID.
    ''' Every column advances the progress bar, whether or not it holds data.
    ''' </summary>
    Private Sub GetDataFromCols(WS As Excel.Worksheet, ByRef R() As VATRow, ByRef RC As Integer, ByRef E() As Exceptions, ByRef EC As Integer, NR As Long, NoOfRows As Long, IsCSV As Boolean)

        Try

            RC = 0
            EC = 0
            Dim V As VATRow
            Dim Ri As Integer

            Dim NL As Integer = NR
            IsNil = False

            Lbl.Text = "Validation: VAT Return"
            Lbl.Refresh()

            For l = 2 To NL
                Lbl.Refresh()
                Dim Fld() As String = GetCols(WS, l, NoOfRows)
                If ValidRow(Fld) Then

                    Lbl.Text = "Validation: VAT Return: Record - " & CStr(RC + 1)
                    Lbl.Refresh()

                    V = GetRow2013(Fld, IsCSV)

                    V.SpreadSheetRowID = l
                    V.XMLFileID = -1

                    If Validate2013(V, l, E, EC) Then
                        ReDim Preserve R(RC)
                        R(RC) = V
                        RC += 1
                    End If
                End If
                IncPB()
            Next
            ' An input with no accepted rows and no errors still gets an exception, so callers
            ' never report success with nothing to import.
            If EC = 0 And RC = 0 Then
                AddExc(E, EC, 0, "No Records To Be Submitted", "")
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Returns the displayed text of rows 1 to NR in column c, zero-based: with NR at 3, res(0) to
    ''' res(2) hold rows 1 to 3. Cell.Text gives the formatted text, so numbers arrive exactly as
    ''' the sheet shows them.
    ''' </summary>
    Private Function GetCols(ws As Excel.Worksheet, c As Integer, NR As Long) As String()

        Dim res(NR - 1) As String
        For i = 1 To NR
            res(i - 1) = ws.Cells(i, c).text
        Next
        Return res

    End Function
    ''' <summary>
    ''' Turns the parsed CSV grid into VATRows. Index 0 is the header record, or the header column
    ''' when IsDataInCol is set, so the loop runs from 1 to NL minus 1, where NL is the record or
    ''' column count. GetRowCSV slices out the fields of one return.
    ''' </summary>
    Private Sub GetDataFromCSV(D()() As String, ByRef R() As VATRow, ByRef RC As Integer, ByRef E() As Exceptions, ByRef EC As Integer, NoR As Long, NoC As Long, IsDataInCol As Boolean)

        Try
            RC = 0
            EC = 0
            Dim V As VATRow
            Dim NL As Long
            If IsDataInCol Then
                NL = NoC
            Else
                NL = NoR
            End If
            IsNil = False

            Lbl.Text = "Validation: VAT Return"
            Lbl.Refresh()

            For l As Integer = 1 To NL - 1
                Dim iRec As Integer
                Lbl.Refresh()
                Dim Fld() As String = GetRowCSV(D, l, IsDataInCol)
                If ValidRow(Fld) Then

                    Lbl.Text = "Validation: VAT Return: Record - " & CStr(RC + 1)
                    Lbl.Refresh()

                    V = GetRow2013(Fld, True)
                    V.SpreadSheetRowID = l
                    V.XMLFileID = -1
                    ' Exceptions use a 1-based number that matches the file's line or column, so
                    ' the second record (l = 1) is reported as 2. SpreadSheetRowID keeps the
                    ' zero-based l.
                    iRec = l + 1

                    If Validate2013(V, iRec, E, EC, , "") Then
                        ReDim Preserve R(RC)
                        R(RC) = V
                        RC += 1
                    End If

                End If

                IncPB()
            Next
            If EC = 0 And RC = 0 Then
                AddExc(E, EC, 0, "No Records To Be Submitted", "")
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Parses the delimited file N, one return per record. The first record is the header; it is
    ''' read and dropped. Each record's line number in the file becomes its row ID. The parser is
    ''' closed on both success and error, and errors are rethrown.
    ''' </summary>
    Private Sub GetData2013(ByRef N As String, ByRef R() As VATRow, ByRef RC As Integer, ByRef E() As Exceptions, ByRef EC As Integer, NR As Long, IsCSV As Boolean)

        Dim SysFile As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing
        Try
            RC = 0
            EC = 0

            SysFile = New Microsoft.VisualBasic.FileIO.TextFieldParser(N)

            Dim V As VATRow

            Dim NL As Integer = NR
            IsNil = False

            SysFile.TextFieldType = FileIO.FieldType.Delimited
            SysFile.SetDelimiters({CSVDelimter})
            Dim CurrentRecord() As String
            If Not SysFile.EndOfData Then
                CurrentRecord = SysFile.ReadFields
            End If

            Lbl.Text = "Validation: VAT Return"
            Lbl.Refresh()

            While Not SysFile.EndOfData
                Dim ln As Integer
                Lbl.Refresh()

                ' LineNumber is read before ReadFields, so it gives the 1-based line where the
                ' record about to be read begins.
                ln = SysFile.LineNumber
                CurrentRecord = SysFile.ReadFields

                If ValidRow(CurrentRecord) Then

                    Lbl.Text = "Validation: VAT Return: Record - " & CStr(RC + 1)
                    Lbl.Refresh()

                    V = GetRow2013(CurrentRecord, IsCSV)
                    V.SpreadSheetRowID = ln
                    V.XMLFileID = -1

                    If Validate2013(V, ln, E, EC) Then
                        ReDim Preserve R(RC)
                        R(RC) = V
                        RC += 1
                    End If
                End If

                IncPB()
            End While

            If EC = 0 And RC = 0 Then
                AddExc(E, EC, 0, "No Records To Be Submitted", "")
            End If

            SysFile.Close()

        Catch ex As Exception
            If SysFile IsNot Nothing Then
                SysFile.Close()
                SysFile = Nothing
            End If
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Loads each requested saved return and validates it in database mode, which skips the VRN
    ''' lookup and the duplicate-period check. Sender credentials are checked once per sender key. A
    ''' missing type, ID or password adds a paragraph to ErrMsg and sets HasErrors, separately from
    ''' the exception list.
    ''' </summary>
    Private Sub GetDataFromDB(vrIDS() As Long, ByRef R() As VATRow, ByRef RC As Integer, ByRef E() As Exceptions, ByRef EC As Integer, NR As Long)

        Try
            RC = 0
            EC = 0
            Dim V As VATRow

            Dim NL As Integer = NR
            IDSForSubmit = Nothing

            Dim CheckSenders As New Dictionary(Of String, String)
            IsNil = False

            Lbl.Text = "Validation: VAT Return"
            Lbl.Refresh()

            If vrIDS IsNot Nothing Then
                For Each vrID As Long In vrIDS
                    Dim iRec As Integer
                    Lbl.Refresh()
                    Lbl.Text = "Validation: VAT Return: Record - " & CStr(RC + 1)
                    Lbl.Refresh()
                    V = GetRowDB(vrID)
                    ' CheckSenders remembers the sender keys already checked, so several returns
                    ' under one sender produce a single message rather than one per return.
                    If Not CheckSenders.ContainsKey(V.Rec_SndrID) Then
                        CheckSenders.Add(V.Rec_SndrID, V.Rec_SndrID)
                        Dim MissFlds As String = ""
                        If V.senderTyp = "" Then AddToMsg(MissFlds, "Sender Type")
                        ' A stored value that is not empty still counts as missing when StringDec
                        ' returns empty for it.
                        If V.sndrID = "" OrElse My.Application.AdvSetting.StringDec(V.sndrID) = "" Then AddToMsg(MissFlds, "Sender ID")
                        If V.senderPwd = "" OrElse My.Application.AdvSetting.StringDec(V.senderPwd) = "" Then AddToMsg(MissFlds, "Sender Password")
                        If MissFlds <> "" Then
                            If MissFlds <> "" Then
                                If HasErrors Then ErrMsg.AppendLine()
                                HasErrors = True
                                ' The format slots are {0} for a line break, {1} for the VRN and
                                ' {2} for the missing fields. For example, VRN 123456789 gives
                                ' "VAT Registration 123456789 does not have the following fields
                                ' entered:", with the list on the next line.
                                ErrMsg.AppendFormat("VAT Registration {1} does not have the following fields entered:{0}{2}", vbCrLf, V.VRN, MissFlds)
                            End If
                        End If
                    End If

                    V.SpreadSheetRowID = iRec
                    V.XMLFileID = -1
                    If Validate2013(V, iRec, E, EC, , "", True) Then
                        ReDim Preserve R(RC)
                        R(RC) = V
                        ' IDSForSubmit grows in step with R, and each entry holds the index the
                        ' row received in R.
                        ReDim Preserve IDSForSubmit(RC)
                        IDSForSubmit(RC) = RC
                        RC += 1
                    End If

                    IncPB()
                Next
            End If

            If EC = 0 And RC = 0 Then
                AddExc(E, EC, 0, "No Records To Be Submitted", "")
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Reads one return from a submission XML file. The declaration element is located under the
    ''' message body using the envelope and VAT namespaces, and each header and box value is then
    ''' read by a path relative to it. A file without that element yields no row, which the
    ''' empty-input rule turns into an exception. The return due date is not read from the file.
    ''' </summary>
    Private Sub GetXML2013(ByRef N As String, ByRef R() As VATRow, ByRef RC As Integer, ByRef E() As Exceptions, ByRef EC As Integer, NR As Long)

        Try
            RC = 0
            EC = 0
            Dim V As VATRow
            IncPBMax(1)
            IsNil = False

            Lbl.Text = "Validation: VAT Return"
            Lbl.Refresh()

            Dim xdoc As New Xml.XmlDocument
            xdoc.Load(N)

            ' Both prefixes must be registered for the namespaced XPath below to match. The VAT
            ' namespace comes from Properties.VATNS.
            Dim nsmgr As New Xml.XmlNamespaceManager(xdoc.NameTable)
            nsmgr.AddNamespace("ns", "http://www.govtalk.gov.uk/CM/envelope")
            nsmgr.AddNamespace("vat", Properties.VATNS)

            Dim nodefrauth As Xml.XmlNode = xdoc.SelectSingleNode("ns:GovTalkMessage/ns:Body/vat:IRenvelope", nsmgr)

            If nodefrauth IsNot Nothing Then

                V = New VATRow
                Dim iRec As Integer
                Dim FLbl As String


                Lbl.Refresh()
                iRec = 1
                Lbl.Text = "Validation: VAT Return: Record - " & CStr(RC + 1)
                Lbl.Refresh()
                V.SpreadSheetRowID = iRec
                V.XMLFileID = -1
                FLbl = "vat:IRheader/vat:Keys/vat:Key[@Type='VATRegNo']"
                V.VRN = ProcessVRN(GetTextNMS(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf))

                FLbl = "vat:IRheader/vat:PeriodStart"
                V.PeriodStart = GetTextNMS(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf)
                FLbl = "vat:IRheader/vat:PeriodEnd"
                V.PeriodEnd = GetTextNMS(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf)
                FLbl = "vat:VATDeclarationRequest/vat:VATDueOnOutputs"
                V.VATDueOnOutputs = GetTextNMSOIfB(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf)

                FLbl = "vat:VATDeclarationRequest/vat:VATDueOnECAcquisitions"
                V.VATDueOnECAcquisitions = GetTextNMSOIfB(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf)

                FLbl = "vat:VATDeclarationRequest/vat:TotalVAT"
                V.TotalVAT = GetTextNMSOIfB(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf)

                FLbl = "vat:VATDeclarationRequest/vat:VATReclaimedOnInputs"
                V.VATReclaimedOnInputs = GetTextNMSOIfB(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf)

                FLbl = "vat:VATDeclarationRequest/vat:NetVAT"
                V.NetVAT = GetTextNMSOIfB(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf)
                FLbl = "vat:VATDeclarationRequest/vat:NetSalesAndOutputs"
                V.NetSalesAndOutputs = GetTextNMSOIfB(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf)

                FLbl = "vat:VATDeclarationRequest/vat:NetPurchasesAndInputs"
                V.NetPurchasesAndInputs = GetTextNMSOIfB(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf)
                FLbl = "vat:VATDeclarationRequest/vat:NetECSupplies"
                V.NetECSupplies = GetTextNMSOIfB(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf)
                FLbl = "vat:VATDeclarationRequest/vat:NetECAcquisitions"
                V.NetECAcquisitions = GetTextNMSOIfB(nodefrauth, FLbl, nsmgr, vbCrLf & vbCrLf)

                ' ValidNet runs before validation, so a negative Box 5 whose size equals the
                ' computed difference is made positive first.
                V.ValidNet()

                If Validate2013(V, iRec, E, EC) Then
                    ReDim Preserve R(RC)
                    R(RC) = V
                    RC += 1
                End If

                IncPB()
            End If
            If EC = 0 And RC = 0 Then
                AddExc(E, EC, 0, "No Records To Be Submitted", "")
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Builds a VATRow from one record's fields, looked up by field name through the column
    ''' mapping. Dates and the VRN are read first, and the VRN falls back to DefVRN when blank.
    ''' Boxes 3 and 5 are recomputed when CalcVRVals is on or the supplied text is not a currency
    ''' value. Boxes 6 to 9 then pass through AutoRoundDown.
    ''' </summary>
    Private Function GetRow2013(Flds() As String, IsCSV As Boolean) As VATRow

        GetRow2013 = New VATRow
        GetRow2013.vrID = 0

        GetRow2013.ReturnDueDate = GetCellDataDt(Flds, "ReturnDue", IsCSV)
        GetRow2013.PeriodStart = GetCellDataDt(Flds, "PeriodStart", IsCSV)
        GetRow2013.PeriodEnd = GetCellDataDt(Flds, "PeriodEnd", IsCSV)

        GetRow2013.VRN = ProcessVRN(GetCellData(Flds, "VATRegNo", False))
        If GetRow2013.VRN = "" Then GetRow2013.VRN = DefVRN

        GetRow2013.VATDueOnOutputs = StripOutSymbols(GetCellData(Flds, "VATDueOnOutputs", True))
        ' Box 2, like Boxes 8 and 9 below, is read through GetCellData0IfBlank, unlike the other
        ' boxes.
        GetRow2013.VATDueOnECAcquisitions = StripOutSymbols(GetCellData0IfBlank(Flds, "VATDueOnECAcquisitions"))
        GetRow2013.TotalVAT = StripOutSymbols(GetCellData(Flds, "TotalVATDue", True))
        GetRow2013.VATReclaimedOnInputs = StripOutSymbols(GetCellData(Flds, "VATReclaimedOnAllInputs", True))
        GetRow2013.NetVAT = StripOutSymbols(GetCellData(Flds, "NetVATPaidOrReceived", True))


        Dim NI As New Globalization.NumberFormatInfo
        NI.CurrencyDecimalSeparator = "."
        ' Box 3 is Box 1 plus Box 2; for example, 100.00 plus 20.00 gives "120.00".
        If CalcVRVals OrElse Not LandaVio.GlobalProcs.IsCurrencyString(GetRow2013.TotalVAT) Then GetRow2013.TotalVAT = (LandaVio.GlobalProcs.ToCurrency(GetRow2013.VATDueOnOutputs) + LandaVio.GlobalProcs.ToCurrency(GetRow2013.VATDueOnECAcquisitions)).ToString("0.00")

        ' Box 5 is the absolute difference between Box 3 and Box 4, so it is never negative here.
        ' For example, 120.00 and 150.00 give "30.00".
        If CalcVRVals OrElse Not LandaVio.GlobalProcs.IsCurrencyString(GetRow2013.NetVAT) Then GetRow2013.NetVAT = Math.Abs(LandaVio.GlobalProcs.ToCurrency(GetRow2013.TotalVAT) - LandaVio.GlobalProcs.ToCurrency(GetRow2013.VATReclaimedOnInputs)).ToString("0.00")

        ' This call matters only when Box 5 was taken as supplied and is negative.
        GetRow2013.ValidNet()

        GetRow2013.NetSalesAndOutputs = AutoRoundDown(StripOutSymbols(GetCellData(Flds, "TotalValueOfAllOutputs", True)))
        GetRow2013.NetPurchasesAndInputs = AutoRoundDown(StripOutSymbols(GetCellData(Flds, "TotalValueOfAllInputs", True)))
        GetRow2013.NetECSupplies = AutoRoundDown(StripOutSymbols(GetCellData0IfBlank(Flds, "TotalValueOfECSupplies")))
        GetRow2013.NetECAcquisitions = AutoRoundDown(StripOutSymbols(GetCellData0IfBlank(Flds, "TotalValueOfECAcquisitions")))

    End Function
    ''' <summary>
    ''' Builds a VATRow from a saved return. Amounts are formatted with frmtSAsDec, and Boxes 6 to 9
    ''' are always truncated to whole pounds first, whatever RoundVRVals says; for example, 1234.99
    ''' becomes 1234. The sender fields are copied for the credential check in GetDataFromDB.
    ''' </summary>
    Private Function GetRowDB(vrID As Long) As VATRow

        GetRowDB = New VATRow
        Dim VR As LandaVio.API_VATRetData = My.Application.DataCon.API_GetVATRetData(vrID)

        ' vatRetID keeps the saved return's own ID, while vrID is the registration ID stored in
        ' that return.
        GetRowDB.vatRetID = vrID
        GetRowDB.vrID = VR.vrID
        GetRowDB.ReturnDueDate = VR.returnDueDate
        GetRowDB.PeriodStart = VR.PeriodStartDate
        GetRowDB.PeriodEnd = VR.PeriodEndDate

        GetRowDB.VRN = ProcessVRN(VR.VRN)
        If GetRowDB.VRN = "" Then GetRowDB.VRN = DefVRN

        GetRowDB.VATDueOnOutputs = LandaVio.GlobalProcs.frmtSAsDec(VR.VATSales)
        GetRowDB.VATDueOnECAcquisitions = LandaVio.GlobalProcs.frmtSAsDec(VR.VATAquisitions)
        GetRowDB.TotalVAT = LandaVio.GlobalProcs.frmtSAsDec(VR.VATTotal)
        GetRowDB.VATReclaimedOnInputs = LandaVio.GlobalProcs.frmtSAsDec(VR.VATPurchases)
        GetRowDB.NetVAT = LandaVio.GlobalProcs.frmtSAsDec(VR.VATNet)

        GetRowDB.NetSalesAndOutputs = LandaVio.GlobalProcs.frmtSAsDec(ForceAutoRoundDown(VR.totalSales))
        GetRowDB.NetPurchasesAndInputs = LandaVio.GlobalProcs.frmtSAsDec(ForceAutoRoundDown(VR.totalPurchases))
        GetRowDB.NetECSupplies = LandaVio.GlobalProcs.frmtSAsDec(ForceAutoRoundDown(VR.totalSupplies))
        GetRowDB.NetECAcquisitions = LandaVio.GlobalProcs.frmtSAsDec(ForceAutoRoundDown(VR.totalAquisitions))


        ' Rec_SndrID comes from the return's sndrID and keys the once-per-sender check. sndrID,
        ' senderTyp and senderPwd are the values that check examines.
        GetRowDB.Rec_SndrID = VR.sndrID
        GetRowDB.senderTyp = VR.senderTyp
        GetRowDB.senderPwd = VR.senderPwd
        GetRowDB.sndrID = VR.senderID

    End Function
    ''' <summary>
    ''' Builds a VATRow from a single-return sheet. GetText finds each value by its mapped name, or
    ''' by a caption from the alias list, and applies a format string to dates and amounts. Outside
    ''' named-cell mode, required values that come back blank are listed in one message and IsSuc is
    ''' set False, so the caller skips validation. Boxes 3 and 5 are then recomputed as in the other
    ''' overload.
    ''' </summary>
    Private Function GetRow2013(WS As Excel.Worksheet, ByRef IsSuc As Boolean) As VATRow

        GetRow2013 = New VATRow
        IsSuc = True
        GetRow2013.vrID = 0


        ' Spaces are removed before ProcessVRN, so "123 456 789" is read as "123456789".
        GetRow2013.VRN = ProcessVRN(Replace(GetText(WS, "VATRegNo", {"VAT Registration", "VAT Reg", "Vat Reg No", "VAT Registration No", "VRN"}, _UseCellName, _IsDataInCols, False, False, ""), " ", ""))
        If GetRow2013.VRN = "" Then GetRow2013.VRN = DefVRN

        GetRow2013.PeriodStart = LandaVio.GlobalProcs.FormatXD(GetText(WS, "PeriodStart", {"VAT Period Start Date", "Start Date", "Period Start Date", "Period Start"}, _UseCellName, _IsDataInCols, False, False, "yyyy-MM-dd"))
        GetRow2013.PeriodEnd = LandaVio.GlobalProcs.FormatXD(GetText(WS, "PeriodEnd", {"VAT Period End Date", "End Date", "Period End Date", "Period End"}, _UseCellName, _IsDataInCols, False, False, "yyyy-MM-dd"))
        GetRow2013.ReturnDueDate = LandaVio.GlobalProcs.FormatXD(GetText(WS, "ReturnDue", {"VAT Return Date", "Return Date", "VAT Return Due Date", "Return Due Date", "Return Due"}, _UseCellName, _IsDataInCols, False, False, "yyyy-MM-dd"))

        GetRow2013.VATDueOnOutputs = StripOutSymbols(GetText(WS, "VATDueOnOutputs", {"VAT due in the period on sales and other outputs", "Box 1", "VAT Due On Outputs", "VAT due on sales"}, _UseCellName, _IsDataInCols, False, True, "0.00"))
        ' The sixth argument is True only for Boxes 2, 8 and 9, the same boxes the field-based
        ' overload reads through GetCellData0IfBlank.
        GetRow2013.VATDueOnECAcquisitions = StripOutSymbols(GetText(WS, "VATDueOnECAcquisitions", {"VAT due in the period on acquisitions from other member states of the EC", "Box 2", "VAT Due On EC Acquisitions", "VAT due on acquisitions"}, _UseCellName, _IsDataInCols, True, True, "0.00"))
        GetRow2013.TotalVAT = StripOutSymbols(GetText(WS, "TotalVATDue", {"Total VAT due", "Box 3", "Total VAT", "Total VAT Due"}, _UseCellName, _IsDataInCols, False, True, "0.00"))

        GetRow2013.VATReclaimedOnInputs = StripOutSymbols(GetText(WS, "VATReclaimedOnAllInputs", {"VAT reclaimed in the period on purchases and other inputs (including acquisitions from the EC)", "Box 4", "VAT Reclaimed On Inputs", "VAT reclaimed on purchases", "VAT reclaimed on All Inputs"}, _UseCellName, _IsDataInCols, False, True, "0.00"))
        GetRow2013.NetVAT = StripOutSymbols(GetText(WS, "NetVATPaidOrReceived", {"Net VAT to be paid to HMRC or reclaimed", "Box 5", "Net VAT", "Net VAT Paid or Received"}, _UseCellName, _IsDataInCols, False, True, "0.00"))

        GetRow2013.NetSalesAndOutputs = AutoRoundDown(StripOutSymbols(GetText(WS, "TotalValueOfAllOutputs", {"Total value of sales and all other outputs excluding any VAT", "Box 6", "Net Sales And Outputs", "Total value of sales", "Total value of All Outputs"}, _UseCellName, _IsDataInCols, False, True, "0.00")))
        GetRow2013.NetPurchasesAndInputs = AutoRoundDown(StripOutSymbols(GetText(WS, "TotalValueOfAllInputs", {"Total value of purchases and all other inputs excluding any VAT", "Box 7", "Net Purchases And Inputs", "Total value of purchases", "Total value of All Inputs"}, _UseCellName, _IsDataInCols, False, True, "0.00")))
        GetRow2013.NetECSupplies = AutoRoundDown(StripOutSymbols(GetText(WS, "TotalValueOfECSupplies", {"Total value of all supplies of goods and related costs, excluding any VAT, to other EC member states", "Box 8", "Net EC Supplies", "Total value of supplies", "Total value of EC supplies"}, _UseCellName, _IsDataInCols, True, True, "0.00")))
        GetRow2013.NetECAcquisitions = AutoRoundDown(StripOutSymbols(GetText(WS, "TotalValueOfECAcquisitions", {"Total value of all acquisitions of goods and related costs, excluding any VAT, from other EC member states", "Box 9", "Net EC Acquisitions", "Total value of acquisitions", "Total value of EC acquisitions"}, _UseCellName, _IsDataInCols, True, True, "0.00")))

        If Not _UseCellName Then
            Dim MissF As String = ""
            ' Boxes 2, 3, 5, 8 and 9 are not required here; Boxes 3 and 5 can be computed below.
            If GetRow2013.PeriodStart = "" Then MissF = MissF & IIf(MissF <> "", ", ", "") & "Period Start"
            If GetRow2013.PeriodEnd = "" Then MissF = MissF & IIf(MissF <> "", ", ", "") & "Period End"
            If GetRow2013.VATDueOnOutputs = "" Then MissF = MissF & IIf(MissF <> "", ", ", "") & "VAT due on Outputs"
            If GetRow2013.VATReclaimedOnInputs = "" Then MissF = MissF & IIf(MissF <> "", ", ", "") & "VAT reclaimed on All Inputs"
            If GetRow2013.NetSalesAndOutputs = "" Then MissF = MissF & IIf(MissF <> "", ", ", "") & "Total value of All Outputs"
            If GetRow2013.NetPurchasesAndInputs = "" Then MissF = MissF & IIf(MissF <> "", ", ", "") & "Total value of All Inputs"
            If MissF <> "" Then
                IsSuc = False
                MsgBox("The following values are missing: " & MissF, MsgBoxStyle.Exclamation, "Missing Data")
            End If
        End If

        Dim NI As New Globalization.NumberFormatInfo
        NI.CurrencyDecimalSeparator = "."
        If CalcVRVals OrElse Not LandaVio.GlobalProcs.IsCurrencyString(GetRow2013.TotalVAT) Then GetRow2013.TotalVAT = (LandaVio.GlobalProcs.ToCurrency(GetRow2013.VATDueOnOutputs) + LandaVio.GlobalProcs.ToCurrency(GetRow2013.VATDueOnECAcquisitions)).ToString("0.00")

        If CalcVRVals OrElse Not LandaVio.GlobalProcs.IsCurrencyString(GetRow2013.NetVAT) Then GetRow2013.NetVAT = Math.Abs(LandaVio.GlobalProcs.ToCurrency(GetRow2013.TotalVAT) - LandaVio.GlobalProcs.ToCurrency(GetRow2013.VATReclaimedOnInputs)).ToString("0.00")

        GetRow2013.ValidNet()


    End Function
    ''' <summary>
    ''' Checks one row and records every failure, not just the first, as an exception keyed by
    ''' GetID; the result is True only when none are found. For file imports (IsDB False) the VRN is
    ''' also resolved to a registration ID, stored in R.vrID, and the row is refused when a return
    ''' already exists for the same period. Nil returns are flagged last. R is passed ByRef, so
    ''' changes to vrID and IsNilReturn reach the caller's row.
    ''' </summary>
    Private Function Validate2013(ByRef R As VATRow, ByRef Ri As Integer, ByRef E() As Exceptions, ByRef EC As Integer, Optional SF As Boolean = False, Optional ByRef Msgs As String = "", Optional IsDB As Boolean = False) As Boolean

        Dim IsValid As Boolean

        Validate2013 = True
        Msgs = ""

        If R.VRN = "" Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Missing [VAT Reg No]", "")
            Validate2013 = False
        ElseIf Not IsDB Then
            R.vrID = My.Application.DataCon.GetvrIDforVRN(R.VRN)
            If Not R.vrID > 0 Then
                AddExc(E, EC, GetID(SF, R, Ri, IsDB), "[VAT Reg No] does not exist", "")
                Validate2013 = False
            End If
            If My.Application.DataCon.SeeIfExistingRet(R.vrID, R.PeriodStart, R.PeriodEnd) Then
                AddExc(E, EC, GetID(SF, R, Ri, IsDB), "A VAT Return record already exists in the database for this period", "")

                Validate2013 = False
            End If
        End If

        IsValid = Validation.ValidateDateString(R.ReturnDueDate, False)
        If Not IsValid Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [Return Due]", Msgs)
            Validate2013 = False
        End If

        IsValid = Validation.ValidateDateString(R.PeriodStart, True)
        If Not IsValid Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [Period Start]", Msgs)
            Validate2013 = False
        End If

        IsValid = Validation.ValidateDateString(R.PeriodEnd, True)
        If Not IsValid Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [Period End]", Msgs)
            Validate2013 = False
        End If

        If Not Validation.ValidateVRN(R.VRN) Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [VAT Reg No] ", Msgs)
            Validate2013 = False
        End If

        ' Boxes 1 and 4 must be present. Boxes 2 and 3 go straight to ValidAmtPence without a
        ' blank check.
        If R.VATDueOnOutputs = "" OrElse Not Validation.ValidAmtPence(R.VATDueOnOutputs, 11) Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [VAT due on Outputs]", Msgs)
            Validate2013 = False
        End If
        If Not Validation.ValidAmtPence(R.VATDueOnECAcquisitions, 11) Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [VAT due on EC Acquisitions]", Msgs)
            Validate2013 = False
        End If
        If Not Validation.ValidAmtPence(R.TotalVAT, 11) Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [Total VAT Due]", Msgs)
            Validate2013 = False
        End If
        ' These are the cross-checks: Box 1 plus Box 2 against Box 3 here, and further down Box 3
        ' and Box 4 against Box 5.
        If Not Validation.ValidTV(R.VATDueOnOutputs, R.VATDueOnECAcquisitions, R.TotalVAT) Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "[VAT due on Outputs] plus [VAT due on EC Acquisitions] must equal [Total VAT Due]", Msgs)
            Validate2013 = False
        End If

        If R.VATReclaimedOnInputs = "" OrElse Not Validation.ValidAmtPence(R.VATReclaimedOnInputs, 11) Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [VAT reclaimed on All Inputs]", Msgs)
            Validate2013 = False
        End If

        If Not Validation.ValidNV(R.TotalVAT, R.VATReclaimedOnInputs, R.NetVAT) Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "[Net VAT Paid or Received] should be the difference between the [Total VAT Due] and [VAT reclaimed on All Inputs]", Msgs)
            Validate2013 = False
        End If

        ' Boxes 6 and 7 must be present, while Boxes 8 and 9 are only checked with ValidAmtPounds.
        If R.NetSalesAndOutputs = "" OrElse Not Validation.ValidAmtPounds(R.NetSalesAndOutputs, 13) Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [Total value of All Outputs]", Msgs)
            Validate2013 = False
        End If
        If R.NetPurchasesAndInputs = "" OrElse Not Validation.ValidAmtPounds(R.NetPurchasesAndInputs, 13) Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [Total value of All Inputs]", Msgs)
            Validate2013 = False
        End If
        If Not Validation.ValidAmtPounds(R.NetECSupplies, 13) Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [Total value of EC Supplies]", Msgs)
            Validate2013 = False
        End If
        If Not Validation.ValidAmtPounds(R.NetECAcquisitions, 13) Then
            AddExc(E, EC, GetID(SF, R, Ri, IsDB), "Invalid [Total value of EC Acquisitions]", Msgs)
            Validate2013 = False
        End If

        R.IsNilReturn = False
        ' A nil return has Boxes 1, 2 and 4 all at zero. Every such row is flagged, but only rows
        ' that passed every check add to IsNil and NilVRN, so the prompt lists only valid nil
        ' returns. For example, VRNs 123456789 and then 987654321 give NilVRN "123456789,
        ' 987654321".
        If LandaVio.GlobalProcs.ToCurrency(R.VATDueOnOutputs) = 0 And LandaVio.GlobalProcs.ToCurrency(R.VATDueOnECAcquisitions) = 0 And LandaVio.GlobalProcs.ToCurrency(R.VATReclaimedOnInputs) = 0 Then
            If Validate2013 Then
                IsNil = True
                If R.VRN <> "" Then
                    If NilVRN <> "" Then NilVRN &= ", "
                    NilVRN &= R.VRN
                End If
            End If
            R.IsNilReturn = True
        End If


    End Function

    ''' <summary>
    ''' Builds the identifier shown in the exception list. Database rows use the VRN and the
    ''' formatted period end. File rows use the row or column number, with ": VRN" appended when SF
    ''' is set and a VRN is known; for example, 5 becomes "5: 123456789".
    ''' </summary>
    Public Function GetID(SF As Boolean, R As VATRow, Ri As Integer, IsDB As Boolean) As String
        GetID = Ri
        If IsDB Then
            GetID = R.VRN & ": " & LandaVio.GlobalProcs.FormatDt(R.PeriodEnd)
        Else
            If SF Then
                If R.VRN <> "" Then
                    GetID = CStr(GetID) & ": " & R.VRN
                End If
            End If
        End If
    End Function
#End Region

    ''' <summary>
    ''' Saves every validated row in Rows as a new, unsubmitted return tied to one import record.
    ''' Nil returns are skipped when the user declined them, but they still advance the progress
    ''' bar. NoRecs counts the saved returns. Any failure calls DeleteImport for the import record,
    ''' shows the error and returns False.
    ''' </summary>
    Public Function ImportData(ByRef NoRecs As Long, filename As String) As Boolean

        ImportData = False
        Dim ImportID As Long = 0

        NoRecs = 0
        Try
            Lbl.Text = "Importing Data"
            InitPBRC()

            ' The import record is created first, so each return can carry its ImportID and the
            ' import can be deleted by that ID on failure.
            ImportID = CreateImportRec(filename)

            For n As Integer = 0 To RC - 1
                If Not Rows(n).IsNilReturn OrElse CreateNIL Then
                    Dim VR As New LandaVio.VATReturn
                    VR.InitNew()
                    VR.vatRegistrationID = Rows(n).vrID
                    VR.returnDueDate = Rows(n).ReturnDueDate
                    VR.periodEndDate = Rows(n).PeriodEnd
                    VR.periodStartDate = Rows(n).PeriodStart
                    VR.VATSales = LandaVio.GlobalProcs.ToCurrency(Rows(n).VATDueOnOutputs)
                    VR.VATAquisitions = LandaVio.GlobalProcs.ToCurrency(Rows(n).VATDueOnECAcquisitions)
                    VR.VATTotal = LandaVio.GlobalProcs.ToCurrency(Rows(n).TotalVAT)
                    VR.VATPurchases = LandaVio.GlobalProcs.ToCurrency(Rows(n).VATReclaimedOnInputs)
                    VR.VATNet = LandaVio.GlobalProcs.ToCurrency(Rows(n).NetVAT)
                    VR.totalSales = LandaVio.GlobalProcs.ToCurrency(Rows(n).NetSalesAndOutputs)
                    VR.totalPurchases = LandaVio.GlobalProcs.ToCurrency(Rows(n).NetPurchasesAndInputs)
                    VR.totalSupplies = LandaVio.GlobalProcs.ToCurrency(Rows(n).NetECSupplies)
                    VR.totalAquisitions = LandaVio.GlobalProcs.ToCurrency(Rows(n).NetECAcquisitions)
                    VR.calcVatTots = "False"
                    VR.IsSubmitted = "False"
                    VR.ImportID = ImportID

                    My.Application.DataCon.SaveVATRet(VR, False)
                    NoRecs = NoRecs + 1


                End If
                IncPB()
            Next

            ImportData = True
        Catch ex As Exception
            If ImportID > 0 Then My.Application.DataCon.DeleteImport(ImportID, "")
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Fills the list view with one item per row, showing the VRN and the formatted period end.
    ''' Each item is tagged with its index in Rows, so a selection maps back to its row. The items
    ''' are built first and added in one AddRange call. Rows must be set, because the loop runs to
    ''' UBound(Rows) rather than RC.
    ''' </summary>
    Public Sub PopLV(ByRef lv As HSDVATControls.SortedLV)

        lv.Items.Clear()
        Dim duplicateItems As List(Of ListViewItem) = New List(Of ListViewItem)
        For n = 0 To UBound(Rows)
            Dim lstIt = New ListViewItem
            lstIt.Tag = n
            lstIt.Text = Rows(n).VRN
            lstIt.SubItems.Add(LandaVio.GlobalProcs.FormatDt(Rows(n).PeriodEnd))
            duplicateItems.Add(lstIt)
        Next

        lv.Items.AddRange(duplicateItems.ToArray)

    End Sub
    ''' <summary>
    ''' Records one submission outcome for a saved return. A SubRec is built from the return and the
    ''' service status flag. On success the response XML is parsed into ResData and saved with the
    ''' return before the submission row is written; on failure only the error text is kept. Errors
    ''' are shown rather than thrown.
    ''' </summary>
    Public Sub SetStatus(vrID As Long, IsSucc As Boolean, ErrMsg As String, RespXML As String, RespFile As String, CorrID As String)
        Try
            Dim VR As LandaVio.API_VATRetData = My.Application.DataCon.API_GetVATRetData(vrID)
            Dim S As New LandaVio.SubRec(VR, RTI.SToB(_SERVSTAT), vrID)
            If IsSucc Then
                Dim RD As New LandaVio.ResData
                RD = miscData.GetResData(RespXML, False)
                S.RecFile = RespFile
                S.CorrID = CorrID
                S.IsSuccess = "Yes"
                My.Application.DataCon.API_SaveVATRetWithExtDate(VR, RD)
            Else
                S.ErrorMsg = ErrMsg
                S.IsSuccess = "No"
            End If
            My.Application.DataCon.SaveSubmission(S)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub
    ''' <summary>
    ''' Reads the totals switch, the rounding switch and the layout flags once, so later changes to
    ''' those settings do not affect this instance. The default VRN is kept only if it is empty or
    ''' exactly nine digits once spaces are removed. For example, "123 456 789" becomes "123456789",
    ''' while "GB123456789" leaves DefVRN empty.
    ''' </summary>
    Public Sub New(fDefVRN As String)
        MyBase.New()

        CalcVRVals = My.Application.DataCon.GetProcFuncEnabled("VRTOT")
        RoundVRVals = My.Application.DataCon.GetProcFuncEnabled("VRROUND")
        _IsDataInCols = Not Properties.DATAROWS
        _UseCellName = Properties.CELLNAME
        _IsHdrNotIn1st = Properties.NOT1ST
        DefVRN = ""
        Dim VRC = Replace(Trim(fDefVRN), " ", "")
        If VRC = "" OrElse Text.RegularExpressions.Regex.IsMatch(VRC, "^[0-9]{9}$") Then DefVRN = VRC
    End Sub
    ''' <summary>
    ''' Strips a whole-pound ".00" and, when RoundVRVals is on, truncates any other value. With no
    ''' point present, commas become points first, so "1500,00" and "1500.00" both give "1500".
    ''' Otherwise "1500.75" gives "1500" when rounding is on and stays "1500.75" when it is off, and
    ''' text that does not parse is returned unchanged. Truncation parses the original n, not the
    ''' copy with commas replaced.
    ''' </summary>
    Public Function AutoRoundDown(n As String) As String
        Dim nn As String = n
        If InStr(n, ".") = 0 Then nn = Replace(n, ",", ".")
        If Right(nn, 3) = ".00" Then
            AutoRoundDown = Mid(nn, 1, Len(nn) - 3)
        Else
            Dim dn As Decimal
            If RoundVRVals AndAlso LandaVio.GlobalProcs.TryParseCurr(n, dn) Then
                AutoRoundDown = System.Decimal.Truncate(dn)
            Else
                AutoRoundDown = n
            End If
        End If
    End Function
    ''' <summary>
    ''' Drops the fraction toward zero, so 1234.99 gives 1234 and -12.7 gives -12.
    ''' </summary>
    Public Function ForceAutoRoundDown(n As Decimal) As Decimal
        ForceAutoRoundDown = System.Decimal.Truncate(n)
    End Function

    ''' <summary>
    ''' Boxes 1, 4, 6 and 7 must be mapped, and any that are missing are named in one message. NC
    ''' selects the word "cells" for named-cell mode; otherwise the data orientation picks "rows" or
    ''' "columns". Boxes 2, 3, 5, 8 and 9 may be left unmapped.
    ''' </summary>
    Private Function _ISValidMapping(NC As Boolean) As Boolean

        Dim IsDict As Boolean = CalcVRVals

        Dim MM As String = ""
        AddToVMapMsg(MM, "VATDueOnOutputs", "VAT due on Outputs", False)
        AddToVMapMsg(MM, "VATReclaimedOnAllInputs", "VAT reclaimed on All Inputs", False)
        AddToVMapMsg(MM, "TotalValueOfAllOutputs", "Total value of All Outputs", False)
        AddToVMapMsg(MM, "TotalValueOfAllInputs", "Total value of All Inputs", False)
        If MM = "" Then
            _ISValidMapping = True
        Else
            If NC Then
                MsgBox("The following cells are missing: " & MM, MsgBoxStyle.Exclamation, "Invalid Mapping")
            ElseIf _IsDataInCols Then
                MsgBox("The following rows are missing: " & MM, MsgBoxStyle.Exclamation, "Invalid Mapping")
            Else
                MsgBox("The following columns are missing: " & MM, MsgBoxStyle.Exclamation, "Invalid Mapping")
            End If

            _ISValidMapping = False
        End If

    End Function
    ''' <summary>
    ''' Appends Txt, comma-separated, when FN has no mapped source and IsAuto is False. For example,
    ''' two missing fields give "VAT due on Outputs, Total value of All Inputs".
    ''' </summary>
    Private Sub AddToVMapMsg(ByRef msg As String, FN As String, Txt As String, IsAuto As Boolean)
        If IsAuto OrElse HasColumnMapped(FN) Then
        Else
            If msg <> "" Then msg = msg & ", "
            msg = msg & Txt
        End If
    End Sub

    ''' <summary>
    ''' Always returns True. When a nil return was flagged, it asks whether to create the nil
    ''' returns, with No as the default button. CreateNIL holds the answer, and it stays True when
    ''' no prompt was needed.
    ''' </summary>
    Private Function _CheckNilImport() As Boolean

        _CheckNilImport = True
        CreateNIL = True
        If IsNil Then
            If MsgBox("The following VAT registrations have nil returns: " & NilVRN & vbCrLf & "Are you sure that you wish to create them?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "   Import Returns") = MsgBoxResult.No Then
                CreateNIL = False
            End If
        End If

    End Function
    ''' <summary>
    ''' Holds one return's fields as text, plus tracking IDs. As a Structure it is copied on
    ''' assignment, so changes persist only when made through array elements or ByRef parameters.
    ''' </summary>
    Public Structure VATRow
        Public vatRetID As Long
        Public vrID As Long
        Public DatabaseID As String
        ''' <summary>
        ''' SpreadSheetRowID holds the source row or column number. XMLFileID indexes the per-file
        ''' result arrays, and every loader here sets it to -1.
        ''' </summary>
        Public SpreadSheetRowID As Long
        Public XMLFileID As Long
        Public IsValid As Boolean
        Public Msgs As String
        Public CorrID As String
        Public InitFlag As String
        Public ReturnDueDate As String
        Public PeriodStart As String
        Public PeriodEnd As String
        Public VRN As String
        Public VATDueOnOutputs As String
        Public VATDueOnECAcquisitions As String
        Public TotalVAT As String
        Public VATReclaimedOnInputs As String
        Public NetVAT As String
        Public NetSalesAndOutputs As String
        Public NetPurchasesAndInputs As String
        Public NetECSupplies As String
        Public NetECAcquisitions As String
        Public AASBalancingPayment As String
        Public finalReturn As String
        Public IsNilReturn As Boolean
        ''' <summary>
        ''' Gives the year and month of PeriodEnd as yyyy-MM. If the text does not parse, PED stays
        ''' at DateTime.MinValue, and that value's year and month are used instead.
        ''' </summary>
        Public ReadOnly Property PeriodID As String
            Get
                Dim PED As DateTime
                DateTime.TryParse(PeriodEnd, PED)
                Return Format(PED, "yyyy-MM")
            End Get
        End Property
        Public Rec_SndrID As String
        Public senderTyp As String
        Public senderPwd As String
        Public sndrID As String

        ''' <summary>
        ''' Makes a negative Box 5 positive only when its size equals the absolute difference
        ''' between Box 3 and Box 4. With Box 3 at 120.00 and Box 4 at 150.00, "-30.00" becomes
        ''' "30.00", but "-25.00" is left as it is. Text that is not a currency value is ignored.
        ''' </summary>
        Public Sub ValidNet()
            If LandaVio.GlobalProcs.IsCurrencyString(NetVAT) Then
                Dim nv As Decimal = LandaVio.GlobalProcs.ToCurrency(NetVAT)
                If nv < 0 Then
                    Dim testNet As Decimal = Math.Abs(LandaVio.GlobalProcs.ToCurrency(TotalVAT) - LandaVio.GlobalProcs.ToCurrency(VATReclaimedOnInputs))
                    If Math.Abs(nv) = testNet Then
                        NetVAT = testNet.ToString("0.00")
                    End If
                End If
            End If
        End Sub

    End Structure

End Class
