''' <summary>
''' Imports VAT registration records from a CSV or spreadsheet file in two stages. ValidateData2013
''' opens the file and hands its delimited data to GetData2013, which turns each row into a
''' VATRegRow with GetRow2013 and checks it with Validate2013, collecting failures as exceptions
''' that are shown in a list dialog. Only when the error count stays zero are the accepted rows kept
''' in Rows, with their count in the inherited RC. ImportData must run after that: it walks Rows to
''' update or insert each registration and its sender. LoadFormats2013 supplies the header texts
''' that map file columns to the keys GetCellData reads.
''' </summary>
Friend Class cVATReg
    Inherits cImportBase

    Public HasErrors As Boolean
    Public ErrMsg As New System.Text.StringBuilder
    ''' <summary>
    ''' Set by ValidateData2013 only after a pass with no errors; ImportData reads entries 0 to
    ''' RC-1, so Rows and RC must come from the same validation run.
    ''' </summary>
    Public Rows() As VATRegRow  'Proccessed data in Here

    Protected Overrides ReadOnly Property SectionName As String
        Get
            Return "VATRegs"
        End Get
    End Property

    Protected Overrides ReadOnly Property SrchTxt As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the column map from scratch: DC is reset and Keys is replaced, so repeated loads
    ''' don't pile up entries. In each AddFrmt call the first text is the key that GetRow2013 reads
    ''' through GetCellData, and the rest are accepted header spellings. For example, a column
    ''' headed "VAT Reg" or "Vat Reg No" resolves to key VRN.
    ''' </summary>
    Protected Overrides Sub LoadFormats2013()
        DC = 0
        Keys = New Microsoft.VisualBasic.Collection
        AddFrmt(DCols, DC, Keys, "CompanyName", "Company Name")
        AddFrmt(DCols, DC, Keys, "ContactTitle", "Contact Title", "Title")
        AddFrmt(DCols, DC, Keys, "ContactForename1", "Contact Forename 1", "Contact Forename", "Forename 1", "Forename")
        AddFrmt(DCols, DC, Keys, "ContactForename2", "Contact Forename 2", "Forename 2")
        AddFrmt(DCols, DC, Keys, "ContactSurname", "Contact Surname", "Surname")
        AddFrmt(DCols, DC, Keys, "ContactPhoneNo", "Contact Phone No", "Phone No")
        AddFrmt(DCols, DC, Keys, "Address1", "Address 1", "Company Address 1")
        AddFrmt(DCols, DC, Keys, "Address2", "Address 2", "Company Address 2")
        AddFrmt(DCols, DC, Keys, "Address3", "Address 3", "Company Address 3")
        AddFrmt(DCols, DC, Keys, "Address4", "Address 4", "Company Address 4")
        AddFrmt(DCols, DC, Keys, "Postcode", "Postcode", "Company Postcode")
        AddFrmt(DCols, DC, Keys, "VRN", "VRN", "VAT Registration", "VAT Reg", "Vat Reg No", "VAT Registration No")
        AddFrmt(DCols, DC, Keys, "ImportFileLocation", "Import File Location")
        AddFrmt(DCols, DC, Keys, "PrinciplePlaceofBusiness", "Principle Place of Business")
        AddFrmt(DCols, DC, Keys, "FlatRateScheme", "Flat Rate Scheme")
        AddFrmt(DCols, DC, Keys, "CashAccounting", "Cash Accounting")
        AddFrmt(DCols, DC, Keys, "RetailsSchemes", "Retails Schemes")
        AddFrmt(DCols, DC, Keys, "MarginsSchemes", "Margins Schemes")
        AddFrmt(DCols, DC, Keys, "PartialExemption", "Partial Exemption")
        AddFrmt(DCols, DC, Keys, "GoldSpecialAccountingScheme", "Gold Special Accounting Scheme")
        AddFrmt(DCols, DC, Keys, "ReportingPeriod", "Reporting Period")
        AddFrmt(DCols, DC, Keys, "StartMonth", "Start Month")
        AddFrmt(DCols, DC, Keys, "SenderName", "Sender Name")
    End Sub

    ''' <summary>
    ''' Returns True only when every parsed row passed validation. On failure the errors are shown
    ''' modally, the result stays False and Rows keeps whatever it held before.
    ''' </summary>
    Public Function ValidateData2013(File As String) As Boolean
        ValidateData2013 = False
        Dim NC, NB, F As String
        Dim NoRec As Long
        Dim ItemRows() As VATRegRow = Nothing

        Dim ErrorCount As Integer
        Dim Errs() As Exceptions = Nothing
        Dim SubFromFile As Boolean
        Dim colsForm As New frmColHdrs
        Dim ExcFrm As New frmExc
        Dim I As Integer
        Dim Errlst As System.Windows.Forms.ListViewItem

        ' CSV input keeps the configured delimiter. The spreadsheet branch below switches Delim to
        ' a tab, because GetData2013 then parses the file path returned in NB as tab-delimited
        ' text.
        Dim Delim As String = CSVDelimter

        InitPB(True)

        NC = ""
        NB = ""
        F = ""
        ' Resets the inherited row count before parsing. ImportData later loops on this same RC.
        RC = 0

        ' Lets the form repaint the freshly initialised progress display before the file load
        ' blocks the UI thread.
        System.Windows.Forms.Application.DoEvents()


        If IsCSV(File) Then
            SubFromFile = _LoadCSVColsHdr(File, NB, NoRec, CSVDelimter, False, "", False, "")
        Else
            SubFromFile = _LoadSSColsHdr(File, NB, NoRec, "", False, "", True)
            Delim = vbTab
        End If


        IncPB()
        IncPB()

        ' GetData2013 is called with ShowCapt False, so error IDs carry only the line number, and
        ' with ResetEC True, so ErrorCount starts at zero for this run.
        If SubFromFile Then
            'Main VAT Registration import

            GetData2013(NB, ItemRows, RC, Errs, ErrorCount, NoRec, False, True, Delim)
            IncPB()

            ' Any error, including the "No Records" exception GetData2013 adds for an empty file,
            ' blocks the import. The whole list is shown and Rows is left untouched.
            If ErrorCount > 0 Then
                ExcFrm.Text = "   VAT Registrations"
                ExcFrm.lvExcs.Items.Clear()
                For I = 0 To ErrorCount - 1
                    ' Each exception becomes one list row: R is the identifier GetID built, and
                    ' Msg is the error text in the second column.
                    Errlst = ExcFrm.lvExcs.Items.Add(Errs(I).R)
                    Errlst.Text = Errs(I).R
                    Errlst.SubItems.Add(Errs(I).Msg)
                    Errlst = Nothing
                Next
                ExcFrm.ShowDialog()
            Else

                Rows = ItemRows
                ValidateData2013 = True
            End If


        End If

        ExcFrm.Dispose()
        colsForm.Dispose()
        Keys = Nothing
        ' A non-CSV NB is the tab-delimited file produced from the spreadsheet and is deleted once
        ' parsing is done. A CSV path is left in place.
        If Not IsCSV(NB) Then
            If My.Computer.FileSystem.FileExists(NB) Then
                My.Computer.FileSystem.DeleteFile(NB)
            End If
        End If

    End Function

    ''' <summary>
    ''' Streams file N record by record with TextFieldParser. Each row that passes Validate2013 is
    ''' appended to R and counted in RC. A failing row adds to E and EC and makes the result False,
    ''' but parsing carries on, so every bad row is reported in one pass. Any runtime error closes
    ''' the parser and is re-raised with its original number, source and description.
    ''' </summary>
    Private Function GetData2013(ByRef N As String, ByRef R() As VATRegRow, ByRef RC As Integer, ByRef E() As cImportBase.Exceptions, ByRef EC As Integer, ByVal NR As Long, Optional ShowCapt As Boolean = True, Optional ResetEC As Boolean = True, Optional ByVal Del As String = ",") As Boolean
        On Error GoTo L0
        GetData2013 = True

        Dim PB As Integer
        RC = 0
        If ResetEC Then EC = 0
        Dim ItemRow As VATRegRow
        Dim StRow As Integer
        Dim SenderTypes As System.Collections.Generic.Dictionary(Of String, String)


        Dim Cnt As New FileIO.TextFieldParser(N)
        StRow = NR
        Cnt.TextFieldType = FileIO.FieldType.Delimited
        Cnt.SetDelimiters(Del)
        Dim Flds() As String

        ' The sender-type list is fetched once per file rather than once per row, then passed to
        ' each Validate2013 call.
        SenderTypes = DropDownData.GetDDTypes("SenderType")

        ' The first record is read and discarded as the header row. For an empty file the loop
        ' below is skipped and only the "No Records" check runs.
        If Not Cnt.EndOfData Then
            'With at row 1 look to last row
            Flds = Cnt.ReadFields()
        End If
        Lbl.Text = "Validation: VAT Registration"
        Lbl.Refresh()

        Dim ItemDaMu As Boolean = False
        While Not Cnt.EndOfData
            Lbl.Refresh()

            PB = Cnt.LineNumber
            Flds = Cnt.ReadFields()
            ' Rows that ValidRow rejects are skipped without raising an exception and are not
            ' counted.
            If ValidRow(Flds) Then
                Lbl.Text = "Validation: VAT Registration: Record - " & (RC + 1)
                Lbl.Refresh()
                ItemRow = GetRow2013(Flds)
                If Validate2013(ItemRow, PB, E, EC, ShowCapt, SenderTypes) Then
                    ' R grows one slot at a time so it always holds exactly RC entries. With RC =
                    ' 2, R is resized to indices 0 to 2 and the third row goes into index 2.
                    ReDim Preserve R(RC)
                    R(RC) = ItemRow
                    RC += 1
                Else
                    GetData2013 = False
                    'We have Errors.
                End If

            End If
            IncPB()
        End While

        ' A file with no data rows and no errors still gets one exception, so ValidateData2013
        ' fails instead of reporting an import of nothing.
        If EC = 0 And RC = 0 Then
            AddExc(E, EC, "0", "No Records To Be Submitted", "")
        End If
        Cnt.Close()
        Exit Function
' The parser is closed first to release the file. Err's number, source and description are then
' copied, because Clear wipes them, and raised again to the caller.
L0:
        If Not Cnt Is Nothing Then
            Cnt.Close()
            Cnt = Nothing
        End If
        Dim ErrNum As Integer = Microsoft.VisualBasic.Err.Number
        Dim ErrDesc As String = Microsoft.VisualBasic.Err.Description
        Dim Native As String = Microsoft.VisualBasic.Err.Source
        Microsoft.VisualBasic.Err.Clear()
        Microsoft.VisualBasic.Err.Raise(ErrNum, Native, ErrDesc)

    End Function

    ''' <summary>
    ''' Builds one row by column key rather than by position, so the column order in the file does
    ''' not matter. All values stay as text and vrID is left at 0 for Validate2013 to fill in.
    ''' </summary>
    Private Function GetRow2013(ByVal Flds() As String) As VATRegRow
        Dim hasDec As Boolean = False
        Dim Sales As Decimal = 0
        Dim hasDecP As Boolean = False
        Dim Purchases As Decimal = 0

        GetRow2013.CompanyName = GetCellData(Flds, "CompanyName", False)
        GetRow2013.ContactTitle = GetCellData(Flds, "ContactTitle", False)
        GetRow2013.ContactForename1 = GetCellData(Flds, "ContactForename1", False)
        GetRow2013.ContactForename2 = GetCellData(Flds, "ContactForename2", False)
        GetRow2013.ContactSurname = GetCellData(Flds, "ContactSurname", False)
        GetRow2013.ContactPhoneNo = GetCellData(Flds, "ContactPhoneNo", False)
        GetRow2013.Address1 = GetCellData(Flds, "Address1", False)
        GetRow2013.Address2 = GetCellData(Flds, "Address2", False)
        GetRow2013.Address3 = GetCellData(Flds, "Address3", False)
        GetRow2013.Address4 = GetCellData(Flds, "Address4", False)
        ' The postcode is upper-cased here, so every later check and save sees the upper-case
        ' form.
        GetRow2013.Postcode = UCase(GetCellData(Flds, "Postcode", False))
        GetRow2013.VRN = GetCellData(Flds, "VRN", False)
        GetRow2013.ImportFileLocation = GetCellData(Flds, "ImportFileLocation", False)
        GetRow2013.PrinciplePlaceofBusiness = GetCellData(Flds, "PrinciplePlaceofBusiness", False)
        GetRow2013.FlatRateScheme = GetCellData(Flds, "FlatRateScheme", False)
        GetRow2013.CashAccounting = GetCellData(Flds, "CashAccounting", False)
        GetRow2013.RetailsSchemes = GetCellData(Flds, "RetailsSchemes", False)
        GetRow2013.MarginsSchemes = GetCellData(Flds, "MarginsSchemes", False)
        GetRow2013.PartialExemption = GetCellData(Flds, "PartialExemption", False)
        GetRow2013.GoldSpecialAccountingScheme = GetCellData(Flds, "GoldSpecialAccountingScheme", False)
        ' The reporting period passes through ProcRP first, and the start-month rule depends on
        ' that result. When the period comes out as "M", StartMonth is forced to "1" whatever the
        ' file holds. Any other period takes StartMonth from the file.
        GetRow2013.ReportingPeriod = ProcRP(GetCellData(Flds, "ReportingPeriod", False))
        If GetRow2013.ReportingPeriod = "M" Then
            GetRow2013.StartMonth = "1"
        Else
            GetRow2013.StartMonth = GetCellData(Flds, "StartMonth", False)
        End If

        GetRow2013.SenderName = GetCellData(Flds, "SenderName", False)

    End Function

    ''' <summary>
    ''' Runs every check instead of stopping at the first failure, so one row can add several
    ''' exceptions, and the result is False if any check fails. R is ByRef because vrID is filled in
    ''' here from the VRN lookup, and ImportData later uses that ID to choose between update and
    ''' insert.
    ''' </summary>
    Private Function Validate2013(ByRef R As VATRegRow, ByRef Ri As Integer, ByRef E() As Exceptions, ByRef EC As Integer, ByVal SF As Boolean, ByVal STyp As System.Collections.Generic.Dictionary(Of String, String)) As Boolean
        Validate2013 = True

        'Ideally need to validate VAT Reg No alongside Vat Reg Id but dont think its 
        'required right now.
        'May be added at a later date, but we will need a VAT Reg No in order to
        'uniquely identify a VAT Registration otherwise we could have a duplicate 
        'Company Name.
        'If it was blatently clear that a compaines VAT Reg No did not change then 
        'we could rely on the Registration ID, but as that may not be the case it 
        'should be read as using VAT Reg as unique id.

        If Trim(R.VRN) = "" Then
            AddExc(E, EC, GetID(SF, R, Ri), "Missing [VAT Reg No]", "")
            Validate2013 = False
        Else
            ' The looked-up ID is stored on the row, and it decides which Company Name rule
            ' applies below.
            R.vrID = Trim(My.Application.DataCon.GetvrIDforVRN(R.VRN))
        End If

        ' When VRN is blank no lookup happens and vrID stays 0, so the row is treated as new and
        ' must also supply a Company Name.
        If Not R.vrID > 0 Then
            'Doesnt Exist
            If Trim(R.CompanyName) = "" Then
                AddExc(E, EC, GetID(SF, R, Ri), "Missing [Company Name]", "")
                Validate2013 = False
            ElseIf R.CompanyName.Length > 50 Then
                AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Company Name]", "")
                Validate2013 = False
            End If
        Else
            'Exists
            If Len(R.CompanyName) > 50 Then
                AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Company Name]", "")
                Validate2013 = False
            End If
        End If

        ' The free-text fields below share a 50-character limit. A blank field always passes these
        ' length checks.
        If Len(R.PrinciplePlaceofBusiness) > 50 Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Principle Place of Business]", "")
            Validate2013 = False
        End If

        If Len(R.Address1) > 50 Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Company Address 1]", "")
            Validate2013 = False
        End If

        If Len(R.Address2) > 50 Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Company Address 2]", "")
            Validate2013 = False
        End If

        If Len(R.Address3) > 50 Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Company Address 3]", "")
            Validate2013 = False
        End If

        If Len(R.Address4) > 50 Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Company Address 4]", "")
            Validate2013 = False
        End If

        If Len(R.Postcode) > 50 Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Company Postcode]", "")
            Validate2013 = False
        End If

        ' The contact fields are checked by the shared validators whatever the registration's
        ' status, so the rules ValidTitle, ValidFore, ValidSur and ValidTelno enforce also apply
        ' to blank cells.
        If Not ValidTitle(R.ContactTitle) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Contact Title]", "")
            Validate2013 = False
        End If

        If Not ValidFore(R.ContactForename1) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Contact Forename 1]", "")
            Validate2013 = False
        End If

        If Not ValidFore(R.ContactForename2) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Contact Forename 2]", "")
            Validate2013 = False
        End If

        If Not ValidSur(R.ContactSurname) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Contact Surname]", "")
            Validate2013 = False
        End If

        If Not ValidTelno(R.ContactPhoneNo) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Contact Telephone Number]", "")
            Validate2013 = False
        End If

        ' All six scheme flags must pass validYesNo, because ImportData converts them to Boolean
        ' with RTI.SToB.
        If Not validYesNo(R.FlatRateScheme) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Flat Rate Scheme]", "")
            Validate2013 = False
        End If

        If Not validYesNo(R.CashAccounting) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Cash Accounting]", "")
            Validate2013 = False
        End If

        If Not validYesNo(R.RetailsSchemes) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Retails Schemes]", "")
            Validate2013 = False
        End If

        If Not validYesNo(R.MarginsSchemes) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Margins Schemes]", "")
            Validate2013 = False
        End If

        If Not validYesNo(R.PartialExemption) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Partial Exemption]", "")
            Validate2013 = False
        End If

        If Not validYesNo(R.GoldSpecialAccountingScheme) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Gold Special Accounting Scheme]", "")
            Validate2013 = False
        End If

        If Not ValidReportingPeriod(R.ReportingPeriod) Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Reporting Period]", "")
            Validate2013 = False
        End If

        ' A period of "O" or blank needs no start month, and "M" never reaches this error because
        ' GetRow2013 has already set StartMonth to "1". Any other non-blank period with a blank
        ' StartMonth is rejected.
        If R.ReportingPeriod <> "O" And R.ReportingPeriod <> "" And R.StartMonth = "" Then
            AddExc(E, EC, GetID(SF, R, Ri), "[Start Month] is required if [Reporting Period] is suppplied and [Reporting Period] is not other", "")
            Validate2013 = False
        End If

        ' The reverse case: a start month supplied without any reporting period is rejected.
        If R.StartMonth <> "" AndAlso R.ReportingPeriod = "" Then
            AddExc(E, EC, GetID(SF, R, Ri), "If [Start Month] is supplied [Reporting Period] is required", "")
            Validate2013 = False
        End If

        ' ValidStartMonth receives the period as well, because which months are acceptable depends
        ' on it.
        If Not ValidStartMonth(R.StartMonth, R.ReportingPeriod) Then
            AddExc(E, EC, GetID(SF, R, Ri), "An Invalid [Start Month] has been entered", "")
            Validate2013 = False
        End If

        If Len(R.SenderName) > 50 Then
            AddExc(E, EC, GetID(SF, R, Ri), "Invalid [Sender Name]", "")
            Validate2013 = False
        End If

    End Function

    Public Function GetID(ByVal SF As Boolean, ByVal R As VATRegRow, ByVal Ri As Integer) As String
        GetID = Ri
        If SF Then
            If R.VRN <> "" Then GetID = GetID & ": " & R.VRN
        End If
    End Function

    ''' <summary>
    ''' Writes each validated row to the data store and returns True only if the loop finishes. The
    ''' stored registration is fetched by vrID, and rows with a positive vrID count toward UPD while
    ''' the rest count toward Ins. Only non-blank cells overwrite fields, so blank cells keep
    ''' existing values. An exception stops the loop, shows its message and returns False, and rows
    ''' already passed to SaveVATReg are not undone here.
    ''' </summary>
    Public Function ImportData(ByRef NoRecs As Long, ByVal filename As String, ByRef UPD As Long, ByRef Ins As Long) As Boolean
        Dim VD As LandaVio.VATReg
        Dim vatRegistration As Boolean = False
        Dim SenderID, I As Long

        UPD = 0
        Ins = 0
        NoRecs = 0

        Try
            Lbl.Text = "Importing Data"
            InitPBRC()

            For I = 0 To RC - 1
                ' GetVATReg is called even when vrID is 0, and the returned record is filled in
                ' and saved the same way as an existing one.
                VD = My.Application.DataCon.GetVATReg(Rows(I).vrID)

                If Rows(I).vrID > 0 Then
                    UPD += 1
                Else
                    Ins += 1
                End If

                If Rows(I).CompanyName <> "" Then VD.CompanyName = Rows(I).CompanyName
                If Rows(I).ContactTitle <> "" Then VD.ContactTtl = Rows(I).ContactTitle
                If Rows(I).ContactForename1 <> "" Then VD.ContactFore1 = Rows(I).ContactForename1
                If Rows(I).ContactForename2 <> "" Then VD.ContactFore2 = Rows(I).ContactForename2
                If Rows(I).ContactSurname <> "" Then VD.ContactSur = Rows(I).ContactSurname
                If Rows(I).ContactPhoneNo <> "" Then VD.contactTelNo = Rows(I).ContactPhoneNo

                If Rows(I).Address1 <> "" Then VD.CompanyAddress1 = Rows(I).Address1
                If Rows(I).Address2 <> "" Then VD.CompanyAddress2 = Rows(I).Address2
                If Rows(I).Address3 <> "" Then VD.CompanyAddress3 = Rows(I).Address3
                If Rows(I).Address4 <> "" Then VD.CompanyAddress4 = Rows(I).Address4
                If Rows(I).Postcode <> "" Then VD.CompanyPostcode = Rows(I).Postcode

                If Rows(I).VRN <> "" Then VD.VRN = Rows(I).VRN

                If Rows(I).ImportFileLocation <> "" Then VD.ImpFileLoc = Rows(I).ImportFileLocation
                If Rows(I).PrinciplePlaceofBusiness <> "" Then VD.encPrincPlaceOfBus = Rows(I).PrinciplePlaceofBusiness

                ' The yes/no text already checked by validYesNo is converted to Boolean with
                ' RTI.SToB. A blank cell leaves the stored flag as it was.
                If Rows(I).FlatRateScheme <> "" Then VD.flatRate = RTI.SToB(Rows(I).FlatRateScheme)
                If Rows(I).CashAccounting <> "" Then VD.cashAcc = RTI.SToB(Rows(I).CashAccounting)
                If Rows(I).RetailsSchemes <> "" Then VD.retailSchm = RTI.SToB(Rows(I).RetailsSchemes)
                If Rows(I).MarginsSchemes <> "" Then VD.marginSchm = RTI.SToB(Rows(I).MarginsSchemes)
                If Rows(I).PartialExemption <> "" Then VD.partialExmpt = RTI.SToB(Rows(I).PartialExemption)
                If Rows(I).GoldSpecialAccountingScheme <> "" Then VD.goldSpecAccShm = RTI.SToB(Rows(I).GoldSpecialAccountingScheme)

                If Rows(I).ReportingPeriod <> "" Then VD.ReportPeriod = Rows(I).ReportingPeriod
                If Rows(I).StartMonth <> "" Then VD.StartMonth = Rows(I).StartMonth

                ' The sender is matched by name. When no positive ID is found, the record returned
                ' for that ID is given the name. It is then saved, and its sndrID links the
                ' registration to the sender.
                If Rows(I).SenderName <> "" Then
                    SenderID = My.Application.DataCon.GetSndrIDForSenderName(Rows(I).SenderName)
                    Dim Sender As LandaVio.SenderRec

                    Sender = My.Application.DataCon.GetSenderRec(SenderID, False)
                    If Not SenderID > 0 Then
                        Sender.SenderName = Rows(I).SenderName
                    End If

                    My.Application.DataCon.SaveSenderRec(Sender, False)
                    VD.sndrID = Sender.sndrID
                End If

                My.Application.DataCon.SaveVATReg(VD, False)

                ' NoRecs counts only rows that reached SaveVATReg without an exception, so on
                ' failure it shows how far the loop got.
                IncPB()
                NoRecs += 1
            Next

            vatRegistration = True

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return vatRegistration


    End Function

    ''' <summary>
    ''' One parsed row. Every field is text exactly as read from the file except vrID, which
    ''' Validate2013 sets from the VRN lookup and which stays 0 for a registration not yet on
    ''' record.
    ''' </summary>
    Public Structure VATRegRow
        Public vrID As Long
        Public CompanyName As String
        Public ContactTitle As String
        Public ContactForename1 As String
        Public ContactForename2 As String
        Public ContactSurname As String
        Public ContactPhoneNo As String
        Public Address1 As String
        Public Address2 As String
        Public Address3 As String
        Public Address4 As String
        Public Postcode As String
        Public VRN As String
        Public ImportFileLocation As String
        Public PrinciplePlaceofBusiness As String
        Public FlatRateScheme As String
        Public CashAccounting As String
        Public RetailsSchemes As String
        Public MarginsSchemes As String
        Public PartialExemption As String
        Public GoldSpecialAccountingScheme As String
        Public ReportingPeriod As String
        Public StartMonth As String
        Public SenderName As String

    End Structure

End Class
