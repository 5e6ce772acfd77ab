' Imports sales or purchase records from a CSV or spreadsheet file into the VAT data store in two
' passes: validation builds an array of rows, then ImportData saves them. LoadFormats2013
' registers the column keys that GetRow2013 later reads by name, so it must run before validation.
' LoadKeys, called inside it, decides whether a transaction-code column replaces the VAT rate and
' EC columns. ValidateData2013 and ValidateData2013SnP turn the input into delimited text and hand
' it to GetData2013, which reads each row with GetRow2013, filters it and checks it with
' Validate2013; the accepted rows are stored in Rows only when validation succeeds. ImportData
' then walks Rows, asks the user about duplicates through the Check functions and writes each
' record through DataCon, reading the IsSales, UseTxnCode and key dictionaries set up by the
' constructor and LoadKeys.
Option Strict Off
Option Explicit On

Imports System.Reflection
Imports System.IO
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Text.RegularExpressions
Imports LandaVio

Friend Class cImportSnP : Inherits cImportBase

    ''' <summary>
    ''' Records the user's answer to a duplicate or update prompt. ImportData keeps one value across
    ''' rows, so the "All" variants suppress later prompts and Cancel stops the loop. Update and
    ''' UpdateAll are set only by CheckSalesUpd.
    ''' </summary>
    Protected Enum DuplicateFlag
        None
        Skip
        SkipAll
        Duplicate
        DuplicateAll
        Cancel
        Update
        UpdateAll
    End Enum

    ''' <summary>
    ''' Chooses between the sales and purchases column sets, captions, checks and save paths; set by
    ''' SetSales.
    ''' </summary>
    Protected IsSales As Boolean
    ''' <summary>
    ''' Caption text, "Sales" or "Purchases", shown in progress labels and the exception dialog
    ''' title, and added through GetID to row identifiers.
    ''' </summary>
    Protected Proc As String

    ''' <summary>
    ''' Copied from DB_UseTxnCode in LoadKeys. When on, a transaction code column replaces the VAT
    ''' rate, EC member state and overseas service columns.
    ''' </summary>
    Protected UseTxnCode As Boolean

    ''' <summary>
    ''' Decides whether a row takes part in validation and import. With transaction codes on, codes
    ''' NAS and NAP in any letter case return False and every other code, blank included, returns
    ''' True. With them off every row returns True, so the empty TxnCode of non-code rows never
    ''' excludes them.
    ''' </summary>
    Protected Function ImportTxnCode(Txn As String) As Boolean
        If UseTxnCode Then
            Select Case UCase(Txn)
                Case "NAS", "NAP"
                    Return False
                Case Else
                    Return True
            End Select
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Keys are upper-case transaction codes accepted by ValidKey; filled by LoadKeys only when
    ''' transaction codes are on.
    ''' </summary>
    Protected VKey As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps an upper-case code as typed in the file to the code that is stored; ConvertKey applies
    ''' it. Filled together with VKey.
    ''' </summary>
    Protected ACol As New Dictionary(Of String, String)

    ''' <summary>
    ''' One input row held as text, after the symbol stripping and date reading done in GetRow2013.
    ''' Amounts stay strings until ImportData converts them with ToCurrency. vrID is the only
    ''' non-text field and is filled by Validate2013 from the VAT registration number.
    ''' </summary>
    Structure SnPRows
        Dim vrID As Long
        Dim VATRegNo As String
        Dim InvoiceNumber As String
        Dim Description As String
        Dim InvoiceDate As String
        Dim PaytDate As String
        Dim NetAmount As String
        Dim VATAmount As String
        Dim GrossAmount As String
        Dim VATRate As String
        Dim TxnCode As String
        Dim Notes As String
        'Sales
        Dim ECMbrState As String
        'Purchases
        Dim RecVAT As String
        Dim NonRecVAT As String
        Dim OverseasServTxn As String
    End Structure

    ''' <summary>
    ''' Validated rows ready for ImportData, which reads them from 0 to RC - 1. They are replaced
    ''' only when a validation call succeeds.
    ''' </summary>
    Public Rows() As SnPRows = Nothing
    Protected Overrides ReadOnly Property SectionName() As String
        Get
            If IsSales Then Return "Sales" Else Return "Purchases"
        End Get
    End Property

    Protected Overrides ReadOnly Property SrchTxt() As String
        Get
            If IsSales Then Return Sales_SrchTxt Else Return Purchases_SrchTxt
        End Get
    End Property

    ''' <summary>
    ''' Registers the columns for the current mode. Each key given here is the name that GetRow2013
    ''' and GetCellIndex later look up, so renaming one means renaming it there too. LoadKeys runs
    ''' first because the UseTxnCode value it sets decides which columns exist. DC and Keys are
    ''' reset so each call starts from an empty set.
    ''' </summary>
    Protected Overrides Sub LoadFormats2013()
        LoadKeys()
        DC = 0
        Keys = New Microsoft.VisualBasic.Collection

        AddFrmt(DCols, DC, Keys, "VATRegNo", {"VAT Reg No"})

        AddFrmt(DCols, DC, Keys, "InvoiceNumber", {"Invoice Number", "Invoice No"})

        AddFrmt(DCols, DC, Keys, "Description", {"Description"})
        AddDFrmt(DCols, DC, Keys, "InvDate", {"Invoice Date"})
        AddDFrmt(DCols, DC, Keys, "PaytDate", {"Payment Date"})
        AddCFrmt(DCols, DC, Keys, "NetAmount", {"Net Amount", "Net"})
        AddCFrmt(DCols, DC, Keys, "GrossAmount", {"Gross Amount", "Gross"})

        ' Transaction-code mode and VAT-rate mode are exclusive: a file supplies either a code
        ' column or a rate column, and only one of them is registered.
        If UseTxnCode Then
            AddFrmt(DCols, DC, Keys, "TxnCode", {"Transaction Code", "TxnCode"})
        Else
            AddFrmt(DCols, DC, Keys, "VATRate", {"VAT Rate"})
        End If

        AddFrmt(DCols, DC, Keys, "Notes", {"Notes"})

        If IsSales Then
            AddCFrmt(DCols, DC, Keys, "VATAmount", {"VAT Amount", "VAT"})
            If Not UseTxnCode Then
                AddFrmt(DCols, DC, Keys, "ECMbrState", {"Goods Supplied To EC Member State", "Supplied To EC Member State"})
            End If
        Else

            If Not UseTxnCode Then
                AddFrmt(DCols, DC, Keys, "ECMbrState", {"Acquisition from EC Member State"})
            End If
            ' For purchases a plain "VAT Amount" or "VAT" heading is taken as recoverable VAT, so
            ' a purchase file with one VAT column still maps. There is no VATAmount key in
            ' purchases mode.
            AddCFrmt(DCols, DC, Keys, "RecVAT", {"Recoverable VAT", "VATAmount", "VAT Amount", "VAT"})
            AddCFrmt(DCols, DC, Keys, "NonRecVAT", {"Non-recoverable VAT", "Non recoverable VAT"})
            If Not UseTxnCode Then
                AddFrmt(DCols, DC, Keys, "OverseasServTxn", {"Overseas Service Transaction", "Overseas Service Transactions"})
            End If
        End If
    End Sub

    ''' <summary>
    ''' Interactive validation of a chosen file. A fresh exception list is built and each problem
    ''' found is listed in the exception dialog with its row identifier and message. Me.Rows is
    ''' replaced only when no problem was found: EC alone decides, and the Boolean result of
    ''' GetData2013 is not used.
    ''' </summary>
    Public Function ValidateData2013(File As String) As Boolean
        ValidateData2013 = False
        With Me
            InitPB(True)


            Dim HdrF As String = "", D As String = "", temp As String = ""
            Dim NR As Long
            RC = 0

            Dim Rows() As SnPRows = Nothing
            Dim E() As Exceptions = Nothing
            Dim EC As Integer
            Dim ok As Boolean
            Dim frmHdrs As New frmColHdrs
            Dim fExc As New frmExc
            Dim Suf As String

            Application.DoEvents()
            Suf = ""
            If IsSales Then
                Suf = "MIS"
            Else
                Suf = "MIP"
            End If

            ' CSV files are read with the configured delimiter and other files go through the
            ' spreadsheet loader. Either way HdrF comes back as the path of the delimited text
            ' that GetData2013 parses. Suf is the invoice-number prefix, passed along with
            ' GenMissingInvNo.
            If IsCSV(File) = True Then
                ok = _LoadCSVColsHdr(File, HdrF, NR, CSVDelimter, False, "", GenMissingInvNo, Suf)
            Else
                ok = _LoadSSColsHdr(File, HdrF, NR, "", GenMissingInvNo, Suf, False)
            End If
            IncPB()
            IncPB()
            If ok Then
                ' ResetEC is True and ShowCapt is False here, so the list starts empty and
                ' identifiers carry no section caption.
                GetData2013(HdrF, Rows, RC, E, EC, NR, False, True, IsCSV(File))

                IncPB()

                If EC > 0 Then
                    'There are problems..
                    With fExc
                        .Text = "   " & Me.Proc
                        .lvExcs.Items.Clear()
                        For C As Integer = 0 To EC - 1
                            'Set Listview
                            Dim it As ListViewItem = .lvExcs.Items.Add(E(C).R)
                            it.Text = E(C).R
                            it.SubItems.Add(E(C).Msg)
                            it = Nothing
                        Next
                        ' The dialog is modal. The rows read are discarded, so Me.Rows keeps
                        ' whatever a previous successful validation stored.
                        .ShowDialog()
                    End With
                Else

                    ' The local Rows shadows the class field, so this line is what publishes the
                    ' validated rows to ImportData.
                    Me.Rows = Rows


                    ValidateData2013 = True

                End If
            End If
            ' Drops the column map, so LoadFormats2013 must run again before another validation. A
            ' non-CSV HdrF is an intermediate file made by the loader, and it is deleted here
            ' whether validation passed or not.
            Keys = Nothing
            If IsCSV(HdrF) = False Then
                If My.Computer.FileSystem.FileExists(HdrF) Then My.Computer.FileSystem.DeleteFile(HdrF)
            End If
        End With
    End Function

    ''' <summary>
    ''' Validation used when sales and purchases are submitted together. Errors go into the caller's
    ''' Es and EC instead of a dialog, and EC is not reset, so several calls accumulate into one
    ''' list. Row identifiers include the section caption because ShowCapt is passed as True.
    ''' </summary>
    Public Function ValidateData2013SnP(File As String, ByRef Es() As Exceptions, ByRef EC As Integer, Typ As String) As Boolean
        ValidateData2013SnP = False
        With Me
            InitPB(True)


            Dim HdrF As String = "", D As String = "", temp As String = ""
            Dim NR As Long
            RC = 0

            Dim Rows() As SnPRows = Nothing
            Dim ok As Boolean
            Dim frmHdrs As New frmColHdrs
            Dim fExc As New frmExc

            Application.DoEvents()
            Dim Suf As String = ""
            ' Only the exact lower-case text "sales" selects the MIS prefix; anything else gives
            ' MIP. The file is always read through the spreadsheet loader, with Typ passed to it.
            If Typ = "sales" Then
                Suf = "MIS"
            Else
                Suf = "MIP"
            End If


            ok = _LoadSSColsHdr(File, HdrF, NR, Typ, GenMissingInvNo, Suf, False)
            IncPB()
            IncPB()
            If ok Then
                ok = GetData2013(HdrF, Rows, RC, Es, EC, NR, True, False, IsCSV(File))
                IncPB()
                If ok Then
                    Me.Rows = Rows
                    ValidateData2013SnP = True
                End If

            End If
            Keys = Nothing
            If IsCSV(HdrF) = False Then
                If My.Computer.FileSystem.FileExists(HdrF) Then My.Computer.FileSystem.DeleteFile(HdrF)
            End If
        End With
    End Function

    ''' <summary>
    ''' Parses the delimited file N row by row, builds each row, filters it and validates it,
    ''' appending accepted rows to R and counting them in RC. It returns False when any row failed
    ''' validation, but it keeps reading so that every failing row is reported. On an exception the
    ''' parser is closed before the exception is passed on.
    ''' </summary>
    Private Function GetData2013(ByRef N As String, ByRef R() As SnPRows, ByRef RC As Integer, _
                                 ByRef E() As Exceptions, ByRef EC As Integer, NR As Long, ShowCapt As Boolean, ResetEC As Boolean, IsCSV As Boolean) As Boolean
        Dim parser As TextFieldParser = Nothing
        Try
            Dim valid As Boolean = True
            RC = 0
            If ResetEC Then EC = 0 'Do not reset EC if we are validating from the Submit Sales/Purchases screen.
            parser = New TextFieldParser(N)
            Dim Rw As SnPRows
            Dim LN As Integer
            Dim MxRn As Integer = CInt(NR)

            parser.TextFieldType = FieldType.Delimited
            parser.SetDelimiters(CSVDelimter)
            ' In search mode without a search field nothing is read: the result is True with no
            ' rows.
            If SRCHFORDATA And Not HasSrchField Then
                valid = True
            Else
                Dim currentFields() As String
                'Loop through rows using TextFieldParser.ReadFields Method to read the free form data row by row.

                If Not parser.EndOfData Then
                    'Skip the headings row
                    currentFields = parser.ReadFields()
                End If

                Lbl.Text = "Validation: " & Me.Proc
                Lbl.Refresh()

                Dim FQC As Boolean = False
                While Not parser.EndOfData
                    Lbl.Refresh()
                    ' LineNumber is read before ReadFields, so LN is the file line on which the
                    ' row starts, and it becomes the identifier in that row's exception messages.
                    LN = CInt(parser.LineNumber)
                    currentFields = parser.ReadFields()
                    If Not SRCHFORDATA Then

                        If ValidRow(currentFields) Then
                            Lbl.Text = "Validation: " & Me.Proc & ": Record - " & (RC + 1)
                            Lbl.Refresh()

                            Rw = GetRow2013(currentFields, IsCSV)
                            Dim dt As Date
                            ' With the tab-search option on, the first row whose invoice date is
                            ' blank or not a date ends the data, and rows after it are ignored.
                            If SRCHFORTAB AndAlso (Rw.InvoiceDate = "" OrElse
                                                   Not Date.TryParse(Rw.InvoiceDate, dt)) Then Exit While

                            ' Rows with an excluded transaction code are dropped silently, and so
                            ' are rows that SkipIfBlankPaidDate rejects. Neither kind is validated
                            ' or counted.
                            If Not ImportTxnCode(Rw.TxnCode) Then
                            Else
                                If SkipIfBlankPaidDate(Rw) Then
                                    ' ok
                                Else
                                    If Validate2013(Rw, LN, E, EC, ShowCapt) Then
                                        ' R grows by one element per accepted row, so its upper
                                        ' bound stays at RC - 1.
                                        ReDim Preserve R(RC)
                                        R(RC) = Rw
                                        RC = RC + 1
                                    Else
                                        ' valid goes False but the loop continues, so the
                                        ' remaining rows' exceptions are still collected.
                                        valid = False
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' In search mode, lines before SrchOffSet are ignored. ValidRowSF is given
                        ' the invoice date column and may set FQC. Once FQC is set, the next row
                        ' that fails ValidRowSF ends the data; failing rows before that are only
                        ' skipped.
                        If LN < SrchOffSet Then
                        ElseIf ValidRowSF(currentFields, GetCellIndex("InvDate"), FQC) Then
                            Lbl.Text = "Validation: " & Me.Proc & ": Record - " & (RC + 1)
                            Lbl.Refresh()

                            Rw = GetRow2013(currentFields, IsCSV)
                            Dim dt As Date
                            ' Unlike the normal path, search mode always stops at the first
                            ' accepted row whose invoice date is blank or unparseable.
                            If Rw.InvoiceDate = "" OrElse
                                Not Date.TryParse(Rw.InvoiceDate, dt) Then Exit While
                            If Not ImportTxnCode(Rw.TxnCode) Then 'Skip Nominal Accounts
                            Else
                                If SkipIfBlankPaidDate(Rw) Then
                                    ' ok
                                Else
                                    If Validate2013(Rw, LN, E, EC, ShowCapt) Then
                                        ReDim Preserve R(RC)
                                        R(RC) = Rw
                                        RC = RC + 1
                                    Else
                                        valid = False
                                    End If
                                End If
                            End If
                        Else
                            If FQC Then Exit While
                        End If
                    End If
                    IncPB()

                End While
            End If
            parser.Close()
            Return valid
        Catch ex As Exception
            If parser IsNot Nothing Then
                parser.Close()
                parser = Nothing
            End If
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Copies one parsed record into SnPRows by column key. A blank VAT registration number falls
    ''' back to DefVRN, which the constructor sets only to blank or to nine digits. Amount columns
    ''' pass through StripOutSymbols, and the transaction code is upper-cased and aliased through
    ''' ConvertKey. VAT rate and EC member state, and for purchases the overseas service flag, are
    ''' read only outside code mode.
    ''' </summary>
    Private Function GetRow2013(Flds() As String, csv As Boolean) As SnPRows

        GetRow2013 = Nothing
        With GetRow2013
            Dim WillUseVA As Boolean = False
            Dim VA As Decimal = 0

            Dim WillUseNA As Boolean = False
            Dim NA As Decimal = 0

            .VATRegNo = ProcessVRN(GetCellData(Flds, "VATRegNo", False))
            If .VATRegNo = "" Then .VATRegNo = Me.DefVRN
            .InvoiceNumber = GetCellData(Flds, "InvoiceNumber", False)

            .Description = GetCellData(Flds, "Description", False)
            .InvoiceDate = GetCellDataDt(Flds, "InvDate", csv)
            .PaytDate = GetCellDataDt(Flds, "PaytDate", csv)

            .NetAmount = StripOutSymbols(GetCellData(Flds, "NetAmount", True))

            .GrossAmount = StripOutSymbols(GetCellData(Flds, "GrossAmount", True))

            If UseTxnCode Then
                .TxnCode = ConvertKey(GetCellData(Flds, "TxnCode", False))
            Else
                .VATRate = GetCellData(Flds, "VATRate", True)


                .ECMbrState = GetCellData(Flds, "ECMbrState", False)

            End If
            .Notes = GetCellData(Flds, "Notes", False)
            If IsSales Then
                .VATAmount = StripOutSymbols(GetCellData(Flds, "VATAmount", True))

                If Not UseTxnCode AndAlso .VATRate = "" Then
                    WillUseVA = TryParseCurr(.VATAmount, VA)
                    WillUseNA = TryParseCurr(.NetAmount, NA)
                End If
            Else
                .RecVAT = StripOutSymbols(GetCellData0IfBlank(Flds, "RecVAT"))

                .NonRecVAT = StripOutSymbols(GetCellData0IfBlank(Flds, "NonRecVAT"))
                If Not UseTxnCode Then
                    .OverseasServTxn = GetCellData(Flds, "OverseasServTxn", False)
                End If
                If Not UseTxnCode AndAlso .VATRate = "" Then
                    Dim rvA As Decimal = 0
                    Dim nev As Decimal = 0
                    Dim rvb As Boolean = TryParseCurr(.RecVAT, rvA)
                    Dim nvB As Boolean = TryParseCurr(.NonRecVAT, nev)

                    WillUseVA = rvb Or nvB
                    VA = rvA + nev

                    WillUseNA = TryParseCurr(.NetAmount, NA)
                End If
            End If

        End With
    End Function

    ''' <summary>
    ''' A True result tells GetData2013 to drop the row without validating it. Only a row with no
    ''' payment date can qualify, and for it the result is the flag GetvrCashActFlagforVRN returns
    ''' for the row's VAT registration number. Rows with a payment date are never skipped here.
    ''' </summary>
    Function SkipIfBlankPaidDate(R As SnPRows) As Boolean
        SkipIfBlankPaidDate = False
        If R.PaytDate = "" Then
            SkipIfBlankPaidDate = My.Application.DataCon.GetvrCashActFlagforVRN(R.VATRegNo)
        End If
    End Function

    ''' <summary>
    ''' Checks every rule and records one exception per failure instead of stopping at the first, so
    ''' a single row can add several messages; the result is False if any rule failed. As a side
    ''' effect it fills R.vrID, which ImportData relies on. A registration number whose ID from
    ''' DataCon is not above zero is an error.
    ''' </summary>
    Private Function Validate2013(ByRef R As SnPRows, ByRef Ri As Integer, ByRef E() As Exceptions, ByRef EC As Integer, ByVal SF As Boolean) As Boolean
        Validate2013 = True
        If R.VATRegNo = "" Then
            AddExc(E, EC, GetID(SF, R, Ri), "Missing [VAT Reg No]", "")
            Validate2013 = False
        Else
            R.vrID = My.Application.DataCon.GetvrIDforVRN(R.VATRegNo)
            If Not R.vrID > 0 Then
                AddExc(E, EC, GetID(SF, R, Ri), "[VAT Reg No] does not exist", "")
                Validate2013 = False
            End If
        End If
        ' The invoice number may be blank only when missing numbers are generated at import.
        If Not GenMissingInvNo AndAlso R.InvoiceNumber = "" Then
            AddExc(E, EC, GetID(SF, R, Ri), "Missing [Invoice Number]", "")
            Validate2013 = False
        End If

        ' The invoice date is checked with True and the payment date with False. Their messages
        ' show that a blank or bad invoice date is an error, while the payment date is reported
        ' only as invalid.
        If Not ValidateDateString(R.InvoiceDate, True) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Missing or Invalid [Invoice Date]", "")
            Validate2013 = False
        End If
        If Not ValidateDateString(R.PaytDate, False) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Payment Date]", "")
            Validate2013 = False
        End If

        ' Net and gross amounts are required in both sections and the VAT amount only for sales.
        ' Each amount, and a VAT rate when one is given, goes through ValidAmtPence with 11 as its
        ' second argument.
        If R.NetAmount = "" OrElse Not ValidAmtPence(R.NetAmount, 11) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Missing or Invalid [Net Amount]", "")
            Validate2013 = False
        End If
        If IsSales Then
            If R.VATAmount = "" OrElse Not ValidAmtPence(R.VATAmount, 11) Then
                AddExc(E, EC, GetID(SF, R, Ri), "Missing or Invalid [VAT Amount]", "")
                Validate2013 = False
            End If
        End If
        If R.GrossAmount = "" OrElse Not ValidAmtPence(R.GrossAmount, 11) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Missing or Invalid [Gross Amount]", "")
            Validate2013 = False
        End If

        ' In code mode the code is required and, upper-cased, must be a key of VKey. TxnCode has
        ' already been through ConvertKey, so it is the mapped value that must be found in VKey.
        If UseTxnCode Then
            If R.TxnCode = "" OrElse Not ValidKey(R.TxnCode) Then
                AddExc(E, EC, GetID(SF, R, Ri), "Missing or Invalid [Transaction Code]", "")

                Validate2013 = False
            End If
        Else
            If R.VATRate <> "" Then
                If Not ValidAmtPence(R.VATRate, 11) Then
                    AddExc(E, EC, GetID(SF, R, Ri), "Invalid [VAT Rate]", "")
                    Validate2013 = False
                End If
            End If
        End If
        ' validYesNo checks the EC member state column in both sections, and the overseas service
        ' column for purchases, but only outside code mode.
        If IsSales Then
            If Not UseTxnCode Then
                If Not validYesNo(R.ECMbrState) Then
                    AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Goods Supplied to EC Member State]", "")

                    Validate2013 = False
                End If
            End If
        Else
            If Not UseTxnCode Then
                If Not validYesNo(R.ECMbrState) Then
                    AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Acquisition from EC Member State]", "")

                    Validate2013 = False
                End If
            End If
            If Not ValidAmtPence(R.RecVAT, 11) Then
                AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Recoverable VAT]", "")
                Validate2013 = False
            End If
            If Not ValidAmtPence(R.NonRecVAT, 11) Then
                AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Non-recoverable VAT]", "")
                Validate2013 = False
            End If
            ' For purchases, at least one of the two VAT columns must be non-empty as read.
            If R.RecVAT = "" And R.NonRecVAT = "" Then
                AddExc(E, EC, GetID(SF, R, Ri), "Please make sure that at least one of the [Recoverable VAT] or [Non-recoverable VAT] is complete", "")
                Validate2013 = False
            End If

            If Not UseTxnCode AndAlso Not validYesNo(R.OverseasServTxn) Then
                AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Overseas Service Transaction]", "")
                Validate2013 = False
            End If
            ' A purchase may be flagged as an EC acquisition or as an overseas service
            ' transaction, but not both, judged by SToB on each flag.
            If Not UseTxnCode AndAlso SToB(R.ECMbrState) And SToB(R.OverseasServTxn) Then
                AddExc(E, EC, GetID(SF, R, Ri), "Only one of [Overseas Service Transaction] or [Acquisition from EC Member State] can be set", "")
                Validate2013 = False
            End If
        End If
    End Function

    Public Function GetID(SF As Boolean, R As SnPRows, Ri As Integer) As String
        GetID = CStr(Ri)
        If SF Then GetID = GetID & " (" & Me.Proc & ")"
    End Function

    ''' <summary>
    ''' Reads the three feature switches once, so a change to them in the database takes effect only
    ''' in a new instance. The default VAT number is stripped of spaces and kept only if it is blank
    ''' or exactly nine digits: " 123 456 789" becomes "123456789", while text containing letters
    ''' leaves DefVRN blank.
    ''' </summary>
    Sub New(f_IsSales As Boolean, fDefVRN As String)
        DefVRN = ""
        GenMissingInvNo = My.Application.DataCon.GetProcFuncEnabled("NOINVNO")
        SRCHFORDATA = My.Application.DataCon.GetProcFuncEnabled("SRCHFORDATA")
        SRCHFORTAB = My.Application.DataCon.GetProcFuncEnabled("SRCHFORTAB")
        Dim Ts As String = Replace(Trim(fDefVRN), " ", "")
        If Ts = "" OrElse Regex.IsMatch(Ts, "^[0-9]{9}$") Then DefVRN = Ts
        SetSales(f_IsSales)
    End Sub

    ''' <summary>
    ''' Sets the section and its caption. LoadFormats2013 has to run afterwards for the registered
    ''' columns to follow the new section.
    ''' </summary>
    Sub SetSales(f_IsSales As Boolean)
        IsSales = f_IsSales
        Dim Fv As String = ""
        If IsSales Then Proc = "Sales" Else Proc = "Purchases"
    End Sub

    ''' <summary>
    ''' Fv selects the sales ("S") or purchases ("P") key set. UseTxnCode is refreshed on each call,
    ''' and the dictionaries are loaded only when it is on.
    ''' </summary>
    Sub LoadKeys()
        Dim Fv As String = ""
        If IsSales Then Fv = "S" Else Fv = "P"
        UseTxnCode = DB_UseTxnCode
        If UseTxnCode Then My.Application.DataCon.GetKeys(Fv, VKey, ACol)
    End Sub

    ''' <summary>
    ''' Saves the validated Rows and returns True when the loop ends without an exception, including
    ''' after the user cancels. NoRecs counts the records saved or updated. An import record is
    ''' created first and its ID is stamped on each new record. On any exception that import record
    ''' is deleted through DataCon, the message is shown and False is returned. RImp and UImp carry
    ''' the user's duplicate and update choices from row to row.
    ''' </summary>
    Public Function ImportData(ByRef NoRecs As Long, ByVal filename As String) As Boolean
        ImportData = False
        Dim RImp As DuplicateFlag = DuplicateFlag.None
        Dim UImp As DuplicateFlag = DuplicateFlag.None
        Dim ImporTID As Long = 0
        Dim UpdateRec As Boolean = False
        Dim UpdSID As Long = 0
        Dim cOK As Boolean = False
        NoRecs = 0
        Try
            Lbl.Text = "Importing Data"
            InitPBRC()
            ImporTID = CreateImportRec(filename)
            If IsSales Then
                For C As Integer = 0 To RC - 1
                    ' For a row without a payment date, CheckCashAcc decides from the registration
                    ' whether the row is imported.
                    If ImportTxnCode(Rows(C).TxnCode) AndAlso CheckCashAcc(Rows(C).PaytDate, Rows(C).vrID) Then
                        ' A False result with Cancel ends the import; with Skip or SkipAll only
                        ' this row is left out.
                        If Not CheckSales(Rows(C), RImp, ImporTID) Then
                            If RImp = DuplicateFlag.Cancel Then Exit For
                        Else
                            ' A sale that passes the duplicate check then goes through the
                            ' unpaid-sale check, which can turn it into an update of an existing
                            ' sale. When updating, only the stored sale's payment date is changed,
                            ' and the row's other columns are not used.
                            If CheckSalesUpd(Rows(C), UImp, ImporTID, UpdSID, UpdateRec) Then
                                Dim Sales As LandaVio.Sales
                                If UpdateRec Then
                                    Sales = My.Application.DataCon.GetSales(UpdSID)
                                    Sales.PaytDate = Rows(C).PaytDate
                                Else
                                    Sales = New LandaVio.Sales
                                    Sales.vatRegID = Rows(C).vrID
                                    ' A generated number is the section prefix, the current
                                    ' two-digit year and the next counter value padded to five
                                    ' digits, so counter 42 gives "MIS", then yy, then "00042".
                                    ' The counter is saved at once, so the next row in the loop
                                    ' gets a new number.
                                    If Rows(C).InvoiceNumber = "" AndAlso GenMissingInvNo Then
                                        Dim nis As Long = My.Application.DataCon.GetNextInvNo(Rows(C).vrID)
                                        Sales.InvoiceNo = "MIS" & Format(Now, "yy") & Format(nis, "00000")
                                        My.Application.DataCon.SetLastInvNo(Rows(C).vrID, nis)
                                    Else
                                        Sales.InvoiceNo = Rows(C).InvoiceNumber
                                    End If
                                    Sales.salesDesc = Rows(C).Description
                                    Sales.invDate = Rows(C).InvoiceDate
                                    Sales.PaytDate = Rows(C).PaytDate
                                    Sales.netAmt = ToCurrency(Rows(C).NetAmount)
                                    Sales.vatAmt = ToCurrency(Rows(C).VATAmount)
                                    Sales.grossAmt = ToCurrency(Rows(C).GrossAmount)
                                    If UseTxnCode Then
                                        Sales.TxnCode = Rows(C).TxnCode
                                    Else
                                        Sales.vatRate = Rows(C).VATRate
                                        Sales.toECMbrState = Rows(C).ECMbrState
                                    End If
                                    Sales.salesNotes = Rows(C).Notes
                                    Sales.ImportID = ImporTID
                                End If
                                ' SaveSales receives either the loaded sale with its new payment
                                ' date or the newly built one.
                                My.Application.DataCon.SaveSales(Sales)
                                NoRecs = NoRecs + 1
                            Else
                                If UImp = DuplicateFlag.Cancel Then Exit For
                            End If
                        End If
                    End If
                    IncPB()
                Next
            Else

                ' Purchases have no update path: a row is either left out after the duplicate
                ' prompt or saved as new.
                For C As Integer = 0 To RC - 1
                    If ImportTxnCode(Rows(C).TxnCode) AndAlso CheckCashAcc(Rows(C).PaytDate, Rows(C).vrID) Then
                        If Not CheckPurchase(Rows(C), RImp, ImporTID) Then
                            If RImp = DuplicateFlag.Cancel Then Exit For
                        Else

                            Dim pur As New LandaVio.Purchases
                            pur.InitNew()
                            pur.vatRegID = Rows(C).vrID
                            If Rows(C).InvoiceNumber = "" AndAlso GenMissingInvNo Then
                                Dim nis As Long = My.Application.DataCon.GetNextInvNo(Rows(C).vrID)
                                pur.InvoiceNo = "MIP" & Format(Now, "yy") & Format(nis, "00000")
                                My.Application.DataCon.SetLastInvNo(Rows(C).vrID, nis)
                            Else
                                pur.InvoiceNo = Rows(C).InvoiceNumber
                            End If
                            pur.purchaseDesc = Rows(C).Description
                            pur.invDate = Rows(C).InvoiceDate
                            pur.PaytDate = Rows(C).PaytDate
                            pur.netAmt = ToCurrency(Rows(C).NetAmount)
                            pur.grossAmt = ToCurrency(Rows(C).GrossAmount)

                            If UseTxnCode Then
                                pur.TxnCode = Rows(C).TxnCode
                            Else
                                pur.vatRate = Rows(C).VATRate
                                pur.toECMbrState = Rows(C).ECMbrState
                                pur.OverSeasServTxn = Rows(C).OverseasServTxn
                            End If
                            pur.purchaseNotes = Rows(C).Notes
                            pur.RecVAT = ToCurrency(Rows(C).RecVAT)
                            pur.NonRecVAT = ToCurrency(Rows(C).NonRecVAT)
                            pur.ImportID = ImporTID

                            My.Application.DataCon.SavePurchase(pur)
                            NoRecs = NoRecs + 1
                        End If
                    End If
                    IncPB()
                Next
            End If
            cOK = True

        Catch ex As Exception
            ' The import record created at the start is removed through DataCon when any step
            ' fails.
            If ImporTID > 0 Then My.Application.DataCon.DeleteImport(ImporTID, "")
            MsgBox(ex.Message)
        End Try
        Return cOK
    End Function

    ''' <summary>
    ''' Mirrors SkipIfBlankPaidDate at import time. A row with a payment date always passes, and a
    ''' row with a blank one passes only when CheckIsCashAcc is False for its registration.
    ''' </summary>
    Protected Function CheckCashAcc(PD As String, VRID As Long) As Boolean
        If PD <> "" Then Return True
        Return Not My.Application.DataCon.CheckIsCashAcc(VRID)
    End Function

    ''' <summary>
    ''' Asks DataCon whether the sale already exists and, if so, what to do; True means save the
    ''' row. Once DuplicateAll is chosen no further checks are made, and SkipAll rejects later
    ''' duplicates without asking. Skip and Duplicate apply to this row only, so the next duplicate
    ''' prompts again. If the dialog closes with no choice set, flags stay as they were and the row
    ''' is saved.
    ''' </summary>
    Protected Function CheckSales(Row As SnPRows, ByRef flags As DuplicateFlag, ImporTID As Long) As Boolean
        CheckSales = True
        If flags = DuplicateFlag.DuplicateAll Then Exit Function
        ' A temporary Sales object carries the row's values to CheckSalesDuplicate; it is not
        ' saved.
        Dim Sales As New LandaVio.Sales
        Sales.InitNew()
        Sales.vatRegID = Row.vrID
        Sales.InvoiceNo = Row.InvoiceNumber
        Sales.salesDesc = Row.Description
        Sales.invDate = Row.InvoiceDate
        Sales.PaytDate = Row.PaytDate
        Sales.netAmt = ToCurrency(Row.NetAmount)
        Sales.vatAmt = ToCurrency(Row.VATAmount)
        Sales.grossAmt = ToCurrency(Row.GrossAmount)
        If UseTxnCode Then
            Sales.TxnCode = Row.TxnCode
        Else
            Sales.vatRate = Row.VATRate
            Sales.toECMbrState = Row.ECMbrState
        End If
        Sales.salesNotes = Row.Notes
        Dim msg As String = ""
        If My.Application.DataCon.CheckSalesDuplicate(Sales, msg, UseTxnCode, ImporTID) Then
            If flags = DuplicateFlag.SkipAll Then 'Skip all dups
                CheckSales = False
            Else : With New frmDupMsg
                    .SetMsg(msg, Sales.InvoiceNo, Sales.salesDesc, FormatCurrPS(Sales.grossAmt), FormatCurrPS(Sales.netAmt), FormatDt(Sales.invDate), FormatCurrPS(Sales.vatAmt), 0, True)
                    .ShowDialog()
                    If .Cancelled Then
                        flags = DuplicateFlag.Cancel
                        CheckSales = False
                    ElseIf .Skip AndAlso .AppAll Then
                        flags = DuplicateFlag.SkipAll
                        CheckSales = False
                    ElseIf .Skip AndAlso Not .AppAll Then
                        flags = DuplicateFlag.Skip
                        CheckSales = False
                    ElseIf .Ignore AndAlso .AppAll Then
                        flags = DuplicateFlag.DuplicateAll
                        CheckSales = True
                    ElseIf .Ignore AndAlso Not .AppAll Then
                        flags = DuplicateFlag.Duplicate
                        CheckSales = True
                    End If
                    .Dispose()
                End With
            End If
        End If
    End Function

    ''' <summary>
    ''' Looks for an unpaid sale that this row could complete. DataCon fills sID with its ID, which
    ''' ImportData loads when UpdateRec comes back True. UpdateAll updates without prompting and
    ''' SkipAll rejects. Otherwise the dialog offers cancel, skip, duplicate and update, each
    ''' optionally for all rows. UpdateRec is reset on entry, so it is True only when this row
    ''' matched.
    ''' </summary>
    Protected Function CheckSalesUpd(Row As SnPRows, ByRef flags As DuplicateFlag, ImporTID As Long, ByRef sID As Long, ByRef UpdateRec As Boolean) As Boolean
        CheckSalesUpd = True
        UpdateRec = False
        ' After "duplicate all", rows without a payment date skip this check. Rows with one are
        ' still matched against unpaid sales so that they can update them.
        If flags = DuplicateFlag.DuplicateAll And Row.PaytDate = "" Then Exit Function
        Dim Sales As New LandaVio.Sales()
        Sales.InitNew()
        Sales.vatRegID = Row.vrID
        Sales.InvoiceNo = Row.InvoiceNumber
        Sales.salesDesc = Row.Description
        Sales.invDate = Row.InvoiceDate
        Sales.PaytDate = Row.PaytDate
        Sales.netAmt = ToCurrency(Row.NetAmount)
        Sales.vatAmt = ToCurrency(Row.VATAmount)
        Sales.grossAmt = ToCurrency(Row.GrossAmount)
        If UseTxnCode Then
            Sales.TxnCode = Row.TxnCode
        Else
            Sales.vatRate = Row.VATRate
            Sales.toECMbrState = Row.ECMbrState
        End If
        Sales.salesNotes = Row.Notes
        Dim msg As String = ""
        If My.Application.DataCon.CheckUnpaidSales(Sales, msg, UseTxnCode, sID, ImporTID) Then
            If flags = DuplicateFlag.UpdateAll Then
                UpdateRec = True
            ElseIf flags = DuplicateFlag.SkipAll Then 'Skip all dups
                CheckSalesUpd = False
            Else : With New frmUpdatePDMsg
                    .SetMsg(msg, Sales.InvoiceNo, Sales.salesDesc, FormatCurrPS(Sales.grossAmt), FormatCurrPS(Sales.netAmt), FormatDt(Sales.invDate), FormatCurrPS(Sales.vatAmt), 0, True)
                    .ShowDialog()
                    If .Cancelled Then
                        flags = DuplicateFlag.Cancel
                        CheckSalesUpd = False
                    ElseIf .Skip AndAlso .AppAll Then
                        flags = DuplicateFlag.SkipAll
                        CheckSalesUpd = False
                    ElseIf .Skip AndAlso Not .AppAll Then
                        flags = DuplicateFlag.Skip
                        CheckSalesUpd = False
                    ElseIf .Ignore AndAlso .AppAll Then
                        flags = DuplicateFlag.DuplicateAll
                        CheckSalesUpd = True
                    ElseIf .Ignore AndAlso Not .AppAll Then
                        flags = DuplicateFlag.Duplicate
                        CheckSalesUpd = True
                    ElseIf .UpdateExist And .AppAll Then
                        flags = DuplicateFlag.UpdateAll
                        UpdateRec = True
                        CheckSalesUpd = True
                    ElseIf .UpdateExist AndAlso Not .AppAll Then
                        flags = DuplicateFlag.Update
                        UpdateRec = True
                        CheckSalesUpd = True
                    End If
                    .Dispose()
                End With
            End If
        End If
    End Function

    ''' <summary>
    ''' Follows the same decision flow as CheckSales, but for purchases. The dialog shows
    ''' recoverable and non-recoverable VAT in the places the sales dialog uses for VAT, and its
    ''' last argument is False. There is no update option here.
    ''' </summary>
    Protected Function CheckPurchase(ROW As SnPRows, ByRef flags As DuplicateFlag, ImporTID As Long) As Boolean
        CheckPurchase = True
        If flags = DuplicateFlag.DuplicateAll Then Exit Function
        Dim pur As New LandaVio.Purchases
        pur.InitNew()
        pur.vatRegID = ROW.vrID
        pur.InvoiceNo = ROW.InvoiceNumber
        pur.purchaseDesc = ROW.Description
        pur.invDate = ROW.InvoiceDate
        pur.PaytDate = ROW.PaytDate
        pur.netAmt = ToCurrency(ROW.NetAmount)
        pur.NonRecVAT = ToCurrency(ROW.NonRecVAT)
        pur.RecVAT = ToCurrency(ROW.RecVAT)
        pur.grossAmt = ToCurrency(ROW.GrossAmount)
        If UseTxnCode Then
            pur.TxnCode = ROW.TxnCode
        Else
            pur.vatRate = ROW.VATRate
            pur.toECMbrState = ROW.ECMbrState
            pur.OverSeasServTxn = ROW.OverseasServTxn
        End If

        pur.purchaseNotes = ROW.Notes

        Dim msg As String = ""

        If My.Application.DataCon.CheckPurchasesDuplicate(pur, msg, UseTxnCode, ImporTID) Then
            If flags = DuplicateFlag.SkipAll Then 'Skip all dups
                CheckPurchase = False
            Else : With New frmDupMsg
                    .SetMsg(msg, pur.InvoiceNo, pur.purchaseDesc, FormatCurrPS(pur.grossAmt), FormatCurrPS(pur.netAmt), FormatDt(pur.invDate), FormatCurrPS(pur.RecVAT), FormatCurrPS(pur.NonRecVAT), False)
                    .ShowDialog()
                    If .Cancelled Then
                        flags = DuplicateFlag.Cancel
                        CheckPurchase = False
                    ElseIf .Skip AndAlso .AppAll Then
                        flags = DuplicateFlag.SkipAll
                        CheckPurchase = False
                    ElseIf .Skip AndAlso Not .AppAll Then
                        flags = DuplicateFlag.Skip
                        CheckPurchase = False
                    ElseIf .Ignore AndAlso .AppAll Then
                        flags = DuplicateFlag.DuplicateAll
                        CheckPurchase = True
                    ElseIf .Ignore AndAlso Not .AppAll Then
                        flags = DuplicateFlag.Duplicate
                        CheckPurchase = True
                    End If
                    .Dispose()
                End With
            End If
        End If

    End Function

    ''' <summary>
    ''' Upper-cases a transaction code and replaces it with its ACol mapping when one exists. An
    ''' unmapped code, or any code when ACol is empty, comes back upper-cased only.
    ''' </summary>
    Function ConvertKey(ByVal S As String) As String
        ConvertKey = UCase(S)
        If ACol.ContainsKey(ConvertKey) Then
            ConvertKey = ACol(ConvertKey)
        End If

    End Function

    ''' <summary>
    ''' A case-insensitive membership test against VKey; codes that are not keys give False.
    ''' </summary>
    Function ValidKey(ByVal S As String) As Boolean
        ValidKey = False
        Dim KK As String = UCase(S)
        If VKey.ContainsKey(KK) Then
            ValidKey = True
        End If
    End Function

End Class
