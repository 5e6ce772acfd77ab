Imports EvtaNor
Imports LandaVio

''' <summary>
''' The HMRC jobs through EvtaNor's cVATSub as the program calls it, in test mode, against the HMRC
''' sandbox stand-in (stubs/Servers, on port STANDIN_PORT, else 8790), each on a fresh blank
''' database with the sandbox address in a temporary user settings file.
''' </summary>
Public Class HmrcTests
    Implements IDisposable

    Private ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "VATProTests", Guid.NewGuid().ToString("N"))
    Private ReadOnly USF As String = IO.Path.Combine(Folder, "usersettings.xml")
    Private ReadOnly Con As DataConnection
    Friend Shared ReadOnly SandboxURL As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("STANDIN_PORT"), "8790")

    Public Sub New()
        Me.New(New DataConnection(TestData.BlankDatabase(), "DATA_PASSWORD_PLACEHOLDER"))
        Con.Open()
    End Sub

    ''' <summary>
    ''' The helpers below on a data connection already open (the program's, for the screens' tests).
    ''' </summary>
    Friend Sub New(ByVal Con As DataConnection)
        Me.Con = Con
        IO.Directory.CreateDirectory(Folder)
        IO.File.WriteAllText(USF, "<VATPRO><TestSettings><ServerStatus>1</ServerStatus><SandboxURL>" & SandboxURL & "</SandboxURL></TestSettings></VATPRO>")
        ' As the program's start does: the sign-in window's browser engine, and the user's Windows
        ' identity (My.User) for the fraud-prevention headers.
        Environment.SetEnvironmentVariable("MONO_BROWSER_ENGINE", "webkit")
        AppDomain.CurrentDomain.SetPrincipalPolicy(Security.Principal.PrincipalPolicy.WindowsPrincipal)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Con.Close()
    End Sub

    ''' <summary>
    ''' A cVATSub as the program makes one, in the sandbox; IsAPI as the API class sets it.
    ''' </summary>
    Private Function Client(ByVal IDs As Long(), Optional ByVal IsAPI As Boolean = True) As cVATSub
        Return New cVATSub(Con, True, IDs, False, USF, Folder, "SER1", "PIN1", "LIC1", 800, 600, "VAT Pro", "1.0.0", IsAPI) With {.IsAPI = IsAPI}
    End Function

    ''' <summary>
    ''' A sandbox organisation, saved as a registration of a new sender (an agent when ARN is
    ''' given); returns the registration's id, and the sender's in SndrID.
    ''' </summary>
    Friend Function NewClient(ByRef SndrID As Long, Optional ByVal ARN As String = "") As VATReg
        Dim U As NewUser = Client(Nothing).CreateTestUSer()
        Assert.Matches("^\d{9}$", U.VRN)
        Dim S As SenderRec = Con.GetSenderRec(0, False)
        S.SenderName = "Sender " & U.VRN
        S.ARN = ARN
        Con.SaveSenderRec(S, False)
        SndrID = S.sndrID
        Dim R As New VATReg With {.CompanyName = "Company " & U.VRN, .VRN = U.VRN, .sndrID = CStr(SndrID), .VatRegDate = U.FirstRegDate, .ClientType = "B"}
        Con.SaveVATReg(R, False)
        Return Con.GetVATReg(R.ID)
    End Function

    ''' <summary>
    ''' Signs the sender in as frmSndrs does: the sign-in window shows HMRC's page, which answers
    ''' with a code; the user closes the window. Authorise, when given, is the call that signs in.
    ''' </summary>
    Friend Sub SignIn(ByVal SndrID As Long, Optional ByVal Authorise As Func(Of Boolean) = Nothing)
        Dim Started As Date = Now
        Using T As New Timer With {.Interval = 100}
            AddHandler T.Tick, Sub()
                                   For Each F As Form1 In Application.OpenForms.OfType(Of Form1).ToList
                                       If F.AuthToken <> "" OrElse (Now - Started).TotalSeconds > 30 Then F.Close()
                                   Next
                               End Sub
            T.Start()
            Assert.True(If(Authorise, Function() Client(Nothing).Authorise(SndrID, False))())
        End Using
    End Sub

    Friend Function NewReturn(ByVal Reg As VATReg, ByVal Period As VATProTypes.Obligation, ByVal Sales As Decimal, ByVal Purchases As Decimal,
                               Optional ByVal Total As Decimal? = Nothing) As Long
        Dim R As New VATReturn With {.vatRegistrationID = CStr(Reg.ID), .calcVatTots = "False", .periodStartDate = Format(Period.Start, "yyyy-MM-dd"),
            .periodEndDate = Format(Period.End, "yyyy-MM-dd"), .returnDueDate = Format(Period.Due, "yyyy-MM-dd"), .VATSales = Sales, .VATAquisitions = 0,
            .VATTotal = If(Total, Sales), .VATPurchases = Purchases, .VATNet = Math.Abs(If(Total, Sales) - Purchases), .totalSales = Sales * 5, .totalPurchases = Purchases * 5}
        Assert.True(Con.SaveVATRet(R, False))
        Return R.vatRetID
    End Function

    Friend Function Obligations(ByVal Reg As VATReg, ByVal Status As String, Optional ByVal FromDt As Date = Nothing, Optional ByVal ToDt As Date = Nothing) As VATProTypes.Obligation()
        Dim C As cVATSub = Client({Reg.ID})
        C.Stat = Status
        C.StartDt = FromDt : C.HasStartDt = FromDt <> Nothing
        C.EndDt = ToDt : C.HasEndDt = ToDt <> Nothing
        Assert.True(C.ListObligations(), C.LastErrDesc)
        Return C.ObligationsRec.ToArray
    End Function

    ' Job: authorise a sender. The tokens are saved encrypted on the sender and read back; an
    ' expired token is refreshed before use, and a token HMRC refuses (401) is refreshed once and the
    ' call made again.
    <Fact>
    Public Sub Authorise_SavesTokens_RefreshesExpiredAndRefused()
        Dim SndrID As Long
        Dim Reg As VATReg = NewClient(SndrID)
        SignIn(SndrID)
        Dim S As SenderRec = Con.GetSenderRec(SndrID, False)
        Assert.True(LandaVio.GlobalProcs.SToB(S.HMRCAuth))
        Assert.Matches("^[0-9a-f]{32}$", S.AccessToken)
        Assert.True(CDate(S.ExpDateUTC) > Now.AddHours(3))
        Dim Raw As New System.Data.OleDb.OleDbCommand("SELECT EncAccessToken FROM Senders WHERE sndrID=?", Con.DB_Con)
        Raw.Parameters.AddWithValue("[sndrID]", SndrID)
        Dim Rd = Raw.ExecuteReader()
        Assert.True(Rd.Read())
        Assert.DoesNotContain(S.AccessToken, CStr(Rd("EncAccessToken")))
        Rd.Close()

        Dim Keys As API_Base = Con.API_GetVATRetDataBaseDataForSender(SndrID)
        Keys.ExpDateUTC = Format(Date.UtcNow.AddHours(-1), "u")
        Con.API_SaveKeys(Keys, False)
        Assert.NotEmpty(Obligations(Reg, "O"))
        Dim Refreshed As SenderRec = Con.GetSenderRec(SndrID, False)
        Assert.NotEqual(S.AccessToken, Refreshed.AccessToken)
        Assert.NotEqual(S.RefreshToken, Refreshed.RefreshToken)

        Keys = Con.API_GetVATRetDataBaseDataForSender(SndrID)
        Keys.AccessToken = "not-a-token"
        Con.API_SaveKeys(Keys, False)
        Assert.NotEmpty(Obligations(Reg, "O"))
        Assert.Matches("^[0-9a-f]{32}$", Con.GetSenderRec(SndrID, False).AccessToken)
    End Sub

    ' Job: submit a VAT return for an open obligation (the period key found from the return's
    ' dates), and the refusals: no obligation for the period, a return already submitted, boxes
    ' that don't add up. HMRC's answers reach the list of failures worded as the code words them.
    <Fact>
    Public Sub SubmitReturn_ForAnOpenObligation_AndTheRefusals()
        Dim SndrID As Long
        Dim Reg As VATReg = NewClient(SndrID)
        SignIn(SndrID)
        Dim Open As VATProTypes.Obligation() = Obligations(Reg, "O")
        Dim RetID As Long = NewReturn(Reg, Open(0), 1000D, 400D)
        Dim C As cVATSub = Client({RetID}, False)
        Assert.True(C.SubmitReturns())
        Dim Sent As VATReturn = Con.GetVatRet(RetID)
        Assert.True(LandaVio.GlobalProcs.SToB(Sent.IsSubmitted))
        Assert.Equal(Open(0).PeriodKey, Sent.PeriodKey)
        Assert.Matches("^\d{12}$", Sent.formBundleNumber)
        Assert.NotEqual("", C.RecID)
        Assert.Equal(Open(0).PeriodKey, Obligations(Reg, "F", Open(0).Start, Open(0).End).Single().PeriodKey)

        Dim Failures = Function(Ret As Long) As String
                           Dim F As cVATSub = Client({Ret}, False)
                           Assert.False(F.SubmitReturns())
                           Return String.Join(" | ", F.Failed.Select(Function(I) I.SubItems(I.SubItems.Count - 1).Text)) & " | " & F.LastErrCode
                       End Function
        Assert.Equal("(403): The VAT return was already submitted for the given period. | DUPLICATE_SUBMISSION", Failures(RetID))
        Dim NoPeriod As New VATProTypes.Obligation(Open(0).Start.AddDays(1), Open(0).End, Open(0).Due, "O", "", Nothing)
        Assert.Equal("No VAT Obligation exists for the period | NO_PERIOD", Failures(NewReturn(Reg, NoPeriod, 10D, 0D)))
        Assert.Equal("(400): totalVatDue should be equal to vatDueSales + vatDueAcquisitions | INVALID_REQUEST", Failures(NewReturn(Reg, Open(1), 100D, 0D, 90D)))
    End Sub

    ' Jobs: list obligations (open, fulfilled, by dates), get a submitted return, liabilities,
    ' payments, penalties and financial details, as HMRC derives them from the returns: one sent
    ' late, whose VAT is still owed, and one sent on time, paid by direct debit.
    <Fact>
    Public Sub RetrieveObligationsReturnsLiabilitiesPaymentsPenaltiesAndFinancialDetails()
        Dim SndrID As Long
        Dim Reg As VATReg = NewClient(SndrID)
        SignIn(SndrID)
        Dim Open As VATProTypes.Obligation() = Obligations(Reg, "O")
        Assert.Equal(5, Open.Length)
        Assert.True(Client({NewReturn(Reg, Open(0), 500D, 200D)}, False).SubmitReturns())
        Assert.True(Client({NewReturn(Reg, Open(3), 800D, 100D)}, False).SubmitReturns())
        Assert.Equal({Open(0).PeriodKey, Open(3).PeriodKey}, Obligations(Reg, "F", Open(0).Start, Open(3).End).Select(Function(O) O.PeriodKey))
        Assert.Equal({Open(1).PeriodKey}, Obligations(Reg, "", Open(1).Start, Open(1).End.AddDays(-1)).Select(Function(O) O.PeriodKey))

        Dim C As cVATSub = Client({Reg.ID})
        C.PKeyForRet = Open(3).PeriodKey
        Assert.True(C.GetReturn())
        Assert.Equal({"800.00", "100.00", "700.00", "4000.00"}, {C.VatReturnsRec(0).vatDueSales, C.VatReturnsRec(0).vatReclaimedCurrPeriod, C.VatReturnsRec(0).netVatDue, C.VatReturnsRec(0).totalValueSalesExVAT})

        C = Client({Reg.ID})
        C.StartDt = Open(0).Start : C.EndDt = Open(4).Start
        Assert.True(C.ListLiabilities())
        Assert.Equal({"300.00 300.00", "700.00 0.00"}, C.LiabilitiesRec.Select(Function(L) L.OriginalAmount & " " & L.OutstandingAmount))
        Assert.True(C.ListPayments())
        Assert.Equal("700.00", C.PaymentsRec.Single().Amount)

        Assert.True(C.ListPenalties())
        Assert.Equal(1, C.PenaltiesRec.summary_activePenaltyPoints)
        Dim LPP As VATProTypes.Penalties.latePaymentPenalty_Details = C.PenaltiesRec.latePaymentPenalty.Single()
        Assert.Equal(6D, LPP.penaltyAmountPosted)
        C.vrID = Reg.ID
        C.pcr = LPP.principalChargeReference
        C.GetFinancialDets()
        Assert.Equal("300", C.FinancialDet.totalBalance)
        Assert.Equal("300", C.FinancialDet.documentDetails.Single().documentOutstandingAmount)
        C.pcr = "XM0000000000000"
        C.GetFinancialDets()
        Assert.Null(C.FinancialDet)
        Assert.Equal("404", C.LastErrCode)
    End Sub

    ' Jobs: check a VAT number (known, unknown, with a requester); make a sandbox agent; and the
    ' fraud-prevention headers the program sends pass HMRC's check.
    <Fact>
    Public Sub CheckVATNumber_TestAgent_AndFraudHeaders()
        Dim SndrID As Long
        Dim Reg As VATReg = NewClient(SndrID)
        Dim C As cVATSub = Client(Nothing)
        Dim Known As ValidVRN = C.ValidateVRN(Reg.VRN, "", False)
        Assert.False(Known.IsErr, Known.ErrMsg)
        Assert.Equal(Reg.VRN, Known.Target_VATNumber)
        Assert.Equal("1 High Street, Leeds", Known.Target_Address_CommaSep)
        Assert.NotEqual("", C.ValidateVRN(Reg.VRN, Reg.VRN, False).ConsultationNumber)
        Dim Unknown As ValidVRN = C.ValidateVRN("111111111", "", False)
        Assert.True(Unknown.IsErr)
        Assert.Equal("targetVrn does not match a registered company", Unknown.ErrMsg)
        Dim BadRequester As ValidVRN = C.ValidateVRN(Reg.VRN, "111111111", False)
        Assert.True(BadRequester.IsErr AndAlso BadRequester.IsRequesterError)

        Dim A As NewAUser = C.CreateATestUSer()
        Assert.Matches("^[A-Z]ARN\d{7}$", A.ARN)
        Assert.NotEqual("", A.groupID)

        Assert.Matches("""code"":""(VALID_HEADERS|POTENTIALLY_INVALID_HEADERS)""", C.TestHeaders())
    End Sub

    ' Jobs: an agent asks a client for authorisation, lists and reads its requests, cancels one;
    ' once the client accepts another, the relationship check finds it. As the agent screens do.
    <Fact>
    Public Sub AgentInvitations_RequestListCancel_AndRelationship()
        Dim ARN As String = Client(Nothing).CreateATestUSer().ARN
        Dim SndrID As Long
        Dim Reg As VATReg = NewClient(SndrID, ARN)
        SignIn(SndrID)
        Dim C As cVATSub = Client({SndrID}, False)
        C.AgntID = {New AgentIDS(SndrID, Reg.ID)}
        Assert.True(C.SubmitAgentAuth(), C.LastErrCode & C.LastErrDesc)
        Dim InvID As String = Con.API_GetInvitationData(C.AgntID(0)).InvitationID
        Assert.Matches("^C[A-Z0-9]{12}$", InvID)
        Assert.False(C.CheckRelationShip())
        Assert.Equal("(404): Relationship is inactive. Agent cannot act on behalf of the client.", C.Failed.Single().SubItems(2).Text)

        Assert.True(C.ListAuthRequests())
        Assert.Equal({"Pending", InvID}, {C.Success.Single().SubItems(3).Text, C.Success.Single().SubItems(5).Text})
        Assert.True(C.DeleteInvitations())
        Assert.True(C.GetInvitations())
        Assert.Equal("Cancelled", C.Success.Single().SubItems(3).Text)

        Assert.True(C.SubmitAgentAuth())
        Assert.True(C.AccetoInvitation(Con.API_GetInvitationData(C.AgntID(0)).InvitationID, True))
        Assert.True(C.CheckRelationShip())
        Assert.True(C.CheckRelationShip(SndrID, Reg.VRN, Reg.VatRegDate), String.Join(";", C.Failed.Select(Function(F) F.SubItems(2).Text)))
    End Sub

End Class
