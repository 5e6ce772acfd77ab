' Runs calls to the tax gateway's VAT number lookup, sandbox test-user creation, invitation
' authorisation and fraud-prevention header validation endpoints, and reads their JSON replies
' with Newtonsoft.Json. Each public method calls a protected helper that builds the URL and sends
' through SendDataApp or SendDataNoAuth. The public method then branches on ResponseStat.Code,
' parsing the body on success and passing error text to AppErrMsg otherwise. SendDataApp adds the
' app bearer token and fraud headers, and turns HTTP error replies into a ResponseStat instead of
' an exception. The Process methods walk obligation, liability and penalty JSON for a record R,
' feeding per-item callbacks or the shared PenaltiesRec and, outside API mode, rows in Success.
Imports System.Net
Imports LandaVio
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports VATProTypes

Partial Public Class cVATSub

    ''' <summary>
    ''' Always returns a ValidVRN: failures are recorded in IsErr and ErrMsg, and every exception is
    ''' caught here, so none reaches the caller. An empty ReqVRN makes a simple lookup. A filled one
    ''' also copies the requester and consultation number from the reply. IsVerbos only controls
    ''' whether failures are also reported through AppErrMsg.
    ''' </summary>
    Public Function ValidateVRN(VRN As String, ReqVRN As String, Optional IsVerbos As Boolean = True) As ValidVRN
        Dim ValVRN As New ValidVRN
        Try
            ' ReqVRN "" gives IsSimple = True, which later skips the requester fields; any other
            ' value gives False.
            ValVRN.IsSimple = (ReqVRN = "")
            ' These are set before the call so that, if it fails before parsing, the result still
            ' names the number checked and the requester.
            ValVRN.Target_VATNumber = VRN
            ValVRN.Requester = ReqVRN
            ValVRN.IsErr = False
            ValVRN.IsRequesterError = False
            Dim ResStr As ResponseStat = GetValidVRN(VRN, ReqVRN)
            Select Case ResStr.Code
                ' Any 2xx code counts as success; an empty body leaves only the fields set above.
                Case 200 To 299
                    If ResStr.Msg <> "" Then
                        Dim BusDetRes As JObject = JObject.Parse(ResStr.Msg)
                        ValVRN.Target_Name = CType(BusDetRes.SelectToken("target.name"), String)
                        ' Replaces the input number with the one echoed in the reply; a missing
                        ' token becomes Nothing.
                        ValVRN.Target_VATNumber = CType(BusDetRes.SelectToken("target.vatNumber"), String)
                        ValVRN.Target_Address1 = CType(BusDetRes.SelectToken("target.address.line1"), String)
                        ValVRN.Target_Address2 = CType(BusDetRes.SelectToken("target.address.line2"), String)
                        ValVRN.Target_Address3 = CType(BusDetRes.SelectToken("target.address.line3"), String)
                        ValVRN.Target_Address4 = CType(BusDetRes.SelectToken("target.address.line4"), String)
                        ValVRN.Target_Address5 = CType(BusDetRes.SelectToken("target.address.line5"), String)
                        ValVRN.Target_Postcode = CType(BusDetRes.SelectToken("target.address.postcode"), String)
                        ValVRN.Target_CountryCode = CType(BusDetRes.SelectToken("target.address.countryCode"), String)
                        ' Requester and consultation number are read only for a check made with a
                        ' requester number.
                        If Not ValVRN.IsSimple Then
                            ValVRN.Requester = CType(BusDetRes.SelectToken("requester"), String)
                            ValVRN.ConsultationNumber = CType(BusDetRes.SelectToken("consultationNumber"), String)
                        End If
                        ' A missing or unparsable processingDate is ignored here, leaving
                        ' ProcessingDate unset without marking the check as failed.
                        Try
                            Dim DT As Date = CType(BusDetRes.SelectToken("processingDate"), Date)
                            ' Uses a 24-hour clock with zero padding, so 2:05:09 PM is written as
                            ' 14:05:09 after the year-month-day part.
                            ValVRN.ProcessingDate = Format(DT, "yyyy-MM-dd HH:mm:ss")
                        Catch ex As Exception

                        End Try
                    End If
                ' For 4xx and 5xx codes, the error body is broken into messages by
                ' GetErrorsFromStringVRNC, which is also handed the IsRequesterError flag. ErrM
                ' stays Nothing when the body is empty.
                Case 400 To 599
                    Dim ErrM() As String = Nothing
                    If ResStr.Msg <> "" Then ErrM = GetErrorsFromStringVRNC(ResStr.Msg, ValVRN.IsRequesterError)
                    ' BuildMsgString merges the parsed messages with the transport error text into
                    ' the single ErrMsg string.
                    ValVRN.ErrMsg = BuildMsgString(ErrM, ResStr.ErrMsg)
                    ValVRN.IsErr = True
                    If IsVerbos Then AppErrMsg(ErrM, ResStr.ErrMsg, ResStr.Code)
                ' Codes outside 200–599 are also treated as errors; unlike the branch above, this
                ' one also passes WebExcErr to AppErrMsg.
                Case Else
                    Dim ErrM() As String = Nothing
                    If ResStr.Msg <> "" Then ErrM = GetErrorsFromStringVRNC(ResStr.Msg, ValVRN.IsRequesterError)
                    ValVRN.ErrMsg = BuildMsgString(ErrM, ResStr.ErrMsg)
                    ValVRN.IsErr = True
                    If IsVerbos Then AppErrMsg(ErrM, ResStr.ErrMsg, ResStr.Code, ResStr.WebExcErr)
            End Select

        Catch ex As WebException
            ' Reached when SendDataApp rethrows a WebException that carries no HTTP response; the
            ' trailing True is what sets this AppErrMsg call apart from the general catch below.
            ValVRN.IsErr = True
            ValVRN.ErrMsg = ex.Message
            If IsVerbos Then AppErrMsg({ex.Message}, "", "", True)
        Catch ex As Exception
            ValVRN.IsErr = True
            ValVRN.ErrMsg = ex.Message
            If IsVerbos Then AppErrMsg({ex.Message}, "", "")
        End Try
        Return ValVRN
    End Function
    ''' <summary>
    ''' Asks the sandbox to create a test organisation and returns its VRN, user ID, password and
    ''' registration date. Returns Nothing on any failure, and also on a 201 with an empty body.
    ''' Errors go to AppErrMsg unconditionally, with no verbose switch.
    ''' </summary>
    Public Function CreateTestUSer() As NewUser
        Dim Res1 As NewUser = Nothing

        Try
            Dim ResStr As ResponseStat = CreateOrg()
            Select Case ResStr.Code
                ' Only 201 Created counts as success; any other code, including 200, goes to the
                ' error branch.
                Case 201
                    If ResStr.Msg <> "" Then
                        Res1 = New NewUser

                        Dim UsrTestRes As JObject = JObject.Parse(ResStr.Msg)
                        ' Each field is read as a string; a key missing from the reply leaves that
                        ' property Nothing instead of failing.
                        Res1.VRN = CType(UsrTestRes.SelectToken("vrn"), String)
                        Res1.userID = CType(UsrTestRes.SelectToken("userId"), String)
                        Res1.userPwd = CType(UsrTestRes.SelectToken("password"), String)
                        Res1.FirstRegDate = CType(UsrTestRes.SelectToken("vatRegistrationDate"), String)
                    End If
                Case Else
                    Dim ErrM() As String = Nothing
                    If ResStr.Msg <> "" Then ErrM = GetErrorsFromString(ResStr.Msg)
                    AppErrMsg(ErrM, ResStr.ErrMsg, ResStr.Code, ResStr.WebExcErr)
            End Select

        Catch ex As WebException
            AppErrMsg({ex.Message}, "", "", True)
        Catch ex As Exception
            AppErrMsg({ex.Message}, "", "")
        End Try
        Return Res1
    End Function
    ''' <summary>
    ''' Follows the same flow as CreateTestUSer, but for an agent test user. It returns Nothing on
    ''' failure and maps agentServicesAccountNumber to ARN and groupIdentifier to groupID.
    ''' </summary>
    Public Function CreateATestUSer() As NewAUser
        Dim Res1 As NewAUser = Nothing

        Try
            Dim ResStr As ResponseStat = CreateAA()
            Select Case ResStr.Code
                Case 201
                    If ResStr.Msg <> "" Then
                        Res1 = New NewAUser

                        Dim UsrTestRes As JObject = JObject.Parse(ResStr.Msg)
                        Res1.userID = CType(UsrTestRes.SelectToken("userId"), String)
                        Res1.userPwd = CType(UsrTestRes.SelectToken("password"), String)
                        Res1.userFullNamen = CType(UsrTestRes.SelectToken("userFullName"), String)
                        Res1.emailAddress = CType(UsrTestRes.SelectToken("emailAddress"), String)
                        Res1.ARN = CType(UsrTestRes.SelectToken("agentServicesAccountNumber"), String)
                        Res1.groupID = CType(UsrTestRes.SelectToken("groupIdentifier"), String)
                    End If
                Case Else
                    Dim ErrM() As String = Nothing
                    If ResStr.Msg <> "" Then ErrM = GetErrorsFromString(ResStr.Msg)
                    AppErrMsg(ErrM, ResStr.ErrMsg, ResStr.Code, ResStr.WebExcErr)
            End Select

        Catch ex As WebException
            AppErrMsg({ex.Message}, "", "", True)
        Catch ex As Exception
            AppErrMsg({ex.Message}, "", "")
        End Try
        Return Res1
    End Function
    ''' <summary>
    ''' Sends an accept or reject (Accp) for invitation InvID and returns True when the reply code
    ''' is 200, 202 or 204.
    ''' </summary>
    Public Function AccetoInvitation(InvID As String, Accp As Boolean) As Boolean
        Dim ret As Boolean = False

        Try
            Dim ResStr As ResponseStat = AuthoriseInv(InvID, Accp)
            Select Case ResStr.Code
                Case 200, 202, 204
                    ret = True
                ' A 500 also returns True, but it reports a gateway error through AppErrMsg, so
                ' callers see success plus a logged message.
                Case 500
                    ret = True
                    AppErrMsg(Nothing, "The HMRC Gateway encountered an error", "500", True)
                Case Else
                    Dim ErrM() As String = Nothing
                    If ResStr.Msg <> "" Then ErrM = GetErrorsFromString(ResStr.Msg)
                    AppErrMsg(ErrM, ResStr.ErrMsg, ResStr.Code, ResStr.WebExcErr)
            End Select

        Catch ex As WebException
            AppErrMsg({ex.Message}, "", "", True)
        Catch ex As Exception
            AppErrMsg({ex.Message}, "", "")
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Sends a GET to the header validation endpoint for api and returns the raw response body on
    ''' 200 or 201. On other codes, and on exceptions, it returns "".
    ''' </summary>
    Public Function TestHeaders(Optional api As String = "") As String
        Dim RetStr As String = ""
        Try
            Dim ResStr As ResponseStat = TestFraudPrevHdrs(api)
            Select Case ResStr.Code
                Case 200 To 201
                    If ResStr.Msg <> "" Then
                        RetStr = ResStr.Msg
                    End If
                Case 500
                    ' Assigning the Boolean to a String stores the text "True", which is what
                    ' callers receive for a 500.
                    RetStr = True
                    AppErrMsg(Nothing, "The HMRC Gateway encountered an error", "500", True)
                Case Else
                    Dim ErrM() As String = Nothing
                    If ResStr.Msg <> "" Then ErrM = GetErrorsFromString(ResStr.Msg)
                    AppErrMsg(ErrM, ResStr.ErrMsg, ResStr.Code, ResStr.WebExcErr)
            End Select

        Catch ex As WebException
            AppErrMsg({ex.Message}, "", "", True)
        Catch ex As Exception
            AppErrMsg({ex.Message}, "", "")
        End Try
        Return RetStr
    End Function
    ''' <summary>
    ''' Builds the lookup URL from both numbers and passes an empty body, so SendDataApp sends a
    ''' GET.
    ''' </summary>
    Protected Function GetValidVRN(VRN As String, RVRN As String) As ResponseStat
        Dim UsrOrgURL As String = ValidVRN(VRN, RVRN)
        Dim ResStr As ResponseStat = SendDataApp(UsrOrgURL, "")

        Return ResStr
    End Function
    ''' <summary>
    ''' Posts the JSON from BuildJSONForOrg to the test organisation URL; the non-empty body makes
    ''' SendDataApp use POST.
    ''' </summary>
    Protected Function CreateOrg() As ResponseStat
        Dim UsrOrgURL As String = TestUserOrganisations
        Dim DataTxt As String = BuildJSONForOrg()
        Dim ResStr As ResponseStat = SendDataApp(UsrOrgURL, DataTxt)

        Return ResStr
    End Function
    ''' <summary>
    ''' Posts the JSON from BuildJSONForAA to the test agent URL; as with CreateOrg, the non-empty
    ''' body makes it a POST.
    ''' </summary>
    Protected Function CreateAA() As ResponseStat
        Dim UsrAAURL As String = TestUseragents
        Dim DataTxt As String = BuildJSONForAA()
        Dim ResStr As ResponseStat = SendDataApp(UsrAAURL, DataTxt)

        Return ResStr
    End Function
    ''' <summary>
    ''' Unlike the other helpers, this one sends through SendDataNoAuth and passes the Accept flag
    ''' itself rather than a JSON string.
    ''' </summary>
    Protected Function AuthoriseInv(InvID As String, Accept As Boolean) As ResponseStat
        Dim UsrOrgURL As String = AuthoriseInitation(InvID)
        Dim ResStr As ResponseStat = SendDataNoAuth(UsrOrgURL, Accept)

        Return ResStr
    End Function
    ''' <summary>
    ''' Sends through SendDataApp, so the endpoint receives the same fraud-prevention headers that
    ''' AddFraudHeaders puts on every app-token request.
    ''' </summary>
    Protected Function TestFraudPrevHdrs(API As String) As ResponseStat
        Dim UsrOrgURL As String = ValidateFraudPrevHdrs(API)
        Dim ResStr As ResponseStat = SendDataApp(UsrOrgURL, "")

        Return ResStr
    End Function
    ''' <summary>
    ''' Dispatches Json Request to HMRC using APP access token
    ''' </summary>
    ''' <param name="Data">Data to be passed to web page.</param>
    Protected Function SendDataApp(URL As String, Data As String) As ResponseStat
        ' Runs on every request, before the app token is fetched and the request is created.
        SetSPEndP()
        Dim AccTok As String = GetAppAccToken()

        Dim wRequest As HttpWebRequest = DirectCast(WebRequest.Create(URL), HttpWebRequest)
        wRequest.Proxy = Proxy

        ' Asks for version 1.0 of the JSON media type in the reply.
        wRequest.Accept = "application/vnd.hmrc.1.0+json"
        wRequest.ContentType = "application/json"
        wRequest.Headers("Authorization") = "Bearer " & AccTok
        ' AddFraudHeaders adds its headers to wRequest and returns text that is stored in every
        ' ResponseStat built below, both success and error.
        Dim fraudPrevHeaders As String = AddFraudHeaders(wRequest)


        ' The body decides the verb: non-empty Data gives a POST and is written to the request
        ' stream before GetResponse, which must come after the body is complete. Empty Data gives
        ' a GET with no body.
        If Data <> "" Then
            wRequest.Method = "POST"
            Using Sendingstream As System.IO.Stream = wRequest.GetRequestStream
                Using writer As New System.IO.StreamWriter(Sendingstream)
                    writer.Write(Data)
                    writer.Close()
                End Using
                Sendingstream.Close()
            End Using
        Else
            wRequest.Method = "GET"
        End If

        Try
            Dim myHttpWebResponse As HttpWebResponse = DirectCast(wRequest.GetResponse(), HttpWebResponse)

            ' For a success reply, the body, the status code (passed twice), empty error text and
            ' False are packed into the ResponseStat that callers branch on.
            Return New ResponseStat(GetResponseBody(myHttpWebResponse), myHttpWebResponse.StatusCode, "", myHttpWebResponse.StatusCode, False, fraudPrevHeaders)

        Catch wex As WebException
            ' HttpWebRequest throws for 4xx and 5xx replies but keeps the response on the
            ' exception. Reading it here returns the error body and status as a normal
            ' ResponseStat, flagged True.
            Dim Errres As HttpWebResponse = CType(wex.Response, HttpWebResponse)
            ' With no response at all, as on a connection failure or timeout, the exception is
            ' rethrown. It then reaches the caller's WebException handler.
            If Errres Is Nothing Then Throw

            Return New ResponseStat(GetResponseBody(Errres), Errres.StatusCode, wex.Message, Errres.StatusCode, True, fraudPrevHeaders)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Passes each entry of the top-level obligations array, as six strings, to ObligationSuc
    ''' together with R. Returns True only if at least one entry was handled, so a missing or empty
    ''' array gives False. Text that is not a JSON object makes JObject.Parse throw to the caller.
    ''' </summary>
    Protected Function ProcessObligations(R As LandaVio.API_Base, JSONTxt As String) As Boolean
        Dim Retr As Boolean = False
        Dim objBusRes = JObject.Parse(JSONTxt)
        Dim Res = objBusRes.SelectTokens("obligations")

        Dim jsonArr As Newtonsoft.Json.Linq.JArray
        ' A missing obligations key gives Nothing, which skips the loop below.
        jsonArr = objBusRes("obligations")

        If Not jsonArr Is Nothing Then
            For i As Integer = 0 To jsonArr.Count - 1
                ' Each field is read by an indexed path; for example, i = 2 reads
                ' "obligations[2].start". A missing field comes back as Nothing.
                Dim start = CType(objBusRes.SelectToken("obligations[" & i & "].start"), String)
                Dim [end] = CType(objBusRes.SelectToken("obligations[" & i & "].end"), String)
                Dim due = CType(objBusRes.SelectToken("obligations[" & i & "].due"), String)
                Dim status = CType(objBusRes.SelectToken("obligations[" & i & "].status"), String)
                Dim received = CType(objBusRes.SelectToken("obligations[" & i & "].received"), String)
                Dim periodKey = CType(objBusRes.SelectToken("obligations[" & i & "].periodKey"), String)
                ObligationSuc(R, start, [end], due, status, received, periodKey)
                Retr = True
            Next
        End If

        Return Retr
    End Function
    ''' <summary>
    ''' Handles the liabilities array the same way ProcessObligations handles obligations. Each
    ''' entry's period bounds, type, amounts and due date go to liabilitiesSuc with R. Returns True
    ''' only if at least one entry was handled.
    ''' </summary>
    Protected Function ProcessLiabilities(R As LandaVio.API_Base, JSONTxt As String) As Boolean
        Dim Retr As Boolean = False
        Dim objBusRes = JObject.Parse(JSONTxt)
        Dim Res = objBusRes.SelectTokens("liabilities")

        Dim jsonArr As Newtonsoft.Json.Linq.JArray
        jsonArr = objBusRes("liabilities")

        If Not jsonArr Is Nothing Then
            For i As Integer = 0 To jsonArr.Count - 1
                ' The period bounds sit one level deeper, under taxPeriod, so the paths name both
                ' levels.
                Dim fromF = CType(objBusRes.SelectToken("liabilities[" & i & "].taxPeriod.from"), String)
                Dim ToF = CType(objBusRes.SelectToken("liabilities[" & i & "].taxPeriod.to"), String)
                Dim type = CType(objBusRes.SelectToken("liabilities[" & i & "].type"), String)
                ' Amounts are passed on as strings, leaving any number formatting to
                ' liabilitiesSuc.
                Dim originalAmount = CType(objBusRes.SelectToken("liabilities[" & i & "].originalAmount"), String)
                Dim outstandingAmount = CType(objBusRes.SelectToken("liabilities[" & i & "].outstandingAmount"), String)
                Dim due = CType(objBusRes.SelectToken("liabilities[" & i & "].due"), String)
                liabilitiesSuc(R, fromF, ToF, type, originalAmount, outstandingAmount, due)
                Retr = True
            Next
        End If

        Return Retr
    End Function
    ''' <summary>
    ''' Builds a fresh PenaltiesRec from penalty JSON: string totals, the late-submission summary,
    ''' late-submission details and late-payment details, each with their nested lists. Returns True
    ''' when latePaymentPenalty.details is present or, outside API mode, when any list row is added.
    ''' </summary>
    Protected Function ProcessPenalties(R As LandaVio.API_Base, JSONTxt As String) As Boolean
        Dim Retr As Boolean = False
        Dim objBusRes = JObject.Parse(JSONTxt)

        ' A new record is made on every call, so data from an earlier call is dropped. Every list
        ' row added below points to this object.
        PenaltiesRec = New VATProTypes.Penalties
        PenaltiesRec.total_LSPTotalValue = CType(objBusRes.SelectToken("totalisations.lateSubmissionPenaltyTotalValue"), String)
        PenaltiesRec.total_penalisedPrincipalTotal = CType(objBusRes.SelectToken("totalisations.penalisedPrincipalTotal"), String)
        PenaltiesRec.total_LPPPostedTotal = CType(objBusRes.SelectToken("totalisations.latePaymentPenaltyPostedTotal"), String)
        PenaltiesRec.total_LPPEstimatedTotal = CType(objBusRes.SelectToken("totalisations.latePaymentPenaltyEstimateTotal"), String)

        ' Summary values go through ToInt, ToDate and ToDec, while the totals above stay as plain
        ' strings.
        PenaltiesRec.summary_activePenaltyPoints = ToInt(objBusRes.SelectToken("lateSubmissionPenalty.summary.activePenaltyPoints"))
        PenaltiesRec.summary_inactivePenaltyPoints = ToInt(objBusRes.SelectToken("lateSubmissionPenalty.summary.inactivePenaltyPoints"))
        PenaltiesRec.summary_PoCAchievementDate = ToDate(objBusRes.SelectToken("lateSubmissionPenalty.summary.periodOfComplianceAchievement"))
        PenaltiesRec.summary_regimeThreshold = ToInt(objBusRes.SelectToken("lateSubmissionPenalty.summary.regimeThreshold"))
        PenaltiesRec.summary_penaltyChargeAmount = ToDec(objBusRes.SelectToken("lateSubmissionPenalty.summary.penaltyChargeAmount"))

        ' Late submition
        Dim DetResults = objBusRes.SelectToken("lateSubmissionPenalty.details")
        If Not DetResults Is Nothing Then
            ' Children are walked with First and Next instead of an index. An empty details array
            ' gives First = Nothing, so the loop body never runs.
            Dim ObjDet As JToken = DetResults.First
            Do While Not ObjDet Is Nothing
                Dim DetObj As New Penalties.Penalty_Details
                DetObj.penaltyNumber = CType(ObjDet.SelectToken("penaltyNumber"), String)
                DetObj.penaltyOrder = CType(ObjDet.SelectToken("penaltyOrder"), String)
                DetObj.penaltyCategory = CType(ObjDet.SelectToken("penaltyCategory"), String)
                DetObj.penaltyStatus = CType(ObjDet.SelectToken("penaltyStatus"), String)
                DetObj.FAPIndicator = CType(ObjDet.SelectToken("frequencyAdjustmentPointIndicator"), String)
                DetObj.penaltyCreationDate = ToDate(ObjDet.SelectToken("penaltyCreationDate"))
                DetObj.penaltyExpiryDate = ToDate(ObjDet.SelectToken("penaltyExpiryDate"))
                DetObj.expiryReason = CType(ObjDet.SelectToken("expiryReason"), String)
                DetObj.communicationsDate = ToDate(ObjDet.SelectToken("communicationsDate"))

                ' Each lateSubmissions element becomes one LateSubmission_Details;
                ' DetObj.LateSubmission must already hold a list for Add to work.
                Dim LSResults = ObjDet.SelectToken("lateSubmissions")
                If Not LSResults Is Nothing Then
                    Dim ObjLS As JToken = LSResults.First
                    Do While Not ObjLS Is Nothing
                        Dim LSObj As New Penalties.LateSubmission_Details
                        LSObj.lateSubmissionID = CType(ObjLS.SelectToken("lateSubmissionID"), String)
                        LSObj.taxPeriod = CType(ObjLS.SelectToken("taxPeriod"), String)
                        LSObj.taxReturnStatus = CType(ObjLS.SelectToken("taxReturnStatus"), String)
                        LSObj.taxPeriodStartDate = CType(ObjLS.SelectToken("taxPeriodStartDate"), String)
                        LSObj.taxPeriodEndDate = CType(ObjLS.SelectToken("taxPeriodEndDate"), String)
                        LSObj.taxPeriodDueDate = CType(ObjLS.SelectToken("taxPeriodDueDate"), String)
                        LSObj.returnReceiptDate = CType(ObjLS.SelectToken("returnReceiptDate"), String)
                        DetObj.LateSubmission.Add(LSObj)
                        ObjLS = ObjLS.Next
                    Loop
                End If

                ' appealInformation is read with the same sibling walk; a missing key skips it and
                ' leaves the list as the constructor set it.
                Dim appealInfoResults = ObjDet.SelectToken("appealInformation")
                If Not appealInfoResults Is Nothing Then
                    Dim ObjAI As JToken = appealInfoResults.First
                    Do While Not ObjAI Is Nothing
                        Dim appObj As New Penalties.appealInformation_Details
                        appObj.appealStatus = CType(ObjAI.SelectToken("appealStatus"), String)
                        appObj.appealLevel = CType(ObjAI.SelectToken("appealLevel"), String)
                        DetObj.appealInformation.Add(appObj)
                        ObjAI = ObjAI.Next
                    Loop
                End If

                DetObj.chargeReference = CType(ObjDet.SelectToken("chargeReference"), String)
                DetObj.chargeAmount = CType(ObjDet.SelectToken("chargeAmount"), String)
                DetObj.chargeOutstandingAmount = CType(ObjDet.SelectToken("chargeOutstandingAmount"), String)
                DetObj.chargeDueDate = CType(ObjDet.SelectToken("chargeDueDate"), String)

                PenaltiesRec.Details.Add(DetObj)
                ObjDet = ObjDet.Next
            Loop
        End If

        ' Late Payment
        DetResults = objBusRes.SelectToken("latePaymentPenalty.details")
        If Not DetResults Is Nothing Then
            Dim ObjDet As JToken = DetResults.First
            Do While Not ObjDet Is Nothing
                Dim DetObj As New Penalties.latePaymentPenalty_Details
                DetObj.principalChargeReference = CType(ObjDet.SelectToken("principalChargeReference"), String)
                DetObj.penaltyCategory = CType(ObjDet.SelectToken("penaltyCategory"), String)
                DetObj.penaltyStatus = CType(ObjDet.SelectToken("penaltyStatus"), String)
                ' Unlike the string fields, these two are converted straight to Decimal. A missing
                ' or non-numeric value throws, and the exception leaves this method.
                DetObj.penaltyAmountAccruing = CType(ObjDet.SelectToken("penaltyAmountAccruing"), Decimal)
                DetObj.penaltyAmountPosted = CType(ObjDet.SelectToken("penaltyAmountPosted"), Decimal)
                DetObj.penaltyAmountPaid = CType(ObjDet.SelectToken("penaltyAmountPaid"), String)
                DetObj.penaltyAmountOutstanding = CType(ObjDet.SelectToken("penaltyAmountOutstanding"), String)
                DetObj.LPP1LRCalculationAmount = CType(ObjDet.SelectToken("latePaymentPenalty1LowerRateCalculationAmount"), String)
                DetObj.LPP1LRPercentage = CType(ObjDet.SelectToken("latePaymentPenalty1LowerRatePercentage"), String)
                DetObj.LPP1HRCalculationAmount = CType(ObjDet.SelectToken("latePaymentPenalty1HigherRateCalculationAmount"), String)
                DetObj.LPP1HRPercentage = CType(ObjDet.SelectToken("latePaymentPenalty1HigherRatePercentage"), String)
                DetObj.LPP2Days = CType(ObjDet.SelectToken("latePaymentPenalty2Days"), String)
                DetObj.LPP2Percentage = CType(ObjDet.SelectToken("latePaymentPenalty2Percentage"), String)
                DetObj.penaltyChargeCreationDate = ToDate(ObjDet.SelectToken("penaltyChargeCreationDate"))
                DetObj.communicationsDate = ToDate(ObjDet.SelectToken("communicationsDate"))
                DetObj.penaltyChargeReference = CType(ObjDet.SelectToken("penaltyChargeReference"), String)
                DetObj.penaltyChargeDueDate = ToDate(ObjDet.SelectToken("penaltyChargeDueDate"))

                Dim appealInfoResults = ObjDet.SelectToken("appealInformation")
                If Not appealInfoResults Is Nothing Then
                    Dim ObjAI As JToken = appealInfoResults.First
                    Do While Not ObjAI Is Nothing
                        Dim appObj As New Penalties.appealInformation_Details
                        appObj.appealStatus = CType(ObjAI.SelectToken("appealStatus"), String)
                        appObj.appealLevel = CType(ObjAI.SelectToken("appealLevel"), String)
                        DetObj.appealInformation.Add(appObj)
                        ObjAI = ObjAI.Next
                    Loop
                End If

                DetObj.principalChargeDocNumber = CType(ObjDet.SelectToken("principalChargeDocNumber"), String)
                DetObj.principalChargeMainTransaction = CType(ObjDet.SelectToken("principalChargeMainTransaction"), String)
                DetObj.principalChargeSubTransaction = CType(ObjDet.SelectToken("principalChargeSubTransaction"), String)
                ' These three are converted straight to Date, so a missing or unparsable value
                ' throws instead of becoming Nothing.
                DetObj.principalChargeBillingFrom = CType(ObjDet.SelectToken("principalChargeBillingFrom"), Date)
                DetObj.principalChargeBillingTo = CType(ObjDet.SelectToken("principalChargeBillingTo"), Date)
                DetObj.principalChargeDueDate = CType(ObjDet.SelectToken("principalChargeDueDate"), Date)
                DetObj.principalChargeLatestClearing = CType(ObjDet.SelectToken("principalChargeLatestClearing"), String)

                ' The timeToPay list is filled the same way, with one timeToPay_Details per
                ' element.
                Dim timeToPayResults = ObjDet.SelectToken("timeToPay")
                If Not timeToPayResults Is Nothing Then
                    Dim ObjAI As JToken = timeToPayResults.First
                    Do While Not ObjAI Is Nothing
                        Dim appObj As New Penalties.timeToPay_Details
                        appObj.TTPStartDate = CType(ObjAI.SelectToken("timeToPayStartDate"), String)
                        appObj.TTPEndDate = CType(ObjAI.SelectToken("timeToPayEndDate"), String)
                        DetObj.timeToPay.Add(appObj)
                        ObjAI = ObjAI.Next
                    Loop
                End If

                PenaltiesRec.latePaymentPenalty.Add(DetObj)
                ObjDet = ObjDet.Next
            Loop
            ' Set once the details token exists, even if its array is empty; late-submission
            ' details alone do not set it.
            Retr = True
        End If

        ' In non-API mode, each penalty of either kind becomes one ListViewItem in Success. Its
        ' columns hold company, VRN, kind, number, category, status, creation date, communications
        ' date, charge reference, amount and due date.
        If Not IsAPI Then
            For Each pen As Penalties.Penalty_Details In PenaltiesRec.Details
                Dim lvi As New ListViewItem
                lvi.Text = R.CompanyName
                lvi.SubItems.Add(R.VRN)
                lvi.SubItems.Add("Late Submission")
                lvi.SubItems.Add(pen.penaltyNumber)
                lvi.SubItems.Add(pen.penaltyCategory)
                lvi.SubItems.Add(pen.penaltyStatus)
                lvi.SubItems.Add(FormatDate(pen.penaltyCreationDate))
                lvi.SubItems.Add(FormatDate(pen.communicationsDate))
                lvi.SubItems.Add(pen.chargeReference)
                lvi.SubItems.Add(FormatCurrObj(pen.chargeAmount))
                lvi.SubItems.Add(FormatDate(pen.chargeDueDate))

                ' The row Tag holds the whole PenaltiesRec, sub-item 1 holds the single penalty
                ' and sub-item 2 holds R.vrID. A user of Success can get from a row back to all
                ' three.
                lvi.Tag = PenaltiesRec
                lvi.SubItems(1).Tag = pen ' detail record
                lvi.SubItems(2).Tag = R.vrID
                Success.Add(lvi)
                Retr = True
            Next

            For Each penalty As Penalties.latePaymentPenalty_Details In PenaltiesRec.latePaymentPenalty
                Dim lvi As New ListViewItem
                lvi.Text = R.CompanyName
                lvi.SubItems.Add(R.VRN)
                lvi.SubItems.Add("Late Payment")
                ' Late-payment penalties have no penalty number here, so an empty cell keeps the
                ' columns in line with late-submission rows.
                lvi.SubItems.Add("")
                lvi.SubItems.Add(penalty.penaltyCategory)
                lvi.SubItems.Add(penalty.penaltyStatus)
                lvi.SubItems.Add(FormatDate(penalty.penaltyChargeCreationDate))
                lvi.SubItems.Add(FormatDate(penalty.communicationsDate))
                lvi.SubItems.Add(penalty.principalChargeReference)
                ' The amount column shows the posted amount, not the accruing one.
                lvi.SubItems.Add(FormatCurrObj(penalty.penaltyAmountPosted))
                lvi.SubItems.Add(FormatDate(penalty.penaltyChargeDueDate))

                lvi.Tag = PenaltiesRec
                lvi.SubItems(1).Tag = penalty ' detail record
                lvi.SubItems(2).Tag = R.vrID
                Success.Add(lvi)
                Retr = True
            Next
        End If
        Return Retr
    End Function
End Class
