' Sends VAT work to a remote tax service for a list of stored records and reports the outcome:
' submitting VAT returns, submitting agent authorisation requests, and listing obligations. Each
' public routine walks an ID list, loads the record through m_Con, gets an authorisation state and
' access token, and calls the remote endpoint inside a loop. That loop retries once after a forced
' token refresh when the reply is a 401. Code and description of the most recent error are kept in
' m_LastErrCode and m_LastErrDesc. A progress form is shown during the loop where enabled, and
' every routine ends by raising Finish with its overall result.
Imports System.Data.SqlClient
Imports DotNetOpenAuth.OAuth2
Imports VATProTypes
Imports Newtonsoft.Json
Imports LandaVio

Partial Public Class cVATSub
#Region "Events"
    ''' <summary>
    ''' Raised once at the end of each public routine below, even when no ID was processed, with the
    ''' process kind and the Boolean result.
    ''' </summary>
    Public Event Finish As FinishEventHandler
    Public Event FinishWithError As FinishWithErrorEventHandler
    ''' <summary>
    ''' Raised by SubmitReturns after each ID with the VRN, the success and test flags, the last
    ''' error as code:description, and the headers of the most recent remote response.
    ''' </summary>
    Public Event SubmitStats As SubmitStatsEventHandler
#End Region


#Region "Public Variables"
    ''' <summary>
    ''' Date range filter for ListObligations; StartDt and EndDt are passed to the obligations query
    ''' together with the HasStartDt and HasEndDt flags.
    ''' </summary>
    Public StartDt As Date
    Public EndDt As Date
    ''' <summary>
    ''' Status filter passed unchanged to the obligations query in ListObligations.
    ''' </summary>
    Public [Stat] As String
    Public PKeyForRet As String
    Public vrID As Long
    Public pcr As String


    Public CF As System.Windows.Forms.Form
#End Region

#Region "Private Variables"
    Protected m_Con As DataConnection
    Protected m_IsTest As Boolean
    ''' <summary>
    ''' IDs of stored records to process; the routines iterate it from index 0 to UBound, and do
    ''' nothing but raise Finish when it is Nothing.
    ''' </summary>
    Protected m_VRIDS() As Long
    ''' <summary>
    ''' When True, SubmitReturns and SubmitAgentAuth show a progress form; ListObligations decides
    ''' by IsAPI instead.
    ''' </summary>
    Protected m_Verbose As Boolean
    Protected m_USF As String
    ''' <summary>
    ''' Cleared at the start of a run, and in SubmitReturns also before each ID, so after a loop
    ''' they describe the last failure that was recorded.
    ''' </summary>
    Protected m_LastErrCode As String
    Protected m_LastErrDesc As String
    ''' <summary>
    ''' Receipt details copied from the submission record after a successful return submission;
    ''' reset to empty at the start of SubmitReturns and SubmitAgentAuth.
    ''' </summary>
    Protected m_CorrID As String
    Protected m_RecID As String
    Protected m_RecTimeStamp As String

#End Region

    ''' <summary>
    ''' Passed with StartDt and EndDt to the obligations query in ListObligations.
    ''' </summary>
    Public HasStartDt As Boolean
    Public HasEndDt As Boolean

    ''' <summary>
    ''' Recreated as empty lists at the start of each run (in ListObligations only outside API
    ''' mode), so items from an earlier run are discarded.
    ''' </summary>
    Public Failed As List(Of System.Windows.Forms.ListViewItem)
    Public Success As List(Of System.Windows.Forms.ListViewItem)

#Region "Subs"
    ''' <summary>
    ''' Submits each stored VAT return in m_VRIDS. For each ID it loads the return, creates a SubRec
    ''' for the attempt and gets a token. If the return has no period key, it looks one up from the
    ''' open obligations; it then submits the return and saves the response fields. Every attempt
    ''' that reaches the save, failed or not, is stored through SaveSubmission and reported by
    ''' SubmitStats. Returns True if at least one return was accepted, since R is set on a 200 or
    ''' 201 and never set back to False.
    ''' </summary>
    Public Function SubmitReturns() As Boolean
        m_LastErrDesc = ""
        m_LastErrCode = ""

        m_CorrID = ""
        m_RecID = ""
        m_RecTimeStamp = ""

        Dim R As Boolean = False
        Dim PB As frmPB = Nothing
        Dim API_ResHeaders As String = ""
        If m_VRIDS IsNot Nothing Then
            Failed = New List(Of System.Windows.Forms.ListViewItem)
            Success = New List(Of System.Windows.Forms.ListViewItem)
            Dim IC As Integer
            Dim I As Integer

            ' UBound gives the last index, so IC + 1 IDs are processed; with three IDs IC is 2 and
            ' the bar below gets 9 steps.
            IC = UBound(m_VRIDS)
            If m_Verbose = True Then
                PB = New frmPB
                PB.Init("Submitting Returns", (IC + 1) * 3)
                PB.Show()
            End If

            For I = 0 To IC
                '-Now Go through list of VRIDS to get VAT Returns to Submit
                m_LastErrCode = ""
                ' Cleared for each ID so an error left by an earlier return is not reported
                ' against this one.
                m_LastErrDesc = ""
                Dim VRData As API_VATRetData = m_Con.API_GetVATRetData(m_VRIDS(I))
                ' Created before the Try so the record exists for the save after the Try even when
                ' a remote call throws.
                Dim FSubRec As SubRec = New SubRec(VRData, m_IsTest, m_VRIDS(I))

                Try

                    If PB IsNot Nothing Then PB.IncPB("Checking Access")
                    'Get State first
                    Dim IAS As IAuthorizationState = GetState(VRData)

                    ' The rest of the body runs only when the token check passes; otherwise the ID
                    ' falls through to the save with the SubRec as created.
                    Dim Token As String = GetAccessTokenExcAuth(IAS, VRData)
                    If Token Then
                        Dim OK As Boolean = True

                        If PB IsNot Nothing Then PB.IncPB("Getting Period Key")
                        ' IF PeriodKey is not held then we need to get it for Fulfilled Obligations

                        If VRData.PeriodKey = "" Then
                            ' OK starts False here and becomes True only once a period key is
                            ' found, and it gates the submission below. A return that already
                            ' holds a key skips this lookup with OK still True.
                            OK = False
                            Dim SDt As Date
                            Dim EDt As Date
                            ' TryParse leaves the date at Date.MinValue when the text can't be
                            ' parsed; both dates go to GetPeriodKeyFromString to pick the
                            ' obligation for this period.
                            Date.TryParse(VRData.PeriodStartDate, SDt)
                            Date.TryParse(VRData.PeriodEndDate, EDt)

                            ' DoLoop is also the retry guard. It is False on the first pass, so a
                            ' 401 may trigger one ForceRefresh. After a successful refresh it is
                            ' True and the query repeats. A second 401 then skips the refresh, is
                            ' reported, and ends the loop.
                            Dim DoLoop As Boolean = False
                            Do
                                Dim ObRes As ResponseStat = OpenObligations(VRData)
                                API_ResHeaders = ObRes.Headers
                                Select Case ObRes.Code
                                    Case 200 'OK
                                        Dim R1 As String = ""
                                        Dim EC As String = ""
                                        If ObRes.Msg <> "" Then
                                            ' R1 and EC are passed empty and checked afterwards; a
                                            ' non-empty R1 is treated as an error from reading the
                                            ' obligations, with EC as its code.
                                            VRData.PeriodKey = GetPeriodKeyFromString(ObRes.Msg, R1, SDt, EDt, EC)
                                        End If

                                        If R1 <> "" Then
                                            m_LastErrCode = EC
                                            m_LastErrDesc = R1

                                            SubRetErrMsg(New String() {R1}, VRData)

                                            FSubRec.ErrorMsg = R1
                                        Else
                                            ' A 200 with no matching obligation leaves the key
                                            ' empty; this is reported as NO_PERIOD and OK stays
                                            ' False, so nothing is submitted.
                                            If VRData.PeriodKey = "" Then
                                                FSubRec.ErrorMsg = "No VAT Obligation exists for the period"
                                                m_LastErrCode = "NO_PERIOD"
                                                m_LastErrDesc = "No VAT Obligation exists for the period"

                                                SubRetErrMsg(New String() {"No VAT Obligation exists for the period"}, VRData)
                                            Else
                                                OK = True
                                            End If
                                        End If
                                        DoLoop = False
                                    ' 404 is treated as no obligation for the period and gets the
                                    ' same NO_PERIOD code as an empty result.
                                    Case 404
                                        FSubRec.ErrorMsg = "No VAT Obligation can be found for the period"
                                        m_LastErrCode = "NO_PERIOD"
                                        m_LastErrDesc = FSubRec.ErrorMsg

                                        SubRetErrMsg(New String() {"No VAT Obligation can be found for the period"}, VRData)
                                        DoLoop = False
                                    Case 401 'Unauthorised
                                        If DoLoop = False Then
                                            If ForceRefresh(IAS, VRData) Then DoLoop = True : Exit Select
                                        End If
                                        Dim ERes() As String = Nothing
                                        If ObRes.Msg <> "" Then
                                            ERes = GetErrorsFromString(ObRes.Msg)
                                        End If

                                        FSubRec.ErrorMsg = SubRetErrMsg(ERes, VRData, ObRes.ErrMsg, ObRes.Code)
                                        m_LastErrCode = ObRes.API_ErrCode
                                        m_LastErrDesc = GetConErrorFromString(ObRes.Msg)
                                        ' Correlation and receipt details from the failed response
                                        ' are kept on the record; passing False leaves IsSuccess
                                        ' unchanged.
                                        FSubRec = _SetSubDateFromResp(FSubRec, ObRes, False)

                                        DoLoop = False
                                    Case 500
                                        FSubRec.ErrorMsg = "The HMRC Server encountered an error"
                                        m_LastErrCode = "500"
                                        m_LastErrDesc = "The HMRC Server encountered an error"

                                        SubRetErrMsg(New String() {"The HMRC Server encountered an error"}, VRData)
                                        DoLoop = False

                                    ' For any other status, error texts come from the response
                                    ' body when there is one; otherwise the transport error
                                    ' message becomes the description.
                                    Case Else
                                        Dim Errs() As String = Nothing
                                        If ObRes.Msg <> "" Then
                                            Errs = GetErrorsFromString(ObRes.Msg)
                                        End If
                                        FSubRec.ErrorMsg = SubRetErrMsg(Errs, VRData, ObRes.ErrMsg, ObRes.Code)
                                        m_LastErrCode = ObRes.API_ErrCode
                                        If ObRes.Msg <> "" Then
                                            m_LastErrDesc = GetConErrorFromString(ObRes.Msg)
                                        Else
                                            m_LastErrDesc = ObRes.ErrMsg
                                        End If

                                        FSubRec = _SetSubDateFromResp(FSubRec, ObRes, False)
                                        DoLoop = False

                                End Select
                            Loop While DoLoop = True

                        End If


                        If PB IsNot Nothing Then PB.IncPB("Submitting Return")
                        ' Reached with OK True only when the period key was already held or was
                        ' just found.
                        If OK = True Then
                            'Now can submit VATReturn
                            Dim dtl As Boolean = False
                            ' Same single-retry pattern as the obligations loop, guarded by dtl.
                            Do
                                Dim SubRes As ResponseStat = SubmitVR(VRData)
                                API_ResHeaders = SubRes.Headers
                                Select Case SubRes.Code
                                    Case 200, 201
                                        Dim DProc As String = ""
                                        Dim PInd As String = ""
                                        Dim FBNo As String = ""
                                        Dim ChargeRefNo As String = ""

                                        ' Fills the four locals with processing date, payment
                                        ' indicator, form bundle number and charge reference from
                                        ' the response body; they are copied onto the return
                                        ' before it is saved.
                                        ExtractFieldsFromVRSubResp(SubRes.Msg, DProc, PInd, FBNo, ChargeRefNo)

                                        VRData.ProcessingDate = DProc
                                        VRData.PaymentIndicator = PInd
                                        VRData.formBundleNumber = FBNo
                                        VRData.chargeRefNumber = ChargeRefNo

                                        ' The return is saved with the response fields before the
                                        ' success is reported and the receipt is copied out.
                                        m_Con.API_SaveVATRet(VRData)
                                        SubRetSuc(VRData)

                                        ' Passing True marks the record successful; its
                                        ' correlation id, receipt id and timestamp become the
                                        ' values held in m_CorrID, m_RecID and m_RecTimeStamp.
                                        FSubRec = _SetSubDateFromResp(FSubRec, SubRes, True)
                                        m_CorrID = FSubRec.CorrID
                                        m_RecID = FSubRec.RecID
                                        m_RecTimeStamp = FSubRec.TimeStamp
                                        R = True
                                        dtl = False
                                    Case 401
                                        If dtl = False Then
                                            If ForceRefresh(IAS, VRData) Then dtl = True : Exit Select
                                        End If
                                        Dim ERes() As String = Nothing
                                        If SubRes.Msg <> "" Then
                                            ERes = GetErrorsFromString(SubRes.Msg)
                                        End If
                                        FSubRec.ErrorMsg = SubRetErrMsg(ERes, VRData, SubRes.ErrMsg, SubRes.Code)
                                        m_LastErrCode = SubRes.API_ErrCode
                                        m_LastErrDesc = GetConErrorFromString(SubRes.Msg, m_LastErrCode)

                                        FSubRec = _SetSubDateFromResp(FSubRec, SubRes, False)
                                        dtl = False

                                    ' 500 is reported with a fixed message rather than text read
                                    ' from the body.
                                    Case 500
                                        FSubRec.ErrorMsg = "The HMRC Server encountered an error"
                                        m_LastErrCode = "500"
                                        m_LastErrDesc = FSubRec.ErrorMsg

                                        SubRetErrMsg(New String() {"The HMRC Server encountered an error"}, VRData)
                                        dtl = False

                                    Case Else
                                        Dim Errs() As String = Nothing
                                        If SubRes.Msg <> "" Then
                                            Errs = GetErrorsFromString(SubRes.Msg)
                                        End If
                                        FSubRec.ErrorMsg = SubRetErrMsg(Errs, VRData, SubRes.ErrMsg, SubRes.Code)
                                        m_LastErrCode = SubRes.API_ErrCode
                                        If SubRes.Msg <> "" Then
                                            m_LastErrDesc = GetConErrorFromString(SubRes.Msg, m_LastErrCode)
                                        Else
                                            m_LastErrDesc = SubRes.ErrMsg
                                        End If
                                        FSubRec = _SetSubDateFromResp(FSubRec, SubRes, False)
                                        dtl = False

                                End Select
                            Loop While dtl = True
                        End If
                    End If

                Catch ex As ExitExc
                Catch ex As Exception
                    ' Any other exception ends only this ID: its message is recorded on the SubRec
                    ' and the loop goes on. ExitExc above is caught with no action, so that ID
                    ' gets no error message, though its SubRec is still saved.
                    Dim ErrStr As String = TestExcMsg(ex)
                    FSubRec.ErrorMsg = SubRetErrMsg(New String() {ErrStr}, VRData)
                    m_LastErrCode = "SUB_ERROR"
                    m_LastErrDesc = FSubRec.ErrorMsg
                End Try

                ' Runs for every ID whose attempt reached the Try, success or failure.
                m_Con.SaveSubmission(FSubRec)
                ' Overwritten on each pass, so after the loop it holds the id of the last saved
                ' submission.
                Last_SubID = FSubRec.subID

                ' The record's string flags are passed through SToB before the event.
                RaiseEvent SubmitStats(FSubRec.VRN, LandaVio.GlobalProcs.SToB(FSubRec.IsSuccess),
                                       LandaVio.GlobalProcs.SToB(FSubRec.IsTest),
                                       m_LastErrCode + ":" + m_LastErrDesc, API_ResHeaders)


                ' Moves the bar to the end of this ID's three steps, however many IncPB calls ran;
                ' with I = 1 it is set to 6.
                If PB IsNot Nothing Then PB.SetPB((I + 1) * 3)
            Next
            If PB IsNot Nothing Then PB.Close()

        End If
        ' Also raised when m_VRIDS is Nothing, in which case R is False.
        RaiseEvent Finish(Me, Process.SubRtn, R)
        Return R
    End Function

    ''' <summary>
    ''' Authorisation IDs processed by SubmitAgentAuth in place of m_VRIDS.
    ''' </summary>
    Public AgntID() As AgentIDS

    ''' <summary>
    ''' Sends one authorisation request per entry in AgntID, with the same token, single-retry and
    ''' progress pattern as SubmitReturns. On success it stores the returned location, extracts an
    ''' invitation ID from it and saves that through m_Con. Unlike SubmitReturns, the error fields
    ''' are not cleared per entry and no submission record or SubmitStats event is produced. Returns
    ''' True if any request succeeded.
    ''' </summary>
    Public Function SubmitAgentAuth() As Boolean
        m_LastErrDesc = ""
        m_LastErrCode = ""

        m_CorrID = ""
        m_RecID = ""
        m_RecTimeStamp = ""

        Dim R As Boolean = False
        Dim PB As frmPB = Nothing
        If AgntID IsNot Nothing Then
            Failed = New List(Of System.Windows.Forms.ListViewItem)
            Success = New List(Of System.Windows.Forms.ListViewItem)
            Dim IC As Integer
            Dim I As Integer
            PB = Nothing
            IC = UBound(AgntID)
            If m_Verbose = True Then
                PB = New frmPB
                PB.Init("Submitting Agent Authorisations", (IC + 1) * 3)
                PB.Show()
            End If

            For I = 0 To IC
                ' Loaded before the Try, so an exception here is not handled by the Catch blocks
                ' below.
                Dim vtData As API_AuthAgent = m_Con.API_GetVATAgentAuthData(AgntID(I))
                Try
                    If PB IsNot Nothing Then PB.IncPB("Checking Access")
                    'Get State first
                    Dim IAS As IAuthorizationState = GetState(vtData)

                    Dim Token As String = GetAccessTokenExcAuth(IAS, vtData)
                    ' Get Access Token
                    If Token Then
                        Dim OK As Integer = 1

                        'Submit Agent Auth

                        If PB IsNot Nothing Then PB.IncPB("Submitting Authorisation Request")

                        If OK Then
                            Dim dtl As Boolean = False
                            Do
                                Dim SubRes As ResponseStat = SubmitAuthReq(vtData)
                                Select Case SubRes.Code
                                    Case 200, 201, 204 'Success
                                        ' The location from the response is stored before
                                        ' SubAgentAuthSuc runs and is the source of the invitation
                                        ' ID.
                                        vtData.location = SubRes.Location
                                        SubAgentAuthSuc(vtData)

                                        'Extract Invitation ID
                                        Dim InvID As String = ExtractInvIDFromLoc(vtData.location, vtData.ARN)
                                        ' The invitation ID, taken from the location together with
                                        ' vtData.ARN, is saved against this authorisation.
                                        m_Con.API_SaveInvitationID(vtData, InvID)

                                        R = True
                                        dtl = False
                                    Case 500
                                        m_LastErrCode = "500"
                                        m_LastErrDesc = "The HMRC Server encountered an Error"

                                        SubAgentAuthErrMsg(New String() {"The HMRC Server encountered an error"}, vtData)
                                        dtl = False
                                    Case 401
                                        If dtl = False Then
                                            ' One forced refresh per request; if it succeeds dtl
                                            ' becomes True and the request is sent again.
                                            If ForceRefresh(IAS, vtData) Then dtl = True : Exit Select
                                        End If
                                        ' see if we can get the actual error from the Gov body
                                        Dim ErrA() As String = Nothing
                                        ' Body errors are read only when the response has a body;
                                        ' otherwise ErrA stays Nothing and SubAgentAuthErrMsg gets
                                        ' only the transport message and status.
                                        If SubRes.Msg <> "" Then ErrA = GetErrorsFromString(SubRes.Msg)

                                        m_LastErrCode = SubRes.API_ErrCode
                                        m_LastErrDesc = GetConErrorFromString(SubRes.Msg, m_LastErrCode)

                                        SubAgentAuthErrMsg(ErrA, vtData, SubRes.ErrMsg, SubRes.Code)

                                        dtl = False
                                    Case Else
                                        ' see if we can get the actual error from the Gov body
                                        Dim ErrA() As String = Nothing
                                        If SubRes.Msg <> "" Then ErrA = GetErrorsFromString(SubRes.Msg)

                                        m_LastErrCode = SubRes.API_ErrCode
                                        m_LastErrDesc = GetConErrorFromString(SubRes.Msg, m_LastErrCode)

                                        SubAgentAuthErrMsg(ErrA, vtData, SubRes.ErrMsg, SubRes.Code)

                                        dtl = False

                                End Select
                            Loop While dtl = True
                        End If
                    End If

                Catch ex As ExitExc
                Catch ex As Exception
                    Dim ErrStr As String = TestExcMsg(ex)
                    m_LastErrCode = "SUB_ERROR"
                    ' The description is whatever SubAgentAuthErrMsg returns for the exception
                    ' text.
                    m_LastErrDesc = SubAgentAuthErrMsg(New String() {ErrStr}, vtData)

                End Try
                If PB IsNot Nothing Then PB.SetPB((I + 1) * 3)
            Next
            If PB IsNot Nothing Then PB.Close()

        End If
        ' Raised with R False when AgntID is Nothing or no request succeeded.
        RaiseEvent Finish(Me, Process.SubAuthReq, R)
        Return R
    End Function

    ''' <summary>
    ''' Copies each non-empty receipt field from the response onto the submission record and returns
    ''' it. Empty fields keep their earlier values, so details from a previous pass are not erased.
    ''' IsSuccess is only ever set to "Yes" here, never cleared.
    ''' </summary>
    Private Function _SetSubDateFromResp(fSubRec As SubRec, R As ResponseStat, Succ As Boolean) As SubRec
        If R.CorrID <> "" Then fSubRec.CorrID = R.CorrID
        If R.RecID <> "" Then fSubRec.RecID = R.RecID
        If R.TimeStamp <> "" Then fSubRec.TimeStamp = R.TimeStamp
        If R.Signature <> "" Then fSubRec.Signature = R.Signature
        If Succ = True Then fSubRec.IsSuccess = "Yes"

        Return fSubRec
    End Function


    ''' <summary>
    ''' Result holders for listing queries; of these, ListObligations creates ObligationsRec when in
    ''' API mode.
    ''' </summary>
    Public ObligationsRec As List(Of VATProTypes.Obligation)
    Public LiabilitiesRec As List(Of VATProTypes.Liability)
    Public PaymentsRec As List(Of VATProTypes.Payment)
    Public VatReturnsRec As List(Of VATProTypes.VATReturn)
    Public AuthReqRec As List(Of Invitations)
    Public InvitationsRec As List(Of Invitations)
    Public PenaltiesRec As Penalties
    Public FinancialDet As FinancialDetails

    ''' <summary>
    ''' Queries obligations for each ID in m_VRIDS using the StartDt, EndDt and Stat filters. In API
    ''' mode no form is shown and errors go to m_LastErrCode and m_LastErrDesc. Otherwise a progress
    ''' form is always shown and errors are reported per ID through BaseErrMsg. R is reset for every
    ''' ID, so the returned value reflects only the last ID: a 200, 404 or 500 makes it True, while
    ''' a 401, any other status or a failed token check leaves it False.
    ''' </summary>
    Public Function ListObligations() As Boolean
        Dim R As Boolean = False
        Dim PB As frmPB = Nothing
        If m_VRIDS IsNot Nothing Then
            Dim IC As Integer
            Dim I As Integer
            IC = UBound(m_VRIDS)
            ' In API mode results are collected in a fresh ObligationsRec. In UI mode the Failed
            ' and Success lists are reset and a bar of two steps per ID is shown, for example 4
            ' steps for two IDs.
            If Me.IsAPI = True Then
                ObligationsRec = New List(Of Obligation)
            Else
                Failed = New List(Of System.Windows.Forms.ListViewItem)
                Success = New List(Of System.Windows.Forms.ListViewItem)
                PB = New frmPB
                PB.Init("Getting Obligations", (IC + 1) * 2)
                PB.Show()
            End If
            For I = 0 To IC
                Dim VRData As API_Base = m_Con.API_GetVATRetDataBaseData(m_VRIDS(I))
                Try
                    R = False

                    If PB IsNot Nothing Then PB.IncPB("Checking Access")
                    'Get State first
                    Dim IAS As IAuthorizationState = GetState(VRData)
                    Dim Token As String = GetAccessTokenExcAuth(IAS, VRData)

                    If Token Then

                        If PB IsNot Nothing Then PB.IncPB("Getting Obligations")
                        Dim dtl As Boolean = False
                        Do
                            ' HasStartDt and HasEndDt go with StartDt and EndDt in the same call.
                            Dim ObRes As ResponseStat = ObbligationsForDate(VRData, StartDt, HasStartDt, EndDt, HasEndDt, Stat)
                            Select Case ObRes.Code
                                Case 200 ' OK
                                    R = True
                                    ' A 200 counts as success even when no obligation is found. An
                                    ' empty body, or ProcessObligations returning False, is
                                    ' reported as no obligations in UI mode only.
                                    If ObRes.Msg <> "" Then
                                        If ProcessObligations(VRData, ObRes.Msg) = False Then
                                            If m_IsAPI = False Then
                                                BaseErrMsg(Nothing, VRData, "No VAT Obligations for the period")
                                            End If
                                        End If
                                    Else
                                        If m_IsAPI = False Then
                                            BaseErrMsg(Nothing, VRData, "No VAT Obligations for the period")
                                        End If
                                    End If
                                    dtl = False
                                ' 404 means no obligations for the period and is also treated as a
                                ' successful query.
                                Case 404 'Not OK
                                    R = True
                                    If m_IsAPI = False Then
                                        BaseErrMsg(Nothing, VRData, "No VAT Obligations for the period")
                                    End If
                                    dtl = False
                                Case 401
                                    If dtl = False Then
                                        If ForceRefresh(IAS, VRData) Then
                                            dtl = True : Exit Select
                                        End If
                                    End If

                                    If m_IsAPI = False Then
                                        Dim ErrA() As String = Nothing
                                        If ObRes.Msg <> "" Then ErrA = GetErrorsFromString(ObRes.Msg)

                                        BaseErrMsg(ErrA, VRData, ObRes.ErrMsg, ObRes.Code)
                                    Else
                                        ' In API mode the description starts as the API error
                                        ' message and is replaced by the text read from the body
                                        ' when there is one.
                                        m_LastErrDesc = ObRes.API_ErrMsg
                                        m_LastErrCode = ObRes.API_ErrCode

                                        If ObRes.Msg <> "" Then m_LastErrDesc = GetConErrorFromString(ObRes.Msg, m_LastErrCode)
                                    End If

                                    dtl = False
                                ' 500 also sets R True, and in API mode it leaves the error fields
                                ' untouched.
                                Case 500
                                    R = True
                                    If m_IsAPI = False Then
                                        BaseErrMsg(Nothing, VRData, "The HMRC Gateway encountered an error", "500")
                                    End If

                                    dtl = False
                                Case Else
                                    If m_IsAPI = False Then
                                        Dim ErrA() As String = Nothing
                                        If ObRes.Msg <> "" Then ErrA = GetErrorsFromString(ObRes.Msg)

                                        BaseErrMsg(ErrA, VRData, ObRes.ErrMsg, ObRes.Code)
                                    Else
                                        m_LastErrDesc = ObRes.API_ErrMsg
                                        m_LastErrCode = ObRes.API_ErrCode

                                        If ObRes.Msg <> "" Then m_LastErrDesc = GetConErrorFromString(ObRes.Msg, m_LastErrCode)


                                    End If
                                    dtl = False

                            End Select
                        Loop While dtl = True

                    Else
                        ' Keeps the step count in line when the token check fails, since the
                        ' second IncPB above is skipped.
                        If PB IsNot Nothing Then PB.IncPB("Getting Obligations")
                    End If

                Catch ex As ExitExc
                Catch ex As Exception
                    ' Exceptions other than ExitExc are reported for this ID; ExitExc is caught
                    ' with no report.
                    Dim ErrStr As String = TestExcMsg(ex)
                    If m_IsAPI = False Then
                        BaseErrMsg(New String() {ErrStr}, VRData)
                    Else
                        m_LastErrCode = "SUB_ERROR"
                        m_LastErrDesc = ErrStr
                    End If
                End Try
                ' Two steps per ID; with I = 0 the bar is set to 2.
                If PB IsNot Nothing Then PB.SetPB((I + 1) * 2)
            Next
            If PB IsNot Nothing Then PB.Close()

        End If
        RaiseEvent Finish(Me, Process.ListObl, R)
        Return R
    End Function
#End Region

End Class
