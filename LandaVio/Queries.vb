''' <summary>
''' Holds SQL statements as constant strings, grouped by task, in Access-style SQL (DELETE *, IIf,
''' True/False literals) with positional ? placeholders, written [?] in a few, that must be bound in
''' the order they appear. Several conventions run across the groups: a Sales or Purchases row whose
''' vatRetID is Null or 0 counts as not yet allocated to a return, and a sender whose IsDeleted is
''' Null or False counts as live. New rows get their key from GETIDENTITY run after the insert.
''' GetTxnCodes loads transaction code data embedded in the assembly, and StatFlag and ResData carry
''' status and response values.
''' </summary>
Public Module Queries
#Region "Select"
    Public Const GETVATREG As String = "SELECT VatRegs.* FROM VatRegs WHERE (((VatRegs.vrID)=?));"
    Public Const GETVATREGFORSUB As String = "SELECT VatRegs.*, Senders.* FROM VatRegs LEFT JOIN Senders ON VatRegs.sndrID = Senders.sndrID WHERE VatRegs.vrID=?;"
    ''' <summary>
    ''' Returns nothing for a soft-deleted sender even when the ID exists, because a Null IsDeleted
    ''' is treated the same as False.
    ''' </summary>
    Public Const GETSENDER As String = "SELECT Senders.* FROM Senders WHERE Senders.sndrID=? AND (Senders.IsDeleted=False OR Senders.IsDeleted IS NULL);"
    Public Const GETVRIDFORVRN As String = "SELECT VatRegs.vrID, VatRegs.cashAcc FROM VatRegs WHERE (((VatRegs.VRN)=?));"
    Public Const GETVRECSFORVRN As String = "SELECT VatRegs.vrID, VatRegs.EncBranchCode, VatRegs.EncBranchPostCode, VatRegs.EncContactTtl, VatRegs.EncContactFore1, VatRegs.EncContactFore2, VatRegs.EncContactSur, VatRegs.EnccontactTelNo, Senders.EncSenderPassword, Senders.EncSenderID, Senders.EncSenderType FROM VatRegs LEFT JOIN Senders ON VatRegs.sndrID = Senders.sndrID WHERE (((VatRegs.VRN)=?));"
    ''' <summary>
    ''' Only live senders are listed, sorted by name; the sender ID is not selected, so rows are
    ''' identified by name or ExtRef.
    ''' </summary>
    Public Const GETTSENDERS As String = "SELECT S.SenderName, S.HMRCAuth, S.ExtRef FROM Senders S WHERE (S.IsDeleted=False OR S.IsDeleted IS NULL) ORDER BY S.SenderName ASC;"
    Public Const GetNoVatReg As String = "SELECT COUNT(*) As NoRec FROM VatRegs"
    Public Const GetFirstVatReg As String = "SELECT VatRegs.* FROM VatRegs"
    Public Const GetNoVatRegForSender As String = "SELECT COUNT(*) As NoRec FROM VatRegs WHERE VatRegs.sndrID=?"
    Public Const GetNoSubsForSender As String = "SELECT COUNT(*) As NoRec FROM Submission WHERE Submission.sndrID=?"
    Public Const GetVRIDForSndr As String = "SELECT vrID FROM VatRegs WHERE VatRegs.sndrID=?"
    ''' <summary>
    ''' Counts Sales rows from one import that already point at a real return (vatRetID above 0); a
    ''' Null or 0 vatRetID is not counted.
    ''' </summary>
    Public Const GetNoImportedAlloceSales As String = "SELECT COUNT(*) As NoRec FROM Sales S WHERE (NOT S.vatRetID IS NULL) AND S.vatRetID>0 AND S.ImportID=?;"
    Public Const GetNoImportedAllocePurchases As String = "SELECT COUNT(*) As NoRec FROM Purchases P WHERE (NOT P.vatRetID IS NULL) AND P.vatRetID>0 AND P.ImportID=?;"
    ''' <summary>
    ''' The inner join means a return is counted only if it is flagged submitted and also has at
    ''' least one Submission row.
    ''' </summary>
    Public Const GetNoImportedSubmittedVRs As String = "SELECT COUNT(*) As NoRec FROM VATReturns R INNER JOIN submission S ON S.vatRetID = R.vatRetID WHERE R.IsSubmitted=True AND R.ImportID=?;"
    Public Const GETVATRET As String = "SELECT VATReturns.* FROM VATReturns WHERE (((VATReturns.vatRetID)=?));"
    ''' <summary>
    ''' Bind the registration ID first, then a date compared with periodStartDate, then one compared
    ''' with periodEndDate. If the same date, say 15 Feb, goes in both, a return running 1 Jan to 31
    ''' Mar matches. Submitted returns are never returned.
    ''' </summary>
    Public Const GETVATRETFORLINKING As String = "SELECT RT.* FROM VATReturns RT WHERE RT.vatRegistrationID=? AND RT.periodStartDate<=? AND RT.periodEndDate>=? AND (RT.IsSubmitted=False OR RT.IsSubmitted IS NULL);"
    Public Const GETSALES As String = "SELECT Sales.* FROM Sales WHERE (((Sales.SalesID)=?));"
    Public Const GETPURCHASES As String = "SELECT Purchases.* FROM Purchases WHERE (((Purchases.PurchaseID)=?));"
    Public Const GETTXNCODE As String = "SELECT TxnCodes.* FROM TxnCodes WHERE (((TxnCodes.tcID)=?));"
    Public Const GETTXNCODEONREF As String = "SELECT TxnCodes.* FROM TxnCodes WHERE (((TxnCodes.tcRef)=?));"
    Public Const GETSUBMISSION As String = "SELECT Submission.* FROM Submission WHERE (((Submission.subID)=?));"
    ''' <summary>
    ''' Matches the exact period boundaries, unlike GETVATRETFORLINKING, so it finds a return for
    ''' the same registration and period whether or not it was submitted.
    ''' </summary>
    Public Const GETEXISTVATRET As String = "SELECT RT.vatRetID FROM VATReturns RT WHERE RT.vatRegistrationID=? AND RT.periodStartDate=? AND RT.periodEndDate=?;"
#End Region
#Region "Delete"
    Public Const DELETEVATREG As String = "DELETE * FROM VatRegs WHERE (((VatRegs.vrID)=?));"
    ''' <summary>
    ''' Soft delete: the row stays and is hidden from GETSENDER and GETTSENDERS;
    ''' DELETESENDER_REMOVEREC removes it outright.
    ''' </summary>
    Public Const DELETESENDER_SETFLAG As String = "UPDATE Senders SET IsDeleted =True WHERE (((Senders.sndrID)=?));"
    Public Const DELETESENDER_REMOVEREC As String = "DELETE * FROM Senders WHERE (((Senders.sndrID)=?));"
    ''' <summary>
    ''' Keyed on ExtRef rather than sndrID, so every sender row sharing that ExtRef is removed.
    ''' </summary>
    Public Const DELETESENDER_REMOVEREC_EXTREF As String = "DELETE * FROM Senders WHERE (((Senders.ExtRef)=?));"
    Public Const DELETESENDER_SETFLAG_EXTREF As String = "UPDATE Senders SET IsDeleted =True WHERE (((Senders.ExtRef)=?));"
    Public Const DELETESUBMISSION As String = "DELETE * FROM Submission WHERE (((Submission.subID)=?));"
    Public Const DELETEVATRET As String = "DELETE * FROM VATReturns WHERE (((VATReturns.vatRetID)=?));"
    Public Const DELETEVATRETSUB As String = "DELETE * FROM Submission WHERE (((Submission.vatRetID)=?));"
    ''' <summary>
    ''' Sets the return link of each sale on the given return to Null, which puts those rows back in
    ''' the unallocated pool read by ALLOCSALES and EARLIESTSALESDATE.
    ''' </summary>
    Public Const UNLINKSALES As String = "UPDATE Sales SET Sales.vatRetID=NULL WHERE Sales.vatRetID=?;"
    Public Const UNLINKPURCHASE As String = "UPDATE Purchases SET Purchases.vatRetID=NULL WHERE Purchases.vatRetID=?;"
    Public Const DELETESALES As String = "DELETE * FROM Sales WHERE (((Sales.SalesID)=?));"
    Public Const DELETEPURCHASES As String = "DELETE * FROM Purchases WHERE (((Purchases.PurchaseID)=?));"
#End Region
#Region "Object IDs"
    Public Const GETIDENTITY As String = "SELECT @@IDENTITY AS ID"
    Public Const GETVATREGFORRET As String = "SELECT RG.* FROM VatRegs RG INNER JOIN VATReturns RT ON RG.vrID=RT.vatRegistrationID  WHERE (((RT.vatRetID)=?));"
    ''' <summary>
    ''' Parameter order is the return ID to stamp, then the cut-off date, then the registration ID.
    ''' Only unallocated rows on or before the cut-off are claimed, so rows already on another
    ''' return keep their link.
    ''' </summary>
    Public Const ALLOCPURCHASES As String = "UPDATE Purchases SET Purchases.vatRetID = ? WHERE (Purchases.vatRetID Is Null OR Purchases.vatRetID=0) AND Purchases.invDate<=? AND Purchases.vatRegID=?;"
    Public Const ALLOCSALES As String = "UPDATE Sales SET Sales.vatRetID = ? WHERE (Sales.vatRetID Is Null OR Sales.vatRetID=0) AND Sales.invDate<=? AND Sales.vatRegID=?;"
    ''' <summary>
    ''' Same as ALLOCPURCHASES but the cut-off is compared with the payment date instead of the
    ''' invoice date.
    ''' </summary>
    Public Const ALLOCPURCHASES_CASHACC As String = "UPDATE Purchases SET Purchases.vatRetID = ? WHERE (Purchases.vatRetID Is Null OR Purchases.vatRetID=0) AND Purchases.PaytDate<=? AND Purchases.vatRegID=?;"
    Public Const ALLOCSALES_CASHACC As String = "UPDATE Sales SET Sales.vatRetID = ? WHERE (Sales.vatRetID Is Null OR Sales.vatRetID=0) AND Sales.PaytDate<=? AND Sales.vatRegID=?;"
    ''' <summary>
    ''' Min over unallocated rows only; with none left the aggregate comes back as Null rather than
    ''' an empty result.
    ''' </summary>
    Public Const EARLIESTSALESDATE As String = "SELECT Min(S.invDate) AS VATDate FROM Sales S WHERE S.vatRegID=? AND (S.vatRetID=0 OR S.vatRetID Is Null);"
    Public Const EARLIESTPURCHASEDATE As String = "SELECT Min(P.invDate) AS VATDate FROM Purchases P WHERE P.vatRegID=? AND (P.vatRetID=0 OR P.vatRetID Is Null);"
    ''' <summary>
    ''' A row without a payment date falls back to its invoice date, so a sale invoiced 10 Mar with
    ''' no PaytDate counts as 10 Mar, while one invoiced 10 Mar and paid 2 Apr counts as 2 Apr.
    ''' </summary>
    Public Const EARLIESTSALESDATE_CASHACC As String = "SELECT Min(IIf(IsNull([PaytDate]),[invDate],[PaytDate])) AS VATDate FROM Sales S WHERE S.vatRegID=? AND (S.vatRetID=0 OR S.vatRetID Is Null);"
    Public Const EARLIESTPURCHASEDATE_CASHACC As String = "SELECT Min(IIf(IsNull([PaytDate]),[invDate],[PaytDate])) AS VATDate FROM Purchases P WHERE P.vatRegID=? AND (P.vatRetID=0 OR P.vatRetID Is Null);"
#End Region
#Region "VAT Return Box Calculation"
    ''' <summary>
    ''' Reads the figures for one return together with the EC member state flag;
    ''' VRBOXCALCS_SALES_TXNCODE reads the same amounts with TxnCode in place of that flag.
    ''' </summary>
    Public Const VRBOXCALCS_SALES As String = "SELECT Sales.encVatAmt, Sales.encNetAmt, Sales.toECMbrState FROM Sales WHERE Sales.vatRetID=?;"
    ''' <summary>
    ''' Column order differs from VRBOXCALCS_PURCH_TXNCODE, so readers that go by position must
    ''' match the query they ran.
    ''' </summary>
    Public Const VRBOXCALCS_PURCH As String = "SELECT Purchases.toECMbrState, Purchases.encRecVAT, Purchases.encNetAmt, Purchases.OverSeasServTxn, Purchases.encNonRecVAT FROM Purchases WHERE Purchases.vatRetID=?;"
    Public Const VRBOXCALCS_SALES_TXNCODE As String = "SELECT Sales.encVatAmt, Sales.encNetAmt, Sales.TxnCode FROM Sales WHERE Sales.vatRetID=?;"
    Public Const VRBOXCALCS_PURCH_TXNCODE As String = "SELECT Purchases.encRecVAT, Purchases.encNonRecVAT, Purchases.encNetAmt, Purchases.TxnCode FROM Purchases WHERE Purchases.vatRetID=?;"
#End Region
#Region "Add Ins Lic"
    Public Const DELETEADDIN As String = "DELETE * FROM AddIns WHERE addInRef=?;"
    Public Const LISTADDINS As String = "SELECT addInRef FROM AddIns ORDER BY addInRef ASC;"
    ''' <summary>
    ''' Only addInRef is written, so any other AddIns columns take their defaults.
    ''' </summary>
    Public Const PUTADDIN As String = "INSERT INTO AddIns(addInRef) VALUES(?);"
    Public Const SELECTADDIN As String = "SELECT * FROM AddIns WHERE addInRef=?;"
    Public Const SELECTADDINS As String = "SELECT * FROM AddIns;"
#End Region
#Region "VAT Data Import Scheme"
    ''' <summary>
    ''' Both the empty string and Null are excluded, leaving only registrations that have an import
    ''' file location set.
    ''' </summary>
    Public Const VATREGIMPLOCS As String = "SELECT vrID, VRN, ImpFileLoc FROM VatRegs WHERE ImpFileLoc<>'' AND NOT ImpFileLoc IS NULL;"
#End Region
#Region "VAT Report Generation"
    ''' <summary>
    ''' The left join keeps a return even when its registration row is missing; those company and
    ''' VRN columns then come back Null.
    ''' </summary>
    Public Const VATRETDATA As String = "SELECT  RT.vatRetID, RG.CompanyName, RG.EncCompanyAddress1, RG.EncCompanyAddress2, RG.EncCompanyAddress3, RG.EncCompanyAddress4, RG.EncCompanyPostcode, RG.VRN, RT.periodStartDate, RT.periodEndDate, RT.returnDueDate, RT.encVATSales, RT.encActVATSales, RT.encAdjVATSales,  RT.encVATAquisitions, RT.encVATPurchases, RT.encActVATPurchases, RT.encAdjVATPurchases, RT.encVATNet, RT.encVATTotal, RT.enctotalSales, RT.enctotalPurchases, RT.enctotalSupplies, RT.enctotalAquisitions, RT.submittedDate, RT.IsSubmitted FROM VATReturns AS RT LEFT JOIN VatRegs AS RG ON RT.vatRegistrationID = RG.vrID WHERE RT.vatRetID=[?];"
    ''' <summary>
    ''' Bind the VRN first and the period key second; the inner join is needed because the filter is
    ''' on the registration's VRN.
    ''' </summary>
    Public Const VATRETDATAVRNANDKEY As String = "SELECT  RT.vatRetID, RG.CompanyName, RG.EncCompanyAddress1, RG.EncCompanyAddress2, RG.EncCompanyAddress3, RG.EncCompanyAddress4, RG.EncCompanyPostcode, RG.VRN, RT.periodStartDate, RT.periodEndDate, RT.returnDueDate,RT.encVATSales, RT.encActVATSales, RT.encAdjVATSales, RT.encVATAquisitions, RT.encVATPurchases, RT.encActVATPurchases, RT.encAdjVATPurchases, RT.encVATNet, RT.encVATTotal, RT.enctotalSales, RT.enctotalPurchases, RT.enctotalSupplies, RT.enctotalAquisitions, RT.submittedDate, RT.IsSubmitted FROM VATReturns AS RT INNER JOIN VatRegs AS RG ON RT.vatRegistrationID = RG.vrID WHERE RG.VRN=? AND RT.PeriodKey=?;"
#End Region
#Region "API SPECIFIC"
    'Invitation Fields
    'ID,vatRegID, SndrID, InvitationID
    Public Const API_RETDATA As String = "SELECT S.sndrID, RG.vrID, RG.VRN, S.EncARN, S.SenderName, RG.CompanyName, RT.encVATSales, RT.encAdjVATSales, RT.encActVATSales, RT.encVATAquisitions, RT.encVATTotal, RT.encVATPurchases, RT.encAdjVATPurchases, RT.encActVATPurchases, RT.encVATNet, RT.enctotalPurchases, RT.enctotalSupplies, RT.enctotalSales, RT.enctotalAquisitions, S.EncAccessToken, S.EncRefreshToken, S.EncExpDateUTC, S.HMRCAuth, RT.PeriodKey, RT.periodStartDate, RT.periodEndDate , RG.flatRate, RG.cashAcc, RG.retailSchm, RG.marginSchm, RG.partialExmpt, RG.goldSpecAccShm, RT.returnDueDate, S.EncSenderPassword, S.EncSenderID, S.EncSenderType FROM VATReturns AS RT LEFT JOIN (VatRegs AS RG LEFT JOIN Senders AS S ON RG.sndrID = S.sndrID) ON RT.vatRegistrationID = RG.vrID WHERE RT.vatRetID=?;"
    Public Const API_BASEDATA As String = "SELECT S.sndrID, RG.vrID, RG.VRN, S.EncARN, S.SenderName, RG.CompanyName, S.EncAccessToken, S.EncRefreshToken, S.EncExpDateUTC, S.HMRCAuth FROM VatRegs AS RG LEFT JOIN Senders AS S ON RG.sndrID = S.sndrID WHERE RG.vrID=?;"
    Public Const API_BASEDATASNDR As String = "SELECT S.sndrID, S.EncARN, S.SenderName, S.EncAccessToken, S.EncRefreshToken, S.EncExpDateUTC, S.HMRCAuth FROM Senders AS S WHERE S.sndrID=?;"
    Public Const API_AGNTAUTHDATA As String = "SELECT RG.vrID, RG.VRN, RG.CompanyName, RG.EncVatRegDate, RG.ClientType FROM VatRegs AS RG WHERE RG.vrID=?;"
    Public Const API_INVITATIOTNDATA As String = "SELECT RG.vrID, RG.VRN, RG.EncInvID, RG.CompanyName FROM VatRegs AS RG WHERE RG.vrID=?;"
    ''' <summary>
    ''' Value first and vrID second, the reverse of the WHERE-first reading order.
    ''' </summary>
    Public Const API_SETINVID As String = "UPDATE VatRegs SET EncInvID=? WHERE vrID=?"
    Public Const API_PUTINV As String = "INSERT INTO Invitation(vatRegID, SndrID, InvitationID) VALUES(?, ?, ?);"
    Public Const API_GETVRDETSFORINV As String = "SELECT VatRegs.CompanyName, VatRegs.VRN FROM VatRegs INNER JOIN Invitation ON VatRegs.vrID = Invitation.vatRegID WHERE Invitation.InvitationID=[?];"
    ''' <summary>
    ''' Bind the access token, refresh token, expiry, HMRCAuth and finally sndrID, in that order.
    ''' </summary>
    Public Const API_SETDATA As String = "UPDATE Senders SET EncAccessToken=?, EncRefreshToken=?, EncExpDateUTC=?, HMRCAuth=? WHERE sndrID=?"
    Public Const API_SETAUTHDATE As String = "UPDATE Senders SET AuthDate=? WHERE sndrID=?"
    ''' <summary>
    ''' Nine placeholders, with vatRetID last; every listed column is overwritten, so each value
    ''' must be supplied even if unchanged.
    ''' </summary>
    Public Const API_SETVATRET As String = "UPDATE VATReturns SET IsSubmitted=?, SubmittedDate=?, PeriodKey=?, ProcessingDate=?, PaymentIndicator=?, formBundleNumber=?, chargeRefNumber=?, IsMTDSub=? WHERE vatRetID=?"
    ''' <summary>
    ''' Starts from the submission, so its row is returned even without a matching return; the
    ''' registration is joined through the submission's own vatRegID, not the return's.
    ''' </summary>
    Public Const GETSUBRESPONSE As String = "SELECT S.subID,RT.vatRetID, S.VRN, RG.CompanyName, RT.periodEndDate, RT.periodStartDate, RT.returnDueDate, S.encCorrID, S.encRecID, S.subTimeStamp, S.subSignature, S.ErrorMsg, S.IsSuccess, S.IsTest, S.flatRate, S.cashAcc, S.retailSchm, S.marginSchm, S.partialExmpt, S.goldSpecAccShm, RT.processingDate, RT.PaymentIndicator, RT.formBundleNumber, RT.chargeRefNumber, RT.PeriodKey, S.RecFile, RT.IsMTDSub, RT.PaytDueDate, RT.VATDecRef, RT.PaytNotNarr, RT.NetVATDue, RT.NilPaytInd, RT.RepaytInd, RT.DDColDate, RT.DDInstrStat, RT.AASBalPayt, RT.InfNotNarr FROM (submission AS S LEFT JOIN VATReturns AS RT ON S.vatRetID = RT.vatRetID) LEFT JOIN VatRegs AS RG ON S.vatRegID = RG.vrID WHERE S.subID=[?];"
    Public Const CLEARVRLINK As String = "UPDATE VatRegs SET sndrID=NULL WHERE vrID=?"
    Public Const SETVRLINK As String = "UPDATE VatRegs SET sndrID=? WHERE vrID=?"
    ''' <summary>
    ''' Has no WHERE clause: every VAT registration is pointed at the one sender passed in.
    ''' </summary>
    Public Const LINKALLVRTOSNDR As String = "UPDATE VatRegs SET sndrID=?"
    ''' <summary>
    ''' Unlike CLEARVRLINK, which clears one registration, this clears every registration linked to
    ''' the given sender.
    ''' </summary>
    Public Const REMOVEALLLINKTOSNDR As String = "UPDATE VatRegs SET sndrID=NULL WHERE sndrID=?"
    Public Const LISTVALIDTXNCODES As String = "SELECT tcRef, tcAltRef FROM TxnCodes WHERE tcPorS=?"
#End Region
    ''' <summary>
    ''' The transaction codes (Txns/Txn with Vers, Code, Desc, PorS, Notes and Entry) that the data
    ''' file upgrade inserts and updates, read from TxnCodes.xml built into this assembly.
    ''' </summary>
    Public Function GetTxnCodes() As System.Xml.XmlDocument
        ' A new document is built on each call, so callers can change the result without affecting
        ' later calls.
        Dim Doc As New System.Xml.XmlDocument
        ' The name must match the manifest resource name exactly; the stream is disposed once Load
        ' has parsed it into the document.
        Using S As IO.Stream = GetType(Queries).Assembly.GetManifestResourceStream("TxnCodes.xml")
            Doc.Load(S)
        End Using
        Return Doc
    End Function
End Module
''' <summary>
''' Integer-backed, so each value stores or passes as 0, 1 or 2, with All at 0.
''' </summary>
Public Enum StatFlag As Integer
    All = 0
    Success = 1
    Failed = 2
End Enum
''' <summary>
''' A value type, so assigning or passing it copies every field. Amounts are Decimal, while dates
''' and timestamps are held as strings exactly as received.
''' </summary>
Public Structure ResData
    Public ID As String
    Public Submitted As Boolean
    Public PaymentDueDate As String
    Public VATDeclarationReference As String
    Public ReceiptTimestamp As String
    Public PaymentNotificationNarrative As String
    Public NetVAT As Decimal
    Public NilPaymentIndicator As String
    Public RepaymentIndicator As String
    Public DirectDebitCollectionDate As String
    Public PaymentRequestDirectDebitInstructionStatus As String
    Public AASBalancingPayment As Decimal
    Public InformationNotificationNarrative As String
    Public SubRef As String
    Public RecFile As String
    Public SubStat As String
    Public CorrID As String
    Public ErrMsg As String
End Structure
