' Loads and saves VAT registrations, their senders and submission records in an OleDb database,
' encrypting personal and credential columns on the way in and decrypting them on the way out.
' Each save method fills a SQLBuilder with column values and their Touched flags, runs the
' statement it builds, and then calls SetOrigs so the record's current values become its new
' baseline. A record whose ID is zero or less is inserted, and its ID is then read back from the
' same connection. Each load method returns a record from InitNew(TestMode) when the ID is not
' positive or no row matches.
Imports VATProTypes
Imports System.Data.OleDb
Imports LandaVioClass.Returns

Partial Class DataConnection
    ''' <summary>
    ''' ByRef lets the caller see the new subID after an insert. An exception is re-thrown to the
    ''' caller rather than shown here.
    ''' </summary>
    Public Sub SaveSubmission(ByRef VReg As SubRec)
        Try
            Dim crypt As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim Bldr As New SQLBuilder
            Bldr.TableName = "Submission"
            Bldr.IDName = "subID"
            Bldr.IDValue = VReg.subID
            ' An ID of zero or less means the row does not exist yet, so the builder makes an
            ' INSERT; any other ID makes an UPDATE keyed on subID.
            Bldr.IsInsert = (VReg.subID <= 0)
            ' Each Touched flag tells the builder whether that column is included in the
            ' statement.
            Bldr.AddN("vatRetID", VReg.vatRetID, VReg.Touched_vatRetID)
            Bldr.Add("VRN", VReg.VRN, VReg.Touched_VRN)
            Bldr.AddN("vatRegID", VReg.vatRegID, VReg.Touched_vatRegID)
            Bldr.AddN("sndrID", VReg.sndrID, VReg.Touched_sndrID)
            Bldr.Add("SenderName", VReg.SenderName, VReg.Touched_SenderName)
            ' The correlation and receipt IDs are stored only in encrypted form, in the encCorrID
            ' and encRecID columns.
            Bldr.Add("encCorrID", Encrypt(crypt, VReg.CorrID), VReg.Touched_CorrID)
            Bldr.Add("encRecID", Encrypt(crypt, VReg.RecID), VReg.Touched_RecID)
            Bldr.AddTS("subTimeStamp", VReg.TimeStamp, VReg.Touched_TimeStamp)
            Bldr.Add("subSignature", VReg.Signature, VReg.Touched_Signature)
            Bldr.Add("ErrorMsg", VReg.ErrorMsg, VReg.Touched_ErrorMsg)
            Bldr.AddB("IsSuccess", VReg.IsSuccess, VReg.Touched_IsSuccess)
            Bldr.AddB("IsTest", VReg.IsTest, VReg.Touched_IsTest)
            Bldr.AddB("flatRate", VReg.flatRate, VReg.Touched_flatRate)
            Bldr.AddB("cashAcc", VReg.cashAcc, VReg.Touched_cashAcc)
            Bldr.AddB("retailSchm", VReg.retailSchm, VReg.Touched_retailSchm)
            Bldr.AddB("marginSchm", VReg.marginSchm, VReg.Touched_marginSchm)
            Bldr.AddB("partialExmpt", VReg.partialExmpt, VReg.Touched_partialExmpt)
            Bldr.AddB("goldSpecAccShm", VReg.goldSpecAccShm, VReg.Touched_goldSpecAccShm)
            Bldr.Add("RecFile", VReg.RecFile, VReg.Touched_RecFile)
            Dim Cmd As New OleDbCommand(Bldr.BuildStatement, m_con)
            ' The parameters must be bound after the statement text is built, because they are
            ' attached in the order the builder placed the columns.
            Bldr.SetParameters(Cmd)
            Cmd.ExecuteNonQuery()
            ' IDENTITY is read right after the insert, on the same connection, so it returns the
            ' key this insert generated.
            If Bldr.IsInsert Then
                VReg.subID = cLongS(IDENTITY(m_con))
            End If
            ' SetOrigs runs only after a successful write, so a failed save leaves the Touched
            ' state unchanged for a retry.
            VReg.SetOrigs()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub DeleteSubmission(ByRef SbRc As SubRec)
        Try
            ' OleDb binds "?" placeholders by position. The parameter name given below is only a
            ' label.
            Dim SQL As String = "DELETE * FROM Submission WHERE (((Submission.subID)=?));"
            Dim Cmd As New OleDbCommand(SQL, m_con)
            Cmd.Parameters.AddWithValue("[subID]", SbRc.subID)
            Cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' Errors are shown to the user and not re-thrown, so the caller cannot tell whether
            ' the delete succeeded.
            ShowErr(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns a fully decrypted registration, or a new blank one when vrID is not positive or not
    ''' found. It returns Nothing after showing the error if the read fails.
    ''' </summary>
    Public Function GetVATReg(vrID As Long) As VATReg
        Dim Rtn As New VATReg
        Dim rdr As OleDbDataReader = Nothing
        Try
            Dim crypt = New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If vrID > 0 Then
                rdr = VatRegRec(m_con, vrID)
                ' Only the first row is read, because the ID identifies a single registration.
                If rdr.Read Then
                    Rtn.ID = vrID
                    Rtn.CompanyName = GetTextTest(rdr, "CompanyName")
                    Rtn.ContactTtl = Decrypt(crypt, GetTextTest(rdr, "EncContactTtl"))
                    Rtn.ContactFore1 = Decrypt(crypt, GetTextTest(rdr, "EncContactFore1"))
                    Rtn.ContactFore2 = Decrypt(crypt, GetTextTest(rdr, "EncContactFore2"))
                    Rtn.ContactSur = Decrypt(crypt, GetTextTest(rdr, "EncContactSur"))
                    Rtn.contactTelNo = Decrypt(crypt, GetTextTest(rdr, "EnccontactTelNo"))
                    Rtn.CompanyAddress1 = Decrypt(crypt, GetTextTest(rdr, "EncCompanyAddress1"))
                    Rtn.CompanyAddress2 = Decrypt(crypt, GetTextTest(rdr, "EncCompanyAddress2"))
                    Rtn.CompanyAddress3 = Decrypt(crypt, GetTextTest(rdr, "EncCompanyAddress3"))
                    Rtn.CompanyAddress4 = Decrypt(crypt, GetTextTest(rdr, "EncCompanyAddress4"))
                    Rtn.CompanyPostcode = Decrypt(crypt, GetTextTest(rdr, "EncCompanyPostcode"))
                    Rtn.BranchCode = Decrypt(crypt, GetTextTest(rdr, "EncBranchCode"))
                    Rtn.BranchPostCode = Decrypt(crypt, GetTextTest(rdr, "EncBranchPostCode"))
                    Rtn.VRN = GetTextTest(rdr, "VRN")
                    Rtn.ImpFileLoc = GetTextTest(rdr, "ImpFileLoc")
                    ' GetTextDec reads and decrypts in one call, where the fields above use
                    ' Decrypt around GetTextTest.
                    Rtn.encPrincPlaceOfBus = GetTextDec(crypt, rdr, "encPrincPlaceOfBus")
                    Rtn.flatRate = GetBoolean(rdr, "flatRate")
                    Rtn.cashAcc = GetBoolean(rdr, "cashAcc")
                    Rtn.retailSchm = GetBoolean(rdr, "retailSchm")
                    Rtn.marginSchm = GetBoolean(rdr, "marginSchm")
                    Rtn.partialExmpt = GetBoolean(rdr, "partialExmpt")
                    Rtn.goldSpecAccShm = GetBoolean(rdr, "goldSpecAccShm")
                    Rtn.sndrID = GetText(rdr, "sndrID")
                    Rtn.InActive = GetBoolean(rdr, "InActive")
                    Rtn.ReportPeriod = GetText(rdr, "ReportPeriod")
                    Rtn.StartMonth = GetText(rdr, "StartMonth")
                    ' DoNotSubmit is stored as a text marker: only the exact string "DoNotSubmit"
                    ' gives True, and any other value, including empty, gives False.
                    Rtn.DoNotSubmit = (GetTextTest(rdr, "DoNotSubmit") = "DoNotSubmit")
                    Rtn.VatRegDate = Decrypt(crypt, GetTextTest(rdr, "EncVatRegDate"))
                    Rtn.ClientType = GetTextTest(rdr, "ClientType")
                    Rtn.InvID = Decrypt(crypt, GetTextTest(rdr, "EncInvID"))
                    ' SetOrigs is called only for a record loaded from the database, so a later
                    ' save writes just the fields changed since this load.
                    Rtn.SetOrigs()
                Else
                    ' VAT Reg Not Found
                    Rtn.InitNew(TestMode)
                End If
            Else
                Rtn.InitNew(TestMode)
            End If
            ' The reader is closed on every exit path, here and in the Catch block, so the
            ' connection is free for the next command.
            If rdr IsNot Nothing Then rdr.Close()
            Return Rtn
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
            ' Callers must check for Nothing, since errors are swallowed here after ShowErr.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' With Verbose True, an error is shown and swallowed. With Verbose False, it is re-thrown so a
    ''' batch caller can handle it.
    ''' </summary>
    Public Sub SaveVATReg(ByRef VReg As VATReg, Optional Verbose As Boolean = True)
        Try
            Dim crypt As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim Bldr As New SQLBuilder
            Bldr.TableName = "VatRegs"
            Bldr.IDName = "vrID"
            Bldr.IDValue = VReg.ID
            ' A registration with ID zero or less is inserted; otherwise the row with the matching
            ' vrID is updated.
            Bldr.IsInsert = (VReg.ID <= 0)
            Bldr.Add("CompanyName", VReg.CompanyName, VReg.Touched_CompanyName)
            Bldr.Add("EncContactTtl", Encrypt(crypt, VReg.ContactTtl), VReg.Touched_ContactTtl)
            Bldr.Add("EncContactFore1", Encrypt(crypt, VReg.ContactFore1), VReg.Touched_ContactFore1)
            Bldr.Add("EncContactFore2", Encrypt(crypt, VReg.ContactFore2), VReg.Touched_ContactFore2)
            Bldr.Add("EncContactSur", Encrypt(crypt, VReg.ContactSur), VReg.Touched_ContactSur)
            Bldr.Add("EnccontactTelNo", Encrypt(crypt, VReg.contactTelNo), VReg.Touched_contactTelNo)
            Bldr.Add("EncCompanyAddress1", Encrypt(crypt, VReg.CompanyAddress1), VReg.Touched_CompanyAddress1)
            Bldr.Add("EncCompanyAddress2", Encrypt(crypt, VReg.CompanyAddress2), VReg.Touched_CompanyAddress2)
            Bldr.Add("EncCompanyAddress3", Encrypt(crypt, VReg.CompanyAddress3), VReg.Touched_CompanyAddress3)
            Bldr.Add("EncCompanyAddress4", Encrypt(crypt, VReg.CompanyAddress4), VReg.Touched_CompanyAddress4)
            Bldr.Add("EncCompanyPostcode", Encrypt(crypt, VReg.CompanyPostcode), VReg.Touched_CompanyPostcode)
            Bldr.Add("EncBranchCode", Encrypt(crypt, VReg.BranchCode), VReg.Touched_BranchCode)
            Bldr.Add("EncBranchPostCode", Encrypt(crypt, VReg.BranchPostCode), VReg.Touched_BranchPostCode)
            Bldr.Add("VRN", VReg.VRN, VReg.Touched_VRN)
            Bldr.Add("ImpFileLoc", VReg.ImpFileLoc, VReg.Touched_ImpFileLoc)
            ' This column is always passed as touched, so every save rewrites it: "DoNotSubmit"
            ' when the flag is set, or an empty string to clear it.
            Bldr.Add("DoNotSubmit", IIf(VReg.DoNotSubmit = True, "DoNotSubmit", ""), True)
            Bldr.Add("encPrincPlaceOfBus", Encrypt(crypt, VReg.encPrincPlaceOfBus), VReg.Touched_encPrincPlaceOfBus)
            Bldr.AddB("flatRate", VReg.flatRate, VReg.Touched_flatRate)
            Bldr.AddB("cashAcc", VReg.cashAcc, VReg.Touched_cashAcc)
            Bldr.AddB("retailSchm", VReg.retailSchm, VReg.Touched_retailSchm)
            Bldr.AddB("marginSchm", VReg.marginSchm, VReg.Touched_marginSchm)
            Bldr.AddB("partialExmpt", VReg.partialExmpt, VReg.Touched_partialExmpt)
            Bldr.AddB("goldSpecAccShm", VReg.goldSpecAccShm, VReg.Touched_goldSpecAccShm)
            Bldr.AddN("sndrID", VReg.sndrID, VReg.Touched_sndrID)
            Bldr.AddB("InActive", VReg.InActive, VReg.Touched_InActive)
            Bldr.Add("ReportPeriod", VReg.ReportPeriod, VReg.Touched_ReportPeriod)
            ' StartMonth is read back as text in GetVATReg but written through AddN, the same
            ' numeric path used for the ID columns.
            Bldr.AddN("StartMonth", VReg.StartMonth, VReg.Touched_StartMonth)
            Bldr.Add("EncVatRegDate", Encrypt(crypt, VReg.VatRegDate), VReg.Touched_VatRegDate)
            Bldr.Add("ClientType", VReg.ClientType, VReg.Touched_ClientType)
            Bldr.Add("EncInvID", Encrypt(crypt, VReg.InvID), VReg.Touched_InvID)
            Dim Cmd As New OleDbCommand(Bldr.BuildStatement, m_con)
            Bldr.SetParameters(Cmd)
            Cmd.ExecuteNonQuery()
            If Bldr.IsInsert Then
                ' The generated key is copied back into the ByRef record so later saves update
                ' this row instead of inserting again.
                VReg.ID = cLongS(IDENTITY(m_con))
            End If
            VReg.SetOrigs()
        Catch ex As Exception
            ' In a single-line If, both statements after the colon depend on Verbose. Exit Try
            ' skips the Throw only when the error has already been shown.
            If Verbose Then ShowErr(ex) : Exit Try
            Throw ex
        End Try
    End Sub
    Public Sub DeleteVatReg(ByRef VR As VATReg)
        Try
            Dim SQL As String = "DELETE * FROM VatRegs WHERE (((VatRegs.vrID)=?));"
            Dim Cmd As New OleDbCommand(SQL, m_con)
            Cmd.Parameters.AddWithValue("[vrID]", VR.ID)
            Cmd.ExecuteNonQuery()
        Catch ex As Exception
            ShowErr(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the registration together with the sender details needed for a submission. Unlike
    ''' GetVATReg, any error is re-thrown.
    ''' </summary>
    Public Function GetSubSender(vrID As Long) As VATRegForSub
        Dim Rtn As New VATRegForSub
        Dim rdr As OleDbDataReader = Nothing
        Try
            Dim crypt = New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If vrID > 0 Then
                rdr = VatRegRecForSub(m_con, vrID)
                If rdr.Read Then
                    Rtn.ID = vrID
                    Rtn.CompanyName = GetTextTest(rdr, "CompanyName")
                    Rtn.senderType = Decrypt(crypt, GetTextTest(rdr, "EncsenderType"))
                    ' The sender password and ID are copied still encrypted. Only the sender type
                    ' and the contact and address fields are decrypted here.
                    Rtn.SenderPassword = GetTextTest(rdr, "EncSenderPassword")
                    Rtn.SenderID = GetTextTest(rdr, "EncSenderID")
                    Rtn.ContactTtl = Decrypt(crypt, GetTextTest(rdr, "EncContactTtl"))
                    Rtn.ContactFore1 = Decrypt(crypt, GetTextTest(rdr, "EncContactFore1"))
                    Rtn.ContactFore2 = Decrypt(crypt, GetTextTest(rdr, "EncContactFore2"))
                    Rtn.ContactSur = Decrypt(crypt, GetTextTest(rdr, "EncContactSur"))
                    Rtn.contactTelNo = Decrypt(crypt, GetTextTest(rdr, "EnccontactTelNo"))
                    Rtn.CompanyAddress1 = Decrypt(crypt, GetTextTest(rdr, "EncCompanyAddress1"))
                    Rtn.CompanyAddress2 = Decrypt(crypt, GetTextTest(rdr, "EncCompanyAddress2"))
                    Rtn.CompanyAddress3 = Decrypt(crypt, GetTextTest(rdr, "EncCompanyAddress3"))
                    Rtn.CompanyAddress4 = Decrypt(crypt, GetTextTest(rdr, "EncCompanyAddress4"))
                    Rtn.CompanyPostcode = Decrypt(crypt, GetTextTest(rdr, "EncCompanyPostcode"))
                    Rtn.BranchCode = Decrypt(crypt, GetTextTest(rdr, "EncBranchCode"))
                    Rtn.BranchPostCode = Decrypt(crypt, GetTextTest(rdr, "EncBranchPostCode"))
                    Rtn.VRN = GetTextTest(rdr, "VRN")
                    Rtn.ImpFileLoc = GetTextTest(rdr, "ImpFileLoc")
                    ' The same "DoNotSubmit" text marker rule applies as in GetVATReg.
                    Rtn.DoNotSubmit = (GetTextTest(rdr, "DoNotSubmit") = "DoNotSubmit")
                Else
                    ' VAT Reg Not Found
                    Rtn.InitNew(TestMode)
                End If
            Else
                Rtn.InitNew(TestMode)
            End If
            If rdr IsNot Nothing Then rdr.Close()
            Return Rtn
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ' The reader is closed before the exception is passed on to the caller.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns the vrID when exactly one registration exists, and fills VRN and CN from it. In
    ''' every other case, including errors, it returns 0 with both outputs left empty.
    ''' </summary>
    Public Function GetVATRegIfSingle(ByRef VRN As String, ByRef CN As String) As Long
        ' The outputs are cleared first, so callers see empty strings whenever no single
        ' registration is found.
        VRN = ""
        CN = ""
        Dim Rtn As Long = 0
        Dim rdr As OleDbDataReader = Nothing
        Try
            ' For example, with two registrations NoVatRegRecs gives 2, this test fails, and the
            ' function returns 0 with VRN and CN empty.
            If NoVatRegRecs(m_con) = 1 Then
                rdr = OnlyVatRegRec(m_con)
                If rdr.Read Then
                    Rtn = cLongS(GetText(rdr, "vrID"))
                    CN = GetTextTest(rdr, "CompanyName")
                    ' The VRN is passed through FormatVRN before it is returned; the stored value
                    ' is not changed.
                    VRN = FormatVRN(GetTextTest(rdr, "VRN"))
                End If
                rdr.Close()
            End If
        Catch ex As Exception
            ' The exception is discarded, so a failure looks the same to the caller as "not
            ' exactly one registration".
            If rdr IsNot Nothing Then rdr.Close()
        End Try
        Return Rtn
    End Function
    ''' <summary>
    ''' A failed count returns 0, which cannot be told apart from an empty table.
    ''' </summary>
    Public Function GetNoVatRegRecs() As Long
        Dim Rtn As Long = 0
        Try
            Rtn = NoVatRegRecs(m_con)
        Catch ex As Exception

        End Try
        Return Rtn
    End Function
    Public Function GetSenders() As List(Of Sender)
        Dim Rtn As New List(Of Sender)
        Dim rdr As OleDbDataReader = Nothing
        Try
            rdr = SendersList(m_con)
            ' One Sender is built for each row, from ExtRef, SenderName and the HMRCAuth flag, in
            ' the order SendersList returns them.
            Do While rdr.Read
                Rtn.Add(New Sender(GetText(rdr, "ExtRef"), GetText(rdr, "SenderName"), GetBoolean(rdr, "HMRCAuth")))
            Loop
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            Throw ex
        End Try
        Return Rtn
    End Function
    ''' <summary>
    ''' Returns a sender with its tokens and type decrypted, or a new blank one when sID is not
    ''' positive or not found.
    ''' </summary>
    Public Function GetSenderRec(sID As Long, Optional Verbose As Boolean = True) As SenderRec
        Dim Rtn = New SenderRec
        Dim rdr As OleDbDataReader = Nothing
        Try
            Dim crypt As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If sID > 0 Then
                rdr = SenderRec(m_con, sID)
                If rdr.Read Then
                    Rtn.sndrID = sID
                    Rtn.SenderName = GetText(rdr, "SenderName")
                    ' HMRCAuth is read through GetTextBoolean here, while GetSenders reads the
                    ' same column through GetBoolean.
                    Rtn.HMRCAuth = GetTextBoolean(rdr, "HMRCAuth")
                    ' The password and sender ID stay in their encrypted form, matching the
                    ' enc-prefixed fields they are stored in.
                    Rtn.encSenderPassword = GetText(rdr, "EncSenderPassword")
                    Rtn.encSenderID = GetText(rdr, "EncSenderID")
                    Rtn.SenderType = GetTextDec(crypt, rdr, "EncSenderType")
                    Rtn.AccessToken = GetTextDec(crypt, rdr, "EncAccessToken")
                    Rtn.RefreshToken = GetTextDec(crypt, rdr, "EncRefreshToken")
                    ' The expiry is decrypted first and then formatted as a UTC timestamp.
                    ' AuthDate is stored unencrypted and formatted through FormatXD.
                    Rtn.ExpDateUTC = FormatUTCTS(GetTextDec(crypt, rdr, "EncExpDateUTC"))
                    Rtn.AuthDate = FormatXD(GetText(rdr, "AuthDate"))
                    Rtn.ExtRef = GetText(rdr, "ExtRef")
                    Rtn.ARN = Decrypt(crypt, GetTextTest(rdr, "EncARN"))
                    Rtn.SetOrigs()
                Else
                    ' Not Found
                    Rtn.InitNew(TestMode)
                End If
            Else
                Rtn.InitNew(TestMode)
            End If
            If rdr IsNot Nothing Then rdr.Close()
            Return Rtn
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ' With Verbose True, the error is shown and Nothing is returned. Otherwise it is
            ' re-thrown.
            If Verbose Then ShowErr(ex) : Return Nothing
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Saves a sender, encrypting the type, tokens, expiry and ARN. The password and sender ID are
    ''' written as already-encrypted strings.
    ''' </summary>
    Public Sub SaveSenderRec(ByRef Sndr As SenderRec, Optional Verbose As Boolean = True)
        Try
            Dim crypt As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim Bldr As New SQLBuilder
            With Bldr
                .TableName = "Senders"
                .IDName = "sndrID"
                .IDValue = Sndr.sndrID
                ' A sender ID of zero or less causes an insert, and the new key is written back
                ' into Sndr afterwards.
                .IsInsert = (Sndr.sndrID <= 0)
                .Add("SenderName", Sndr.SenderName, Sndr.Touched_SenderName)
                .AddB("HMRCAuth", Sndr.HMRCAuth, Sndr.Touched_HMRCAuth)
                .Add("EncSenderPassword", Sndr.encSenderPassword, Sndr.Touched_encSenderPassword)
                .Add("EncSenderID", Sndr.encSenderID, Sndr.Touched_encSenderID)
                .Add("EncSenderType", Encrypt(crypt, Sndr.SenderType), Sndr.Touched_SenderType)
                .Add("EncAccessToken", Encrypt(crypt, Sndr.AccessToken), Sndr.Touched_AccessToken)
                .Add("EncRefreshToken", Encrypt(crypt, Sndr.RefreshToken), Sndr.Touched_RefreshToken)
                .Add("EncExpDateUTC", Encrypt(crypt, Sndr.ExpDateUTC), Sndr.Touched_ExpDateUTC)
                ' AuthDate goes through AddD, the builder's date path, rather than being encrypted
                ' like the token expiry.
                .AddD("AuthDate", Sndr.AuthDate, Sndr.Touched_AuthDate)
                .Add("ExtRef", Sndr.ExtRef, Sndr.Touched_ExtRef)
                .Add("EncARN", Encrypt(crypt, Sndr.ARN), Sndr.Touched_ARN)
                Dim Cmd As New OleDbCommand(.BuildStatement, m_con)
                ' An empty statement exits before anything runs, which also skips the ID update
                ' and SetOrigs.
                If Cmd.CommandText = "" Then Exit Try
                .SetParameters(Cmd)
                Cmd.ExecuteNonQuery()
                If .IsInsert Then
                    ' The generated key is read from the same connection immediately after the
                    ' insert.
                    Sndr.sndrID = cLongS(IDENTITY(m_con))
                End If
                ' Resetting the originals here means the next save writes only the fields touched
                ' after this point.
                Sndr.SetOrigs()
            End With
        Catch ex As Exception
            ' This follows the same Verbose rule as SaveVATReg: show and swallow the error, or
            ' re-throw it to the caller.
            If Verbose Then ShowErr(ex) : Exit Try
            Throw ex
        End Try
    End Sub

End Class
