' Reads VAT return, sender and registration rows through OleDb readers and maps them onto print,
' API and list-view objects. Each single-record routine calls a query helper with the shared
' connection and reads at most one row. It decrypts the Enc-prefixed columns with an Encryptor,
' closes the reader on success and in the Catch, and then rethrows. The agent and invitation
' builders run two queries in order through one reader variable: sender credentials first, then
' registration details. Amounts read through GetLong are divided by 100 for printing, while the
' API objects take decrypted decimals as read.
Imports System.Data.OleDb
Imports LandaVioClass
Imports System.Windows.Forms
Imports VATProTypes
Partial Public Class DataConnection
#Region "VR Ret Data Base Routines"

#End Region

#Region "VRet Print Routines"

    ''' <summary>
    ''' Builds print data for one return, chosen by VRN and period key. Only the first row read is
    ''' used. Errors close the reader and are rethrown to the caller. The result is Nothing when no
    ''' row matches.
    ''' </summary>
    Public Function GetVATRetPRintDataForVRNAndKey(VRN As String, PKey As String) As VatRetData
        ' rv stays Nothing unless a row is read, which is how callers learn that no return
        ' matched.
        Dim rv As VatRetData = Nothing
        ' Declared outside the Try so the Catch block can close a reader that was opened before
        ' the failure.
        Dim rd As OleDbDataReader = Nothing
        Try
            ' One Encryptor serves every GetTextDec and GetLong call below, and each of those
            ' calls decrypts through it.
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            rd = VatRetForPrintUsingVRNAndKEy(m_con, VRN, PKey)
            If rd.Read Then
                rv = New VatRetData
                rv.CompanyName = GetText(rd, "CompanyName")
                rv.Add1 = GetTextDec(enc, rd, "EncCompanyAddress1")
                rv.Add2 = GetTextDec(enc, rd, "EncCompanyAddress2")
                rv.Add3 = GetTextDec(enc, rd, "EncCompanyAddress3")
                rv.Add4 = GetTextDec(enc, rd, "EncCompanyAddress4")
                rv.Postcode = GetTextDec(enc, rd, "EncCompanyPostcode")
                rv.VRN = GetText(rd, "VRN")
                ' Dates are kept as text in yyyy-MM-dd form, not as Date values.
                rv.FromDate = GetTextFrmt(rd, "periodStartDate", "yyyy-MM-dd")
                rv.ToDate = GetTextFrmt(rd, "periodEndDate", "yyyy-MM-dd")
                rv.DueDate = GetTextFrmt(rd, "returnDueDate", "yyyy-MM-dd")
                ' PrintedDate reflects the moment this method runs, not a stored value.
                rv.PrintedDate = FormatXD(CStr(Now))
                ' When the encAdjVATSales value is nonzero, Box 1 takes encActVATSales instead of
                ' encVATSales; a zero adjustment keeps the original figure.
                If GetLong(enc, rd, "encAdjVATSales") <> 0 Then
                    ' Stored amounts are divided by 100, so 123456 becomes 1234.56; Long divided
                    ' by Long yields Double, which CDec converts to Decimal.
                    rv.Box1_VATSalesandOP = CDec(GetLong(enc, rd, "encActVATSales") / 100)
                Else
                    rv.Box1_VATSalesandOP = CDec(GetLong(enc, rd, "encVATSales") / 100)
                End If
                rv.Box2_VATAcqEC = CDec(GetLong(enc, rd, "encVATAquisitions") / 100)
                rv.Box3_VATTotal = CDec(GetLong(enc, rd, "encVATTotal") / 100)
                ' Same rule as Box 1: a nonzero encAdjVATPurchases switches Box 4 to
                ' encActVATPurchases.
                If GetLong(enc, rd, "encAdjVATPurchases") <> 0 Then
                    rv.Box4_VATRec = CDec(GetLong(enc, rd, "encActVATPurchases") / 100)
                Else
                    rv.Box4_VATRec = CDec(GetLong(enc, rd, "encVATPurchases") / 100)
                End If
                rv.Box5_VATNet = CDec(GetLong(enc, rd, "encVATNet") / 100)
                rv.Box6_NetSalesandOP = CDec(GetLong(enc, rd, "enctotalSales") / 100)
                rv.Box7_NetPurchase = CDec(GetLong(enc, rd, "enctotalPurchases") / 100)
                rv.Box8_NetSupplies = CDec(GetLong(enc, rd, "enctotalSupplies") / 100)
                rv.Box9_NetAcqEC = CDec(GetLong(enc, rd, "enctotalAquisitions") / 100)
                ' The balance is always zero here because no column feeds it.
                rv.Box_BalAmt = 0
                rv.IsSubmitted = GetBoolean(rd, "IsSubmitted")
                rv.SubmittedDate = GetTextFrmt(rd, "submittedDate", "yyyy-MM-dd")
            End If
            ' Closed on the success path too, so the connection is free for the next reader.
            rd.Close()
        Catch ex As Exception
            If Not rd Is Nothing Then
                rd.Close()
            End If
            ' A bare Throw passes the original exception and its stack trace to the caller.
            Throw
        End Try
        Return rv
    End Function
#End Region
#Region "VAPI Routines"
    Public Function API_GetVATRetData(vrID As Long) As API_VATRetData
        Dim rv As API_VATRetData = Nothing
        Dim rd As OleDbDataReader = Nothing
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            ' A non-positive ID leaves rv as Nothing and returns before any query runs.
            If vrID <= 0 Then Exit Function
            rd = VatRetforAPI(m_con, vrID)
            If rd.Read Then
                rv = New API_VATRetData
                ' retID holds the Long argument, while vrID below is the column read back as text.
                rv.retID = vrID
                rv.sndrID = GetText(rd, "sndrID")
                rv.vrID = GetText(rd, "vrID")
                rv.VRN = GetText(rd, "VRN")
                rv.CompanyName = GetText(rd, "CompanyName")
                rv.SndrName = GetText(rd, "SenderName")

                ' This uses the same Act-versus-original selection as the print routine, but with
                ' GetDecimalDec values and no division by 100 applied here.
                If GetDecimalDec(enc, rd, "encAdjVATSales") <> 0 Then
                    rv.VATSales = GetDecimalDec(enc, rd, "encActVATSales")
                Else
                    rv.VATSales = GetDecimalDec(enc, rd, "encVATSales")
                End If
                rv.VATAquisitions = GetDecimalDec(enc, rd, "encVATAquisitions")
                rv.VATTotal = GetDecimalDec(enc, rd, "encVATTotal")
                If GetDecimalDec(enc, rd, "encAdjVATPurchases") <> 0 Then
                    rv.VATPurchases = GetDecimalDec(enc, rd, "encActVATPurchases")
                Else
                    rv.VATPurchases = GetDecimalDec(enc, rd, "encVATPurchases")
                End If
                rv.VATNet = GetDecimalDec(enc, rd, "encVATNet")

                rv.totalPurchases = GetDecimalDec(enc, rd, "enctotalPurchases")
                rv.totalSupplies = GetDecimalDec(enc, rd, "enctotalSupplies")
                rv.totalSales = GetDecimalDec(enc, rd, "enctotalSales")
                rv.totalAquisitions = GetDecimalDec(enc, rd, "enctotalAquisitions")
                rv.AccessToken = GetTextDec(enc, rd, "EncAccessToken")
                rv.RefreshToken = GetTextDec(enc, rd, "EncRefreshToken")
                ' The "u" pattern gives universal sortable text of the form yyyy-MM-dd HH:mm:ssZ.
                rv.ExpDateUTC = GetTextDtFrmtDec(enc, rd, "EncExpDateUTC", "u")
                rv.HMRCAuth = GetText(rd, "HMRCAuth")
                rv.PeriodKey = GetText(rd, "PeriodKey")
                rv.PeriodEndDate = GetTextFrmt(rd, "periodEndDate", "yyyy-MM-dd")
                rv.PeriodStartDate = GetTextFrmt(rd, "periodStartDate", "yyyy-MM-dd")
                rv.returnDueDate = GetTextFrmt(rd, "returnDueDate", "yyyy-MM-dd")
                rv.flatRate = GetText(rd, "flatRate")
                rv.cashAcc = GetText(rd, "cashAcc")
                rv.retailSchm = GetText(rd, "retailSchm")
                rv.marginSchm = GetText(rd, "marginSchm")
                rv.partialExmpt = GetText(rd, "partialExmpt")
                rv.goldSpecAccShm = GetText(rd, "goldSpecAccShm")

                rv.senderPwd = GetText(rd, "EncSenderPassword")
                rv.senderID = GetText(rd, "EncSenderID")
                rv.senderTyp = GetTextDec(enc, rd, "EncSenderType")
                ' The ARN text is read with GetTextTest and then passed through Decrypt as a
                ' separate step.
                rv.ARN = Decrypt(enc, GetTextTest(rd, "EncARN"))
            End If
            rd.Close()
        Catch ex As Exception
            If Not rd Is Nothing Then
                rd.Close()
            End If
            Throw ex
        End Try
        Return rv
    End Function
    ''' <summary>
    ''' Returns sender tokens, authorisation fields and ARN together with the registration identity
    ''' for one vrID, but no return figures. The result is Nothing when vrID is non-positive or no
    ''' row matches.
    ''' </summary>
    Public Function API_GetVATRetDataBaseData(vrID As Long) As API_Base
        Dim rv As API_Base = Nothing
        Dim rd As OleDbDataReader = Nothing
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If vrID <= 0 Then Exit Function
            rd = BaseDateforAPI(m_con, vrID)
            If rd.Read Then
                rv = New API_Base
                rv.sndrID = GetText(rd, "sndrID")
                rv.vrID = GetText(rd, "vrID")
                rv.VRN = GetText(rd, "VRN")
                rv.CompanyName = GetText(rd, "CompanyName")
                rv.SndrName = GetText(rd, "SenderName")
                rv.AccessToken = GetTextDec(enc, rd, "EncAccessToken")
                rv.RefreshToken = GetTextDec(enc, rd, "EncRefreshToken")
                rv.ExpDateUTC = GetTextDtFrmtDec(enc, rd, "EncExpDateUTC", "u")
                rv.HMRCAuth = GetText(rd, "HMRCAuth")
                rv.ARN = Decrypt(enc, GetTextTest(rd, "EncARN"))
            End If
            rd.Close()
        Catch ex As Exception
            If Not rd Is Nothing Then
                rd.Close()
            End If
            Throw ex
        End Try
        Return rv
    End Function
    ''' <summary>
    ''' Reads the same sender fields as API_GetVATRetDataBaseData, but looked up by sender ID, so
    ''' vrID, VRN and CompanyName stay unset on the result.
    ''' </summary>
    Public Function API_GetVATRetDataBaseDataForSender(sndrID As Long) As API_Base
        Dim rv As API_Base = Nothing
        Dim rd As OleDbDataReader = Nothing
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If sndrID <= 0 Then Exit Function
            rd = BaseDateforAPIForSender(m_con, sndrID)
            If rd.Read Then
                rv = New API_Base
                rv.sndrID = GetText(rd, "sndrID")
                rv.SndrName = GetText(rd, "SenderName")
                rv.AccessToken = GetTextDec(enc, rd, "EncAccessToken")
                rv.RefreshToken = GetTextDec(enc, rd, "EncRefreshToken")
                rv.ExpDateUTC = GetTextDtFrmtDec(enc, rd, "EncExpDateUTC", "u")
                rv.HMRCAuth = GetText(rd, "HMRCAuth")
                rv.ARN = Decrypt(enc, GetTextTest(rd, "EncARN"))
            End If
            rd.Close()
        Catch ex As Exception
            If Not rd Is Nothing Then
                rd.Close()
            End If
            Throw ex
        End Try
        Return rv
    End Function
#Region "Auth API"
    ''' <summary>
    ''' Builds agent authorisation data from two queries: sender credentials by IDs.sndrID, then
    ''' client details by IDs.VatRegID. It returns Nothing when IDs is missing or either ID is
    ''' non-positive.
    ''' </summary>
    Public Function API_GetVATAgentAuthData(IDs As AgentIDS) As API_AuthAgent
        Dim rv As API_AuthAgent = Nothing
        Dim rd As OleDbDataReader = Nothing
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If IDs Is Nothing Then Exit Function
            If IDs.VatRegID <= 0 OrElse IDs.sndrID <= 0 Then Exit Function
            ' Created before querying, so an object is returned even when neither query finds a
            ' row; its fields then keep their defaults, apart from Service.
            rv = New API_AuthAgent
            rd = BaseDateforAPIForSender(m_con, IDs.sndrID)
            If rd.Read Then
                rv.sndrID = GetText(rd, "sndrID")
                rv.ARN = Decrypt(enc, GetTextTest(rd, "EncARN"))
                rv.SndrName = GetText(rd, "SenderName")
                rv.AccessToken = GetTextDec(enc, rd, "EncAccessToken")
                rv.RefreshToken = GetTextDec(enc, rd, "EncRefreshToken")
                rv.ExpDateUTC = GetTextDtFrmtDec(enc, rd, "EncExpDateUTC", "u")
                rv.HMRCAuth = GetText(rd, "HMRCAuth")
            End If
            ' The first reader must be closed before rd is reassigned, otherwise it stays open and
            ' the Catch can only reach the second one.
            rd.Close()
            rv.Service = "MTD-VAT"
            rd = AgentAuthforAPI(m_con, IDs.VatRegID)
            If rd.Read Then
                rv.vrID = GetText(rd, "vrID")
                rv.VRN = GetText(rd, "VRN")
                rv.CompanyName = GetText(rd, "CompanyName")
                ' UCase lets "p" match as well; any other ClientType, including an empty one, maps
                ' to business.
                Select Case UCase(GetText(rd, "ClientType"))
                    Case "P"
                        rv.clientType = "personal"
                    Case Else
                        rv.clientType = "business"
                End Select
                rv.clientIdType = "vrn"
                ' CLng throws for a VRN it cannot convert, such as an empty string; the Catch then
                ' closes the reader and passes the error on.
                rv.clientID = CLng(rv.VRN)
                ' The registration date is decrypted and formatted as yyyy-MM-dd to serve as the
                ' known fact.
                rv.knownFact = GetTextDtFrmtDec(enc, rd, "EncVatRegDate", "yyyy-MM-dd")
            End If
            rd.Close()
        Catch ex As Exception
            If Not rd Is Nothing Then
                rd.Close()
            End If
            Throw ex
        End Try
        Return rv
    End Function
    ''' <summary>
    ''' Follows the same two-step pattern as API_GetVATAgentAuthData, with the second query
    ''' supplying registration identity and the decrypted invitation ID.
    ''' </summary>
    Public Function API_GetInvitationData(IDs As AgentIDS) As API_Invitation
        Dim rv As API_Invitation = Nothing
        Dim rd As OleDbDataReader = Nothing
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If IDs Is Nothing Then Exit Function
            If IDs.VatRegID <= 0 OrElse IDs.sndrID <= 0 Then Exit Function
            ' As with the auth data, valid IDs always yield an object, even when neither query
            ' matches.
            rv = New API_Invitation
            rd = BaseDateforAPIForSender(m_con, IDs.sndrID)
            If rd.Read Then
                rv.sndrID = GetText(rd, "sndrID")
                rv.ARN = Decrypt(enc, GetTextTest(rd, "EncARN"))
                rv.SndrName = GetText(rd, "SenderName")
                rv.AccessToken = GetTextDec(enc, rd, "EncAccessToken")
                rv.RefreshToken = GetTextDec(enc, rd, "EncRefreshToken")
                rv.ExpDateUTC = GetTextDtFrmtDec(enc, rd, "EncExpDateUTC", "u")
                rv.HMRCAuth = GetText(rd, "HMRCAuth")
            End If
            rd.Close()
            rd = InvitationDataforAPI(m_con, IDs.VatRegID)
            If rd.Read Then
                rv.vrID = GetText(rd, "vrID")
                rv.VRN = GetText(rd, "VRN")
                rv.CompanyName = GetText(rd, "CompanyName")
                rv.InvitationID = GetTextDec(enc, rd, "EncInvID")
            End If
            rd.Close()
        Catch ex As Exception
            If Not rd Is Nothing Then
                rd.Close()
            End If
            Throw ex
        End Try
        Return rv
    End Function
#End Region
#End Region

    ''' <summary>
    ''' Lists registrations that have an import file location; the SQL excludes both empty and NULL
    ''' ImpFileLoc values.
    ''' </summary>
    Public Function GetVRImpLocs() As List(Of ImportLocs)
        Dim rv As New List(Of ImportLocs)
        Dim rs As OleDbDataReader = Nothing
        Try
            Dim c As New OleDbCommand("SELECT vrID, VRN, ImpFileLoc FROM VatRegs WHERE ImpFileLoc<>'' AND NOT ImpFileLoc IS NULL;", m_con)
            rs = c.ExecuteReader
            While rs.Read
                ' Concatenating with "" turns DBNull into an empty string before cLongS converts
                ' the vrID text.
                rv.Add(New ImportLocs(cLongS("" & rs("vrID")), "" & rs("ImpFileLoc"), "" & rs("VRN")))
            End While
            rs.Close()
        Catch ex As Exception
            If Not rs Is Nothing Then
                rs.Close()
            End If
            ' The caller receives a generic message, and the original exception is not attached to
            ' it.
            Throw New Exception("Error Getting Import Locations")
        End Try
        Return rv
    End Function
    ''' <summary>
    ''' Fills the list view with the VAT returns that match the filters passed to VATRetsForList.
    ''' Errors are shown through ShowErr instead of being thrown, so the caller carries on
    ''' regardless.
    ''' </summary>
    Public Sub PopulateVatRetsLv(lv As ListView, vrID As Long, DueFrom As String, dueTo As String, Unsub As Boolean, SubToday As Boolean, DueCurrentMonth As Boolean, SubFrom As String, SubTo As String, ExcInAct As Boolean, IncVRDet As Boolean)
        Dim VatRetsrs As OleDbDataReader = Nothing
        ' Cleared before the query, so after an error the view is empty rather than showing stale
        ' rows.
        lv.Items.Clear()
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            ' Items are collected here and added in a single AddRange call once the reader
            ' finishes.
            Dim tLvArr As New List(Of ListViewItem)
            VatRetsrs = VATRetsForList(Connection, vrID, DueFrom, dueTo, Unsub, SubToday, DueCurrentMonth, SubFrom, SubTo, ExcInAct)
            While VatRetsrs.Read
                Dim id As String = GetTextTest(VatRetsrs, "vatRetID")
                Dim tLvi As New ListViewItem
                With tLvi
                    ' The return ID is kept in both Name and Tag, so an item can be found by key
                    ' or read back on selection.
                    .Name = id
                    .Tag = id
                    ' The column layout depends on IncVRDet. With it set, the first three columns
                    ' are VRN, company and period end; without it, period end is the item text.
                    ' Due date and the two amount columns follow in both cases.
                    If IncVRDet Then
                        .Text = FormatVRN(GetTextTest(VatRetsrs, "VRN"))
                        .SubItems.Add(GetTextTest(VatRetsrs, "CompanyName"))
                        .SubItems.Add(GetTextFrmt(VatRetsrs, "periodEndDate", "d"))
                    Else
                        .Text = GetTextFrmt(VatRetsrs, "periodEndDate", "d")
                    End If
                    .SubItems.Add(GetTextFrmt(VatRetsrs, "returnDueDate", "d"))

                    ' Each decrypted text value is converted to a Long with cLongS.
                    Dim net As Long = cLongS(GetTextDec(enc, VatRetsrs, "encVATNet"))
                    Dim vTot As Long = cLongS(GetTextDec(enc, VatRetsrs, "encVATTotal"))
                    Dim vPur As Long = cLongS(GetTextDec(enc, VatRetsrs, "encVATPurchases"))
                    Dim AdjP As Long = cLongS(GetTextDec(enc, VatRetsrs, "encActVATPurchases"))
                    ' Unlike the API routines, this tests the actual-purchases value itself: when
                    ' it is nonzero, it replaces the recorded purchases for the comparison below.
                    If AdjP <> 0 Then vPur = AdjP
                    ' Net goes in the first amount column when total VAT is at least purchase VAT,
                    ' and in the second otherwise. With vTot 5000 and vPur 3000 it lands in the
                    ' first; with vPur 8000 it lands in the second. The other column gets an empty
                    ' string.
                    If vTot >= vPur Then
                        .SubItems.Add(FrmtPencAsPnd(CStr(net)))
                        .SubItems.Add("")
                    Else
                        .SubItems.Add("")
                        .SubItems.Add(FrmtPencAsPnd(CStr(net)))
                    End If
                End With
                tLvArr.Add(tLvi)
            End While
            VatRetsrs.Close()
            ' This runs only after the reader is closed, so the view changes only when every row
            ' was read without error.
            lv.Items.AddRange(tLvArr.ToArray)
        Catch ex As Exception
            If Not VatRetsrs Is Nothing Then VatRetsrs.Close()
            ShowErr(ex)
        End Try
    End Sub

End Class
