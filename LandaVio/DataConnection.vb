' Wraps a Jet OLE DB database, optionally password-protected. It builds a connection string from
' Path and Password, opens one shared connection on Open and drops it on Close. Most of the class
' is a set of private read-only properties. Each takes an open connection, binds positional
' parameters, and returns either an open OleDbDataReader or a single value such as a count or a
' cash-accounting flag. Callers call Open, pass DB_Con or another open connection into these
' properties, then read and close each returned reader themselves. The queries cover VAT
' registrations, VAT returns, senders, submissions, sales, purchases, transaction codes and
' add-ins.
Imports System.Data.OleDb
Partial Public Class DataConnection
    ''' <summary>
    ''' The one connection shared by Open, Close, DB_Con and Connection. It is Nothing before Open,
    ''' after Close, and after an Open that failed.
    ''' </summary>
    Protected m_con As OleDbConnection
    ''' <summary>
    ''' Read only when a connection is built, so changing Path affects the next Open, not a
    ''' connection that is already open.
    ''' </summary>
    Protected m_Path As String = ""
    Protected m_TestMode As Boolean = False
    ''' <summary>
    ''' An empty value means no database password entry is put into the connection string.
    ''' </summary>
    Protected m_Password As String = ""
    Public Property Password() As String
        Set(ByVal value As String)
            m_Password = value
        End Set
        Get
            Password = m_Password
        End Get
    End Property
    Public Property TestMode() As Boolean
        Set(ByVal value As Boolean)
            m_TestMode = value
        End Set
        Get
            TestMode = m_TestMode
        End Get
    End Property
    Public Property Path() As String
        Set(ByVal value As String)
            m_Path = value
        End Set
        Get
            Path = m_Path
        End Get
    End Property
    ''' <summary>
    ''' Rebuilt on every read from the current Path and Password. For example, with Path set and
    ''' Password empty, the string holds only the Data Source and Provider keys.
    ''' </summary>
    Private ReadOnly Property ConStr() As String
        Get
            Dim ConBuild As New System.Data.OleDb.OleDbConnectionStringBuilder
            ConBuild.DataSource = Path()
            ConBuild.Provider = "Microsoft.Jet.Oledb.4.0"
            ' The password key is set only when a password exists, so an unprotected database is
            ' opened with no password entry at all.
            If m_Password <> "" Then ConBuild("Jet OLEDB:Database Password") = m_Password
            ConStr = ConBuild.ConnectionString
        End Get
    End Property
    ''' <summary>
    ''' Returns the same object held in m_con. A caller that kept a reference from before a Close
    ''' still holds that closed connection, because Close only clears the field.
    ''' </summary>
    Public ReadOnly Property DB_Con() As OleDbConnection
        Get
            DB_Con = m_con
        End Get
    End Property
    Private ReadOnly Property Connection() As OleDbConnection
        Get
            Connection = m_con
        End Get
    End Property
    ''' <summary>
    ''' Every read creates and opens a brand-new connection. On any failure the exception goes to
    ''' ShowErr and Nothing is returned instead of being thrown, so the result must be checked for
    ''' Nothing.
    ''' </summary>
    Private ReadOnly Property Int_Connection() As OleDbConnection
        Get
            Try
                Dim M_Con As New OleDbConnection(ConStr)
                M_Con.Open()
                Int_Connection = M_Con
            Catch ex As Exception
                ShowErr(ex)
                Int_Connection = Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Only stores the path and password. No connection is opened until Open is called, and
    ''' TestMode keeps its default of False.
    ''' </summary>
    Public Sub New(ByVal Pth As String, ByVal Pwd As String)
        m_Password = Pwd
        m_Path = Pth
    End Sub
    ''' <summary>
    ''' Closes first so an earlier connection is closed before m_con is replaced. If opening fails,
    ''' m_con ends up Nothing rather than keeping the old connection.
    ''' </summary>
    Public Sub Open()
        Close()
        m_con = Int_Connection
    End Sub
    ''' <summary>
    ''' Does nothing when no connection is held, so calling it twice or before Open raises no error.
    ''' </summary>
    Public Sub Close()
        If Not m_con Is Nothing Then
            m_con.Close()
            m_con = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Matches the VRN text exactly and returns vrID and cashAcc. Several rows come back if the
    ''' same VRN is stored more than once. The reader stays open for the caller to close.
    ''' </summary>
    Private ReadOnly Property VatRegRecForVRN(ByVal DB As OleDbConnection, ByVal VRN As String) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT VatRegs.vrID, VatRegs.cashAcc " &
            "FROM VatRegs " &
            "WHERE (((VatRegs.VRN)=?));", DB)
            ' OleDb binds ? markers by position and ignores the name passed to AddWithValue. The
            ' order of the AddWithValue calls here and in every query below must therefore follow
            ' the order of the ? markers in the SQL.
            Com.Parameters.AddWithValue("[VRN]", VRN)
            VatRegRecForVRN = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' The LEFT JOIN keeps the registration row even when no sender is linked; the sender columns
    ''' then come back as DBNull.
    ''' </summary>
    Private ReadOnly Property VatRegECRecForVRN(ByVal DB As OleDbConnection, ByVal VRN As String) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT VatRegs.vrID, VatRegs.EncBranchCode, VatRegs.EncBranchPostCode, " &
            "VatRegs.EncContactTtl, VatRegs.EncContactFore1, VatRegs.EncContactFore2, VatRegs.EncContactSur, VatRegs.EnccontactTelNo, " &
            "Senders.EncSenderPassword, Senders.EncSenderID, Senders.EncSenderType " &
            "FROM VatRegs LEFT JOIN Senders ON VatRegs.sndrID = Senders.sndrID " &
            "WHERE (((VatRegs.VRN)=?));", DB)
            Com.Parameters.AddWithValue("[VRN]", VRN)
            VatRegECRecForVRN = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Returns a row only when a return exists for this registration with both period dates
    ''' matching exactly. An empty reader means no such return is stored.
    ''' </summary>
    Private ReadOnly Property VatExistVRID(ByVal DB As OleDbConnection, ByVal VRID As Long,
        ByVal PSD As Date, ByVal PED As Date) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT RT.vatRetID " &
            "FROM VATReturns RT " &
            "WHERE RT.vatRegistrationID=? AND RT.periodStartDate=? AND RT.periodEndDate=?;", DB)
            Com.Parameters.AddWithValue("[vrID]", VRID)
            ' Each date is turned into text with CStr and passed through FormatXD before binding,
            ' so the match depends on the text FormatXD produces. The three values are added in
            ' the same order as the registration, start and end markers.
            Com.Parameters.AddWithValue("[PSD]", FormatXD(CStr(PSD)))
            Com.Parameters.AddWithValue("[PED]", FormatXD(CStr(PED)))
            VatExistVRID = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' The vrID argument is matched against RT.vatRetID, so it is a return ID. The LEFT JOIN still
    ''' yields the return when its registration row is missing, with the company and address columns
    ''' as DBNull.
    ''' </summary>
    Private ReadOnly Property VatRetForPrint(ByVal DB As OleDbConnection, ByVal vrID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT " &
                    " RT.vatRetID, RG.CompanyName, " &
                    "RG.EncCompanyAddress1, RG.EncCompanyAddress2, RG.EncCompanyAddress3, RG.EncCompanyAddress4, RG.EncCompanyPostcode, RG.VRN, " &
            "RT.periodStartDate, RT.periodEndDate, RT.returnDueDate, " &
            "RT.encVATSales, RT.encActVATSales, RT.encAdjVATSales, " &
             " RT.encVATAquisitions, RT.encVATPurchases, RT.encActVATPurchases, RT.encAdjVATPurchases, " &
             "RT.encVATNet, RT.encVATTotal, RT.enctotalSales, RT.enctotalPurchases, RT.enctotalSupplies, RT.enctotalAquisitions, RT.submittedDate, RT.IsSubmitted " &
            "FROM VATReturns AS RT LEFT JOIN VatRegs AS RG ON RT.vatRegistrationID = RG.vrID " &
            "WHERE RT.vatRetID=[?];", DB)
            Com.Parameters.AddWithValue("[vrID]", vrID)
            VatRetForPrint = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Uses an INNER JOIN, so a return is found only when its registration exists, has this VRN,
    ''' and the return has this period key. For example, two returns under that VRN sharing key K
    ''' yield two rows.
    ''' </summary>
    Private ReadOnly Property VatRetForPrintUsingVRNAndKEy(ByVal DB As OleDbConnection, ByVal VRN As String, ByVal PKey As String) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT " &
                    " RT.vatRetID, RG.CompanyName, " &
                    "RG.EncCompanyAddress1, RG.EncCompanyAddress2, RG.EncCompanyAddress3, RG.EncCompanyAddress4, RG.EncCompanyPostcode, RG.VRN, " &
            "RT.periodStartDate, RT.periodEndDate, RT.returnDueDate," &
            "RT.encVATSales, RT.encActVATSales, RT.encAdjVATSales, " &
             "RT.encVATAquisitions, RT.encVATPurchases, RT.encActVATPurchases, RT.encAdjVATPurchases, " &
             "RT.encVATNet, RT.encVATTotal, RT.enctotalSales, RT.enctotalPurchases, RT.enctotalSupplies, RT.enctotalAquisitions, RT.submittedDate, RT.IsSubmitted " &
            "FROM VATReturns AS RT INNER JOIN VatRegs AS RG ON RT.vatRegistrationID = RG.vrID " &
            "WHERE RG.VRN=? AND RT.PeriodKey=?;", DB)
            Com.Parameters.AddWithValue("[VRN]", VRN)
            Com.Parameters.AddWithValue("[PKey]", PKey)
            VatRetForPrintUsingVRNAndKEy = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Gathers the return figures, period, scheme flags and the sender's tokens and credentials in
    ''' one row, keyed by return ID. With the nested LEFT JOINs, a return lacking a registration, or
    ''' a registration lacking a sender, still gives one row with DBNull in the missing columns.
    ''' </summary>
    Private ReadOnly Property VatRetforAPI(ByVal DB As OleDbConnection, ByVal vrID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT S.sndrID, RG.vrID, RG.VRN, S.EncARN, S.SenderName, RG.CompanyName, " &
            "RT.encVATSales, RT.encAdjVATSales, RT.encActVATSales, RT.encVATAquisitions, RT.encVATTotal, RT.encVATPurchases, RT.encAdjVATPurchases, RT.encActVATPurchases, RT.encVATNet, RT.enctotalPurchases, " &
            "RT.enctotalSupplies, RT.enctotalSales, RT.enctotalAquisitions, S.EncAccessToken, S.EncRefreshToken, S.EncExpDateUTC, " &
            "S.HMRCAuth, RT.PeriodKey, RT.periodStartDate, RT.periodEndDate , RG.flatRate, RG.cashAcc, RG.retailSchm, RG.marginSchm, " &
            "RG.partialExmpt, RG.goldSpecAccShm, RT.returnDueDate, S.EncSenderPassword, S.EncSenderID, S.EncSenderType " &
            "FROM VATReturns AS RT LEFT JOIN (VatRegs AS RG LEFT JOIN Senders AS S ON RG.sndrID = S.sndrID) ON RT.vatRegistrationID = RG.vrID " &
            "WHERE RT.vatRetID=?;", DB)
            Com.Parameters.AddWithValue("[vrID]", vrID)
            VatRetforAPI = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Returns the same sender and token columns as VatRetforAPI but keyed by registration ID, for
    ''' requests that need no return figures.
    ''' </summary>
    Private ReadOnly Property BaseDateforAPI(ByVal DB As OleDbConnection, ByVal vrID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT S.sndrID, RG.vrID, RG.VRN, S.EncARN, S.SenderName, RG.CompanyName, " &
            "S.EncAccessToken, S.EncRefreshToken, S.EncExpDateUTC, " &
            "S.HMRCAuth " &
            "FROM VatRegs AS RG LEFT JOIN Senders AS S ON RG.sndrID = S.sndrID " &
            "WHERE RG.vrID=?;", DB)
            Com.Parameters.AddWithValue("[vrID]", vrID)
            BaseDateforAPI = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Keyed directly on the sender. Unlike SenderRec it applies no IsDeleted filter, so
    ''' soft-deleted senders are still returned.
    ''' </summary>
    Private ReadOnly Property BaseDateforAPIForSender(ByVal DB As OleDbConnection, ByVal sndrID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT S.sndrID, S.EncARN, S.SenderName, " &
            "S.EncAccessToken, S.EncRefreshToken, S.EncExpDateUTC, " &
            "S.HMRCAuth " &
            "FROM Senders AS S " &
            "WHERE S.sndrID=?;", DB)
            Com.Parameters.AddWithValue("[sndrID]", sndrID)
            BaseDateforAPIForSender = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Returns the registration fields used for agent authorisation, for one registration ID.
    ''' </summary>
    Private ReadOnly Property AgentAuthforAPI(ByVal DB As OleDbConnection, ByVal vrID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT RG.vrID, RG.VRN, RG.CompanyName, RG.EncVatRegDate, RG.ClientType " &
            "FROM VatRegs AS RG " &
            "WHERE RG.vrID=?;", DB)
            Com.Parameters.AddWithValue("[vrID]", vrID)
            AgentAuthforAPI = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Returns the stored invitation value with the VRN and company name, for one registration ID.
    ''' </summary>
    Private ReadOnly Property InvitationDataforAPI(ByVal DB As OleDbConnection, ByVal vrID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT RG.vrID, RG.VRN, RG.EncInvID, RG.CompanyName " &
            "FROM VatRegs AS RG " &
            "WHERE RG.vrID=?;", DB)
            Com.Parameters.AddWithValue("[vrID]", vrID)
            InvitationDataforAPI = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Runs its own query, reads cashAcc from the first matching row through GetBoolean, and closes
    ''' the reader before returning. False comes back for a missing row or any exception, so False
    ''' cannot tell "not cash accounting" apart from "not found".
    ''' </summary>
    Private ReadOnly Property IsCashAcc(ByVal DB As OleDbConnection, ByVal vrID As Long) As Boolean
        Get
            Dim ReadOK As Boolean = False
            Dim R As OleDbDataReader = Nothing
            Try
                Dim Com As New OleDbCommand("SELECT VatRegs.* " &
                "FROM VatRegs WHERE (((VatRegs.vrID)=?));", DB)
                Com.Parameters.AddWithValue("[vrID]", vrID)
                R = Com.ExecuteReader
                If R.Read Then
                    ReadOK = GetBoolean(R, "cashAcc")
                End If
                R.Close()
            Catch ex As Exception
                ' The reader is also closed on the error path, so it is not left open on the
                ' caller's connection.
                If R IsNot Nothing Then R.Close()
            End Try
            IsCashAcc = ReadOK
        End Get
    End Property
    ''' <summary>
    ''' Same as IsCashAcc, but takes a VAT return ID and reaches its registration through the join.
    ''' </summary>
    Private ReadOnly Property IsVatRetForCashAcc(ByVal DB As OleDbConnection, ByVal vrID As Long) As Boolean
        Get
            Dim ReadOK As Boolean = False
            Dim R As OleDbDataReader = Nothing
            Try
                Dim Com As New OleDbCommand("SELECT RG.* " &
                "FROM VatRegs RG INNER JOIN VATReturns RT ON RG.vrID=RT.vatRegistrationID " &
                " WHERE (((RT.vatRetID)=?));", DB)
                Com.Parameters.AddWithValue("[vrID]", vrID)
                R = Com.ExecuteReader
                If R.Read Then
                    ReadOK = GetBoolean(R, "cashAcc")
                End If
                R.Close()
            Catch ex As Exception
                If R IsNot Nothing Then R.Close()
            End Try
            IsVatRetForCashAcc = ReadOK
        End Get
    End Property
    ''' <summary>
    ''' Returns all registration columns for one registration ID.
    ''' </summary>
    Private ReadOnly Property VatRegRec(ByVal DB As OleDbConnection, ByVal vrID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT VatRegs.* " &
            "FROM VatRegs WHERE (((VatRegs.vrID)=?));", DB)
            Com.Parameters.AddWithValue("[vrID]", vrID)
            VatRegRec = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Returns all submission columns for one submission ID.
    ''' </summary>
    Private ReadOnly Property SubRec(ByVal DB As OleDbConnection, ByVal subID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT Submission.* " &
            "FROM Submission WHERE (((Submission.subID)=?));", DB)
            Com.Parameters.AddWithValue("[subID]", subID)
            SubRec = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Returns every registration with all columns, unfiltered and unordered.
    ''' </summary>
    Private ReadOnly Property OnlyVatRegRec(ByVal DB As OleDbConnection) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT VatRegs.* " &
            "FROM VatRegs", DB)
            OnlyVatRegRec = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' COUNT(*) always yields one row, so a zero comes from an empty table. Zero is also returned
    ''' if the query throws.
    ''' </summary>
    Private ReadOnly Property NoVatRegRecs(ByVal DB As OleDbConnection) As Long
        Get
            Dim Cnt As Long = 0
            Dim R As OleDbDataReader = Nothing
            Try
                Dim Com As New OleDbCommand("SELECT COUNT(*) As NoRec " &
            "FROM VatRegs", DB)
                R = Com.ExecuteReader
                If R.Read Then
                    ' Concatenating with an empty string turns a DBNull value into text before
                    ' cLongS converts it.
                    Cnt = cLongS("" & R("NoRec"))
                End If
                R.Close()
            Catch ex As Exception
                If R IsNot Nothing Then R.Close()
            End Try
            NoVatRegRecs = Cnt
        End Get
    End Property
    ''' <summary>
    ''' Counts the registrations linked to one sender, returning 0 on error as the other counters
    ''' do.
    ''' </summary>
    Private ReadOnly Property NoVatRegForSender(ByVal DB As OleDbConnection, ByVal sndrID As Long) As Long
        Get
            Dim Cnt As Long = 0
            Dim R As OleDbDataReader = Nothing
            Try
                Dim Com As New OleDbCommand("SELECT COUNT(*) As NoRec " &
            "FROM VatRegs WHERE VatRegs.sndrID=?", DB)
                Com.Parameters.AddWithValue("[sndrID]", sndrID)
                R = Com.ExecuteReader
                If R.Read Then
                    Cnt = cLongS("" & R("NoRec"))
                End If
                R.Close()
            Catch ex As Exception
                If R IsNot Nothing Then R.Close()
            End Try
            NoVatRegForSender = Cnt
        End Get
    End Property
    ''' <summary>
    ''' Counts the submissions made under one sender, returning 0 on error.
    ''' </summary>
    Private ReadOnly Property NoSubsForSender(ByVal DB As OleDbConnection, ByVal sndrID As Long) As Long
        Get
            Dim Cnt As Long = 0
            Dim R As OleDbDataReader = Nothing
            Try
                Dim Com As New OleDbCommand("SELECT COUNT(*) As NoRec " &
            "FROM Submission WHERE Submission.sndrID=?", DB)
                Com.Parameters.AddWithValue("[sndrID]", sndrID)
                R = Com.ExecuteReader
                If R.Read Then
                    Cnt = cLongS("" & R("NoRec"))
                End If
                R.Close()
            Catch ex As Exception
                If R IsNot Nothing Then R.Close()
            End Try
            NoSubsForSender = Cnt
        End Get
    End Property
    ''' <summary>
    ''' Returns every column of the registration and of its sender together. The LEFT JOIN keeps
    ''' registrations that have no sender, with the sender columns as DBNull.
    ''' </summary>
    Private ReadOnly Property VatRegRecForSub(ByVal DB As OleDbConnection, ByVal vrID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT VatRegs.*, Senders.* " &
            "FROM VatRegs LEFT JOIN Senders ON VatRegs.sndrID = Senders.sndrID " &
            "WHERE VatRegs.vrID=?;", DB)
            Com.Parameters.AddWithValue("[vrID]", vrID)
            VatRegRecForSub = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' The argument is a return ID. No row comes back if the return is missing or its registration
    ''' does not exist, because of the INNER JOIN.
    ''' </summary>
    Private ReadOnly Property VatRegRecForVatRet(ByVal DB As OleDbConnection, ByVal vrID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT RG.* " &
            "FROM VatRegs RG INNER JOIN VATReturns RT ON RG.vrID=RT.vatRegistrationID " &
            " WHERE (((RT.vatRetID)=?));", DB)
            Com.Parameters.AddWithValue("[vrID]", vrID)
            VatRegRecForVatRet = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Soft-deleted senders are excluded. A NULL IsDeleted counts as not deleted, so such rows are
    ''' still found.
    ''' </summary>
    Private ReadOnly Property SenderRec(ByVal DB As OleDbConnection, ByVal sndrID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT Senders.* " &
            "FROM Senders WHERE Senders.sndrID=? " &
            "AND (Senders.IsDeleted=False OR Senders.IsDeleted IS NULL);", DB)
            Com.Parameters.AddWithValue("[sndrID]", sndrID)
            SenderRec = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Uses the same not-deleted filter as SenderRec, sorted by sender name for display.
    ''' </summary>
    Private ReadOnly Property SendersList(ByVal DB As OleDbConnection) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT S.SenderName, S.HMRCAuth, S.ExtRef " &
            "FROM Senders S WHERE (S.IsDeleted=False OR S.IsDeleted IS NULL) ORDER BY S.SenderName ASC;", DB)
            SendersList = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Despite its name, the vrID argument is matched against vatRetID.
    ''' </summary>
    Private ReadOnly Property VatRetRec(ByVal DB As OleDbConnection, ByVal vrID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT VATReturns.* " &
            "FROM VATReturns WHERE (((VATReturns.vatRetID)=?));", DB)
            Com.Parameters.AddWithValue("[vatRetID]", vrID)
            VatRetRec = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Finds unsubmitted returns for the registration whose period contains Dt, inclusive at both
    ''' ends. For example, Dt = 15 March matches a 1 January to 31 March return unless IsSubmitted
    ''' is True. A NULL IsSubmitted counts as not submitted.
    ''' </summary>
    Private ReadOnly Property VatRetRecForLinking(ByVal DB As OleDbConnection, ByVal vatRegID As Long, ByVal Dt As Date) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT RT.* " &
            "FROM VATReturns RT " &
            "WHERE RT.vatRegistrationID=? AND RT.periodStartDate<=? AND RT.periodEndDate>=? " &
            "AND (RT.IsSubmitted=False OR RT.IsSubmitted IS NULL);", DB)
            Com.Parameters.AddWithValue("[vatRegID]", vatRegID)
            ' The same date is bound twice because each ? marker takes one parameter in order: the
            ' first for the start bound, the second for the end bound.
            Com.Parameters.AddWithValue("[Dt1]", FormatXD(CStr(Dt)))
            Com.Parameters.AddWithValue("[Dt2]", FormatXD(CStr(Dt)))
            VatRetRecForLinking = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Returns all columns of one sale by SalesID.
    ''' </summary>
    Private ReadOnly Property SalesRec(ByVal DB As OleDbConnection, ByVal salesID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT Sales.* " &
            "FROM Sales WHERE (((Sales.SalesID)=?));", DB)
            Com.Parameters.AddWithValue("[salesID]", salesID)
            SalesRec = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Returns all columns of one purchase by PurchaseID.
    ''' </summary>
    Private ReadOnly Property PurchasesRec(ByVal DB As OleDbConnection, ByVal purchaseID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT Purchases.* " &
            "FROM Purchases WHERE (((Purchases.PurchaseID)=?));", DB)
            Com.Parameters.AddWithValue("[purchaseID]", purchaseID)
            PurchasesRec = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Looks up a transaction code by its numeric ID.
    ''' </summary>
    Private ReadOnly Property TxnCodeRec(ByVal DB As OleDbConnection, ByVal tcID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT TxnCodes.* " &
            "FROM TxnCodes WHERE (((TxnCodes.tcID)=?));", DB)
            Com.Parameters.AddWithValue("[tcID]", tcID)
            TxnCodeRec = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Looks up a transaction code by its reference text, matched exactly. Duplicate references
    ''' would return several rows.
    ''' </summary>
    Private ReadOnly Property TxnCodeRecOnRef(ByVal DB As OleDbConnection, ByVal tcRef As String) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT TxnCodes.* " &
            "FROM TxnCodes WHERE (((TxnCodes.tcRef)=?));", DB)
            Com.Parameters.AddWithValue("[tcRef]", tcRef)
            TxnCodeRecOnRef = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Joins a submission to its return and registration with LEFT JOINs, so the submission row
    ''' comes back even when either is missing, with those columns as DBNull. The VRN is taken from
    ''' the submission itself, not from the registration.
    ''' </summary>
    Private ReadOnly Property SubResponsRec(ByVal DB As OleDbConnection, ByVal subID As Long) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT S.subID,RT.vatRetID, S.VRN, RG.CompanyName, RT.periodEndDate, RT.periodStartDate, RT.returnDueDate, S.encCorrID, S.encRecID, S.subTimeStamp, S.subSignature, S.ErrorMsg, " &
            "S.IsSuccess, S.IsTest, S.flatRate, S.cashAcc, S.retailSchm, S.marginSchm, S.partialExmpt, S.goldSpecAccShm, " &
            "RT.processingDate, RT.PaymentIndicator, RT.formBundleNumber, RT.chargeRefNumber, RT.PeriodKey, S.RecFile, " &
            "RT.IsMTDSub, RT.PaytDueDate, RT.VATDecRef, RT.PaytNotNarr, RT.NetVATDue, RT.NilPaytInd, " &
            "RT.RepaytInd, RT.DDColDate, RT.DDInstrStat, RT.AASBalPayt, RT.InfNotNarr " &
            "FROM (submission AS S LEFT JOIN VATReturns AS RT ON S.vatRetID = RT.vatRetID) LEFT JOIN VatRegs AS RG ON S.vatRegID = RG.vrID " &
            "WHERE S.subID=[?];", DB)
            Com.Parameters.AddWithValue("[subID]", subID)
            SubResponsRec = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Builds the WHERE clause through AddToWhere, one condition per filter supplied. An empty
    ''' CompName or VRN adds no filter, and ExcInAct adds a condition with no parameter. For
    ''' example, CompName "ab", VRN "" and ExcInAct True give two conditions but only one bound
    ''' value, "%ab%".
    ''' </summary>
    Private ReadOnly Property VATRegs(ByVal DB As OleDbConnection, Optional ByVal CompName As String = "", Optional ByVal VRN As String = "", Optional ExcInAct As Boolean = False) As OleDbDataReader
        Get
            Dim Mid As String = ""
            Dim Sql As String = "SELECT VatRegs.vrID, VatRegs.CompanyName, VatRegs.VRN FROM VatRegs"
            If CompName <> "" Then AddToWhere(Mid, "VatRegs.CompanyName LIKE ?")
            If VRN <> "" Then AddToWhere(Mid, "VatRegs.VRN LIKE ?")
            If ExcInAct Then AddToWhere(Mid, "(InActive=False OR InActive IS NULL)")
            If Mid <> "" Then Sql = Sql & Mid
            Sql = Sql & " ORDER BY VatRegs.CompanyName ASC;"
            Dim Com As New OleDbCommand(Sql, DB)
            ' Values are added in the same order as their conditions and skipped when unused,
            ' keeping them aligned with the ? markers. The % wrapping turns each filter into a
            ' contains-match.
            If CompName <> "" Then Com.Parameters.AddWithValue("[CompName]", "%" & CompName & "%")
            If VRN <> "" Then Com.Parameters.AddWithValue("[VRN]", "%" & VRN & "%")
            VATRegs = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Lists every registration's ID and VRN, sorted by VRN with no filtering.
    ''' </summary>
    Private ReadOnly Property VATRegsOnly(ByVal DB As OleDbConnection) As OleDbDataReader
        Get
            Dim Sql As String = "SELECT VatRegs.vrID, VatRegs.VRN FROM VatRegs ORDER BY VatRegs.VRN ASC;"
            Dim Com As New OleDbCommand(Sql, DB)
            VATRegsOnly = Com.ExecuteReader
        End Get

    End Property
    ''' <summary>
    ''' sndrID is bound only when LinkedOnly is True. Otherwise all registrations matching the text
    ''' filters are returned, and R.sndrID is included so the caller can see which ones are linked.
    ''' </summary>
    Private ReadOnly Property LinkedVATRegs(ByVal DB As OleDbConnection, ByVal sndrID As Long, Optional ByVal CompName As String = "", Optional ByVal VRN As String = "", Optional LinkedOnly As Boolean = False) As OleDbDataReader
        Get
            Dim Mid As String = ""
            Dim Sql As String = "SELECT R.vrID, R.CompanyName, R.VRN, R.sndrID FROM VatRegs R"
            If CompName <> "" Then AddToWhere(Mid, "R.CompanyName LIKE ?")
            If VRN <> "" Then AddToWhere(Mid, "R.VRN LIKE ?")
            ' This condition is added last, matching its value being added last below, so the
            ' positional order holds for any mix of filters.
            If LinkedOnly Then AddToWhere(Mid, "(R.sndrID=?)")
            If Mid <> "" Then Sql = Sql & Mid
            Sql = Sql & " ORDER BY R.CompanyName ASC;"
            Dim Com As New OleDbCommand(Sql, DB)
            If CompName <> "" Then Com.Parameters.AddWithValue("[CompName]", "%" & CompName & "%")
            If VRN <> "" Then Com.Parameters.AddWithValue("[VRN]", "%" & VRN & "%")
            If LinkedOnly Then Com.Parameters.AddWithValue("[sndrID2]", sndrID)
            LinkedVATRegs = Com.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Lists only senders not flagged as deleted, sorted by name.
    ''' </summary>
    Private ReadOnly Property Senders(ByVal DB As OleDbConnection) As OleDbDataReader
        Get
            Dim Sql As String = "SELECT Senders.sndrID, Senders.SenderName FROM Senders WHERE (Senders.IsDeleted=False OR Senders.IsDeleted IS NULL)"

            Sql = Sql & " ORDER BY Senders.SenderName ASC;"
            Dim Com As New OleDbCommand(Sql, DB)
            Senders = Com.ExecuteReader
        End Get

    End Property
    ''' <summary>
    ''' Lists every sender, including soft-deleted ones, sorted by name.
    ''' </summary>
    Private ReadOnly Property SendersForSHAll(ByVal DB As OleDbConnection) As OleDbDataReader
        Get
            Dim Sql As String = "SELECT Senders.sndrID, Senders.SenderName FROM Senders " &
            "ORDER BY Senders.SenderName ASC;"
            Dim Com As New OleDbCommand(Sql, DB)
            SendersForSHAll = Com.ExecuteReader
        End Get

    End Property
    ''' <summary>
    ''' Lists only senders that have at least one submission. DISTINCT collapses the
    ''' one-row-per-submission output of the join into one row per sender.
    ''' </summary>
    Private ReadOnly Property SendersForSH(ByVal DB As OleDbConnection) As OleDbDataReader
        Get
            Dim Sql As String = "SELECT DISTINCT Senders.sndrID, Senders.SenderName FROM Senders INNER JOIN submission ON Senders.sndrID = submission.sndrID " &
            "ORDER BY Senders.SenderName ASC;"
            Dim Com As New OleDbCommand(Sql, DB)
            SendersForSH = Com.ExecuteReader
        End Get

    End Property
    ''' <summary>
    ''' Returns every add-in reference in ascending order.
    ''' </summary>
    Private ReadOnly Property AddIns(ByVal DB As OleDbConnection) As OleDbDataReader
        Get
            Dim Com As New OleDbCommand("SELECT addInRef FROM AddIns ORDER BY addInRef ASC;", DB)
            AddIns = Com.ExecuteReader
        End Get
    End Property
End Class
