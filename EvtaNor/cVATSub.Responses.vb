' Turns JSON responses from the VAT service calls into results for this class. Parsers read the
' response text with Newtonsoft.Json and pass each record to a matching ...Suc routine, while the
' error routines build failure messages. Two shared flags steer most outcomes. With m_Verbose set,
' success and failure are shown at once in message boxes; otherwise rows are added to the shared
' Success and Failed ListViewItem collections for later display. With the API flag set, the ...Suc
' routines build typed VATProTypes records in the ...Rec collections instead of list rows, with
' amounts and dates normalised on the way.
Imports LandaVio
Imports Newtonsoft.Json.Linq
Imports VELROLIXProxySet
Imports Newtonsoft.Json
Imports System.Windows.Forms

Partial Public Class cVATSub

    ''' <summary>
    ''' Reads the "totalisation" figures and turns each "documentDetails" entry into a
    ''' cdocumentDetails, and each of its "lineItemDetails" entries into a clineItemDetails.
    ''' SelectToken with False returns Nothing for an absent path instead of throwing, so a missing
    ''' field simply stays unset.
    ''' </summary>
    Protected Sub ProcessFinicalDets(R As API_Base, JSONTxt As String)
        Dim JT As JToken
        Dim JO As JToken
        Dim JO2 As JToken
        Dim TCB As VATProTypes.FinancialDetails.cdocumentDetails
        Dim TX As VATProTypes.FinancialDetails.clineItemDetails

        ' A fresh FinancialDet on every call means a previous response's documents are replaced,
        ' not merged with this one.
        FinancialDet = New VATProTypes.FinancialDetails
        JT = JObject.Parse(JSONTxt)
        FinancialDet.totalOverdue = JT.SelectToken("totalisation.totalOverdue", False)
        FinancialDet.totalNotYetDue = JT.SelectToken("totalisation.totalNotYetDue", False)
        FinancialDet.totalBalance = JT.SelectToken("totalisation.totalBalance", False)
        FinancialDet.totalCredit = JT.SelectToken("totalisation.totalCredit", False)
        FinancialDet.totalCleared = JT.SelectToken("totalisation.totalCleared", False)
        FinancialDet.totalAccountPostedInterest = JT.SelectToken("totalisation.additionalReceivableTotalisations.totalAccountPostedInterest", False)
        FinancialDet.totalAccountAccruingInterest = JT.SelectToken("totalisation.additionalReceivableTotalisations.totalAccountAccruingInterest", False)
        JO = JT.SelectToken("documentDetails")
        If Not JO Is Nothing Then
            ' The array is walked through sibling links: First gives the first entry, and Next
            ' returns Nothing after the last one, which ends the loop. An empty array has no
            ' First, so no documents are added.
            JO = JO.First
            Do Until JO Is Nothing
                TCB = New VATProTypes.FinancialDetails.cdocumentDetails
                TCB.postingDate = JO.SelectToken("postingDate", False)
                TCB.issueDate = JO.SelectToken("issueDate", False)
                TCB.documentTotalAmount = JO.SelectToken("documentTotalAmount", False)
                TCB.documentClearedAmount = JO.SelectToken("documentClearedAmount", False)
                TCB.documentOutstandingAmount = JO.SelectToken("documentOutstandingAmount", False)
                TCB.interestPostedAmount = JO.SelectToken("documentInterestTotals.interestPostedAmount", False)
                TCB.interestAccruingAmount = JO.SelectToken("documentInterestTotals.interestAccruingAmount", False)
                JO2 = JO.SelectToken("lineItemDetails")
                If (Not JO2 Is Nothing) Then
                    ' A document without a lineItemDetails key is still added below, just with no
                    ' line items appended.
                    JO2 = JO2.First
                    Do Until JO2 Is Nothing
                        TX = New VATProTypes.FinancialDetails.clineItemDetails
                        TX.chargeDescription = JO2.SelectToken("chargeDescription", False)
                        TX.periodFromDate = JO2.SelectToken("periodFromDate", False)
                        TX.periodToDate = JO2.SelectToken("periodToDate", False)
                        TX.periodKey = JO2.SelectToken("periodKey", False)
                        TX.netDueDate = JO2.SelectToken("netDueDate", False)
                        TX.amount = JO2.SelectToken("amount", False)
                        TX.interestKey = JO2.SelectToken("lineItemInterestDetails.interestKey", False)
                        TX.interestStartDate = JO2.SelectToken("lineItemInterestDetails.interestStartDate", False)
                        TX.currentInterestRate = JO2.SelectToken("lineItemInterestDetails.currentInterestRate", False)
                        TX.interestPostedAmount = JO2.SelectToken("lineItemInterestDetails.interestPostedAmount", False)
                        TX.interestAccruingAmount = JO2.SelectToken("lineItemInterestDetails.interestAccruingAmount", False)
                        TCB.lineItemDetails.Add(TX)
                        JO2 = JO2.Next
                    Loop
                End If
                ' Each document is added only after all of its line items are attached, so it is
                ' complete once it is in the list.
                FinancialDet.documentDetails.Add(TCB)
                JO = JO.Next
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Returns True only if the "payments" array has at least one entry; a missing key or an empty
    ''' array gives False. Each entry's amount and received text goes to PaymentsSuc, which stores
    ''' or lists it.
    ''' </summary>
    Protected Function ProcessPayments(R As API_Base, JSONTxt As String) As Boolean
        Dim Docs As JToken
        Dim Doc As JArray
        Dim i As Integer
        Dim T As String
        Dim DR As String
        Dim RVal As Boolean


        RVal = False
        Docs = JObject.Parse(JSONTxt)
        Docs.SelectTokens("payments")
        Doc = Docs.Item("payments")
        If Not Doc Is Nothing Then
            For i = 0 To Doc.Count - 1
                ' Paths are built by index, e.g. i = 2 reads "payments[2].amount". An amount that
                ' is missing or not a number ends up as "" after the currency formatters.
                T = Docs.SelectToken("payments[" & i & "].amount", False)
                DR = Docs.SelectToken("payments[" & i & "].received", False)
                PaymentsSuc(R, T, DR)
                RVal = True
            Next
        End If

        Return RVal
    End Function

    ''' <summary>
    ''' Expects the whole response to be a JSON array of invitation objects and hands each element,
    ''' in order, to ProcessAuthRequestToken. Returns False when the array is empty.
    ''' </summary>
    Protected Function ProcessAuthRequest(R As API_Base, JSONTxt As String, AltOrder As Boolean) As Boolean
        Dim Doc As JArray
        Dim i As Integer
        Dim RVal As Boolean
        Dim SR As JsonTextReader

        RVal = False
        SR = New JsonTextReader(New IO.StringReader(JSONTxt))
        ' DateParseHandling.None keeps date-like values as plain strings, so created, updated and
        ' expiresOn reach the formatters exactly as sent rather than as converted DateTime values.
        SR.DateParseHandling = DateParseHandling.None
        Doc = JArray.Load(SR)
        If Not Doc Is Nothing Then
            For i = 0 To Doc.Count - 1
                ProcessAuthRequestToken(R, Doc.Item(i), AltOrder)
                RVal = True
            Next
        End If

        Return RVal
    End Function

    ''' <summary>
    ''' Accepts either a single invitation object or an array of them, and returns True once a token
    ''' has been handed on.
    ''' </summary>
    Protected Function ProcessSingleAuthRequest(R As API_Base, JSONTxt As String, AltOrder As Boolean) As Boolean
        Dim TK As JToken
        Dim SR As JsonTextReader
        Dim RVal As Boolean

        RVal = False
        ' Only text whose first character is "[" is routed to the array reader; anything else is
        ' loaded as one token.
        If JSONTxt.StartsWith("[") Then
            Return ProcessAuthRequest(R, JSONTxt, AltOrder)
        End If
        SR = New JsonTextReader(New IO.StringReader(JSONTxt))
        SR.DateParseHandling = DateParseHandling.None
        TK = JToken.Load(SR)
        If Not TK Is Nothing Then
            ProcessAuthRequestToken(R, TK, AltOrder)
            RVal = True
        End If

        Return RVal
    End Function

    ''' <summary>
    ''' Flattens one invitation token into strings for AuthReqSuc. The self link is read from the
    ''' nested "_links.self.href", and AltOrder is passed through unchanged to pick the list layout.
    ''' </summary>
    Protected Sub ProcessAuthRequestToken(R As API_Base, Tkn As JToken, AltOrder As Boolean)
        Dim Link_self As String
        Dim Created As String
        Dim Arn As String
        Dim Service As String ' Multiple service list
        Dim Updated As String
        Dim Status As String
        Dim ExpiresOn As String
        Dim ClientActionUrl As String

        Link_self = Tkn.SelectToken("_links.self.href", False)
        Created = Tkn.SelectToken("created", False)
        Arn = Tkn.SelectToken("arn", False)
        ' Service can hold several entries, so it is read through MiscSub.GetJSONArray rather than
        ' as a single value.
        Service = MiscSub.GetJSONArray(Tkn, "service")
        Updated = Tkn.SelectToken("updated", False)
        Status = Tkn.SelectToken("status", False)
        ExpiresOn = Tkn.SelectToken("expiresOn", False)
        ClientActionUrl = Tkn.SelectToken("clientActionUrl", False)
        AuthReqSuc(R, Link_self, Created, Arn, Service, Status, Updated, ExpiresOn, ClientActionUrl, AltOrder)
    End Sub


    ''' <summary>
    ''' Wraps one VRDets, built from R's registration id, company name and VRN plus the given period
    ''' key, in a one-item list. This lets a single known period go through code that takes a list
    ''' of periods. Its period and due dates stay unset.
    ''' </summary>
    Protected Function BuildPKLst(R As API_Base, PK As String) As List(Of VRDets)
        Dim TL As List(Of VRDets)
        Dim Tx As VRDets

        TL = New List(Of VRDets)
        Tx = New VRDets
        Tx.vatRegID = R.vrID
        Tx.CompName = R.CompanyName
        Tx.VRN = R.VRN
        Tx.PKey = PK
        TL.Add(Tx)
        Return TL
    End Function

    ''' <summary>
    ''' Builds one VRDets per entry of the "obligations" array. R's identity is copied into each,
    ''' and periodKey, start, end, due and received are read by index. A missing or empty array
    ''' returns an empty list, not Nothing.
    ''' </summary>
    Protected Function GetPeriodKeysFromObligations(R As API_Base, JSONTxt As String) As List(Of VRDets)
        Dim PKL As List(Of VRDets)
        Dim Docs As JToken
        Dim Doc As JArray
        Dim i As Integer
        Dim DP As VRDets

        PKL = New List(Of VRDets)
        Docs = JObject.Parse(JSONTxt)
        Docs.SelectTokens("obligations")
        Doc = Docs.Item("obligations")
        If Not Doc Is Nothing Then
            For i = 0 To Doc.Count - 1
                DP = New VRDets
                DP.vatRegID = R.vrID
                DP.CompName = R.CompanyName
                DP.VRN = R.VRN
                ' Index paths such as "obligations[0].periodKey" keep each field tied to the same
                ' obligation entry.
                DP.PKey = Docs.SelectToken("obligations[" & i & "].periodKey", False)
                DP.PED = Docs.SelectToken("obligations[" & i & "].end", False)
                DP.PSD = Docs.SelectToken("obligations[" & i & "].start", False)
                DP.DueDate = Docs.SelectToken("obligations[" & i & "].due", False)
                DP.SubDate = Docs.SelectToken("obligations[" & i & "].received", False)
                PKL.Add(DP)
            Next
        End If


        Return PKL
    End Function

    ''' <summary>
    ''' Reports a failed return submission and returns the messages joined with ", ", e.g. Msg
    ''' {"A","B"} returns "A, B". Msg takes priority, and ErrMsg is used only when Msg is Nothing.
    ''' </summary>
    Protected Function SubRetErrMsg(Msg As String(), R As API_VATRetData, Optional ErrMsg As String = "", Optional Code As String = "") As String
        Dim RVal As String
        Dim MsgBoxTxt As String
        Dim E As String
        Dim S As String

        RVal = ""
        If m_Verbose Then
            MsgBoxTxt = ""
            If Not Msg Is Nothing Then
                For Each S In Msg
                    If MsgBoxTxt <> "" Then MsgBoxTxt &= vbNewLine
                    MsgBoxTxt &= S
                    If RVal <> "" Then RVal &= ", "
                    RVal &= S
                Next
            Else
                MsgBoxTxt = ErrMsg
                RVal = ErrMsg
            End If
            ' In verbose mode the messages are shown one per line in a single box, and nothing is
            ' added to Failed.
            MsgBox("VAT Return Failed!" & vbNewLine & MsgBoxTxt, MsgBoxStyle.Exclamation, "   Error Occurred")
        Else
            If Not Msg Is Nothing Then
                For Each E In Msg
                    ' Batch mode adds one Failed row per message. IncPED True adds the formatted
                    ' period end date column, so these rows line up with other return rows.
                    addErrorToList(R, R.PeriodEndDate, E, True, Code)
                    If RVal <> "" Then RVal &= ", "
                    RVal &= E
                Next
            Else
                RVal = ErrMsg
                addErrorToList(R, R.PeriodEndDate, ErrMsg, True, Code)
            End If
        End If

        Return RVal
    End Function

    ''' <summary>
    ''' Verbose mode confirms with a message box. Batch mode adds a Success row of company, VRN and
    ''' formatted period end date.
    ''' </summary>
    Protected Sub SubRetSuc(R As API_VATRetData)
        Dim LI As ListViewItem
        If m_Verbose Then
            MsgBox("VAT Return successfully submitted.", MsgBoxStyle.OkOnly, "   Error Submission Success")
        Else
            LI = New ListViewItem
            LI.Text = R.CompanyName
            LI.SubItems.Add(R.VRN)
            LI.SubItems.Add(FormatDt(R.PeriodEndDate))
            Success.Add(LI)
        End If
    End Sub


    ''' <summary>
    ''' Both overloads build the same three-column row of ARN, VRN and invitation id. This one takes
    ''' the id from R, and the next one takes it from InvID.
    ''' </summary>
    Protected Sub DelInvitationSuc(R As API_Invitation)
        Dim LI As ListViewItem
        If m_Verbose Then
            MsgBox("Invitation has been successfully deleted.", MsgBoxStyle.OkOnly, "   Delete Invitation Success")
        Else
            LI = New ListViewItem
            LI.Text = R.ARN
            LI.SubItems.Add(R.VRN)
            LI.SubItems.Add(R.InvitationID)
            Success.Add(LI)
        End If
    End Sub
    Protected Sub DelInvitationSuc(R As API_Base, InvID As String)
        Dim LI As ListViewItem
        If m_Verbose Then
            MsgBox("Invitation has been successfully deleted.", MsgBoxStyle.OkOnly, "   Delete Invitation Success")
        Else
            LI = New ListViewItem
            LI.Text = R.ARN
            LI.SubItems.Add(R.VRN)
            LI.SubItems.Add(InvID)
            Success.Add(LI)
        End If
    End Sub
    ''' <summary>
    ''' The batch row holds the ARN, the VRN and the known fact that was checked.
    ''' </summary>
    Protected Sub ChkRelSuc(R As API_AuthAgent)
        Dim LI As ListViewItem
        If m_Verbose Then
            MsgBox("Relationships has been checked.", MsgBoxStyle.OkOnly, "   Check Relationships Success")
        Else
            LI = New ListViewItem
            LI.Text = R.ARN
            LI.SubItems.Add(R.VRN)
            LI.SubItems.Add(R.knownFact)
            Success.Add(LI)
        End If
    End Sub


    ''' <summary>
    ''' Mirrors SubRetErrMsg for agent authorisation requests. The Failed rows are keyed by ARN
    ''' through addARNErrorToList and always include the VRN column.
    ''' </summary>
    Protected Function SubAgentAuthErrMsg(Msg As String(), R As API_AuthAgent, Optional ErrMsg As String = "", Optional Code As String = "") As String
        Dim RVal As String
        Dim MsgBoxTxt As String
        Dim E As String
        Dim S As String

        RVal = ""
        If m_Verbose Then
            MsgBoxTxt = ""
            If Not Msg Is Nothing Then
                For Each S In Msg
                    If MsgBoxTxt <> "" Then MsgBoxTxt &= vbNewLine
                    MsgBoxTxt &= S
                    If RVal <> "" Then RVal &= ", "
                    RVal &= S
                Next
            Else
                MsgBoxTxt = ErrMsg
                RVal = ErrMsg
            End If
            MsgBox("Agent Authorisation Request Failed!" & vbNewLine & MsgBoxTxt, MsgBoxStyle.Exclamation, "   Error Occurred")
        Else
            If Not Msg Is Nothing Then
                For Each E In Msg
                    addARNErrorToList(R, E, Code, True)
                    If RVal <> "" Then RVal &= ", "
                    RVal &= E
                Next
            Else
                RVal = ErrMsg
                addARNErrorToList(R, ErrMsg, Code, True)
            End If
        End If

        Return RVal
    End Function
    ''' <summary>
    ''' The batch row carries the ARN, the VRN and the returned location. It also holds that
    ''' location prefixed with URL as a full address, and the invitation id that
    ''' MiscSub.ExtractInvIDFromLoc takes from the location and ARN.
    ''' </summary>
    Protected Sub SubAgentAuthSuc(R As API_AuthAgent)
        Dim LI As ListViewItem
        If m_Verbose Then
            MsgBox("Agent Authorisation Request successfully submitted.", MsgBoxStyle.OkOnly, "   Error Submission Success")
        Else
            LI = New ListViewItem
            LI.Text = R.ARN
            LI.SubItems.Add(R.VRN)
            LI.SubItems.Add(R.location)
            LI.SubItems.Add(URL & R.location)
            LI.SubItems.Add(MiscSub.ExtractInvIDFromLoc(R.location, R.ARN))
            Success.Add(LI)
        End If
    End Sub


    ''' <summary>
    ''' Shows a message box whatever m_Verbose is, and records nothing in Failed. Messages appear
    ''' one per line, and IsWE swaps the title to point at a connection problem.
    ''' </summary>
    Protected Sub AppErrMsg(Msg As String(), ErrMsg As String, Code As String, Optional IsWE As Boolean = False)
        Dim MsgBoxTxt As String
        Dim MsgTtlBoxTxt As String
        Dim S As String

        MsgBoxTxt = ""
        If Not Msg Is Nothing Then
            For Each S In Msg
                If MsgBoxTxt <> "" Then MsgBoxTxt &= vbNewLine
                MsgBoxTxt &= S
            Next
        Else
            MsgBoxTxt = ErrMsg
        End If
        MsgTtlBoxTxt = "   Error Occurred"
        If IsWE Then
            MsgTtlBoxTxt = "   Possible Internet Connection Issue"
        End If
        MsgBox(MsgBoxTxt, MsgBoxStyle.Exclamation, MsgTtlBoxTxt)
    End Sub


    ''' <summary>
    ''' Uses the same joining rule as the error routines but has no side effects: Msg {"A","B"}
    ''' gives "A, B", and when Msg is Nothing, ErrMsg is returned unchanged.
    ''' </summary>
    Protected Function BuildMsgString(Msg As String(), ErrMsg As String) As String
        Dim MsgBoxTxt As String
        Dim S As String

        MsgBoxTxt = ""
        If Not Msg Is Nothing Then
            For Each S In Msg
                If MsgBoxTxt <> "" Then MsgBoxTxt &= ", "
                MsgBoxTxt &= S
            Next
        Else
            MsgBoxTxt = ErrMsg
        End If

        Return MsgBoxTxt
    End Function
    ''' <summary>
    ''' Appends one row to Failed with company and VRN, optionally the formatted PED, and then the
    ''' message. A Nothing R still gives a row, with blank cells, so the columns keep their
    ''' positions.
    ''' </summary>
    Protected Sub addErrorToList(R As API_Base, PED As String, MSg As String, IncPED As Boolean, Code As String)
        Dim lstVwItem As ListViewItem
        Dim TxtCode As String

        lstVwItem = New ListViewItem
        If Not R Is Nothing Then
            lstVwItem.Text = R.CompanyName
            lstVwItem.SubItems.Add(R.VRN)
            If IncPED Then lstVwItem.SubItems.Add(FormatDt(PED))
        Else
            lstVwItem.Text = ""
            lstVwItem.SubItems.Add("")
            If IncPED Then lstVwItem.SubItems.Add("")
        End If
        TxtCode = ""
        Dim i As Long
        Dim TxtCodeL As String
        TxtCodeL = Code
        ' A numeric code of zero counts as no code. For example, "400" gives "(400): msg", while
        ' "0", "000" and "" all give "msg". A non-numeric code such as "E1" is kept, giving "(E1):
        ' msg".
        If Long.TryParse(TxtCodeL, i) Then
            If i = 0 Then
                TxtCodeL = ""
            End If
        End If
        If TxtCodeL <> "" Then
            TxtCode = "(" & TxtCodeL & "): "
        End If
        ' The message is always the last column, after the optional date, so its position depends
        ' on IncPED.
        lstVwItem.SubItems.Add(TxtCode & MSg)
        Failed.Add(lstVwItem)

    End Sub


    ''' <summary>
    ''' Works like addErrorToList, but the first column is the ARN and there is no date column.
    ''' IncVRN decides whether the VRN column is present, including the blank one when R is Nothing.
    ''' </summary>
    Protected Sub addARNErrorToList(R As API_Base, MSg As String, Code As String, IncVRN As Boolean)
        Dim lstVwItem As ListViewItem
        Dim TxtCode As String

        lstVwItem = New ListViewItem
        If Not R Is Nothing Then
            lstVwItem.Text = R.ARN
            If IncVRN Then lstVwItem.SubItems.Add(R.VRN)
        Else
            lstVwItem.Text = ""
            If IncVRN Then lstVwItem.SubItems.Add("")
        End If
        TxtCode = ""
        Dim i As Long
        Dim TxtCodeL As String
        TxtCodeL = Code
        If Long.TryParse(TxtCodeL, i) Then
            If i = 0 Then
                TxtCodeL = ""
            End If
        End If
        If TxtCodeL <> "" Then
            TxtCode = "(" & TxtCodeL & "): "
        End If
        lstVwItem.SubItems.Add(TxtCode & MSg)
        Failed.Add(lstVwItem)

    End Sub

    ''' <summary>
    ''' Error path that never prompts: adds one Failed row per message without a date column and
    ''' shows no message box, whatever m_Verbose is.
    ''' </summary>
    Protected Sub BaseErrMsg(Msg As String(), R As API_Base, Optional ErrMsg As String = "", Optional Code As String = "")
        Dim E As String

        If Not Msg Is Nothing Then
            For Each E In Msg
                addErrorToList(R, "", E, False, Code)
            Next
        Else
            addErrorToList(R, "", ErrMsg, False, Code)
        End If
    End Sub


    ''' <summary>
    ''' ARN-keyed counterpart of BaseErrMsg. IncVRN is passed straight through, so the caller
    ''' chooses the column layout.
    ''' </summary>
    Protected Sub AgentAuthErrMSg(Msg As String(), R As API_Base, ErrMsg As String, Code As String, IncVRN As Boolean)
        Dim E As String

        If Not Msg Is Nothing Then
            For Each E In Msg
                addARNErrorToList(R, E, Code, IncVRN)
            Next
        Else
            addARNErrorToList(R, ErrMsg, Code, IncVRN)
        End If
    End Sub

    ''' <summary>
    ''' With the API flag set, the text is parsed into DateTime values and stored as an Obligation.
    ''' A date that fails to parse, such as a blank received date, is left as DateTime.MinValue.
    ''' Otherwise a list row is built with formatted dates.
    ''' </summary>
    Protected Sub ObligationSuc(R As API_Base, PSD As String, PED As String, DD As String, Stat As String, RecDt As String, PKey As String)
        Dim LI As ListViewItem
        Dim DT1 As DateTime
        Dim DT2 As DateTime
        Dim DT3 As DateTime
        Dim DT4 As DateTime
        Dim TOb As VATProTypes.Obligation

        If IsAPI Then
            DateTime.TryParse(PSD, DT1)
            DateTime.TryParse(PED, DT2)
            DateTime.TryParse(DD, DT3)
            DateTime.TryParse(RecDt, DT4)
            ' The record gets the status in upper case, e.g. "open" is stored as "OPEN".
            TOb = New VATProTypes.Obligation(DT1, DT2, DT3, UCase(Stat), PKey, DT4)
            ObligationsRec.Add(TOb)
        Else
            LI = New ListViewItem
            LI.Text = R.CompanyName
            LI.SubItems.Add(R.VRN)
            LI.SubItems.Add(FormatDt(PSD))
            LI.SubItems.Add(FormatDt(PED))
            LI.SubItems.Add(FormatDt(DD))
            ' Status matching ignores case: "o" or "Open" is shown as "Open", and "f" or
            ' "fulfilled" as "Fulfilled". Any other status is shown as received, in its original
            ' case.
            Select Case UCase(Stat)
                Case "O", "OPEN"
                    LI.SubItems.Add("Open")
                Case "F", "FULFILLED"
                    LI.SubItems.Add("Fulfilled")
                Case Else
                    LI.SubItems.Add(Stat)
            End Select
            LI.SubItems.Add(FormatDt(RecDt))
            LI.SubItems.Add(PKey)
            Success.Add(LI)
        End If

    End Sub

    ''' <summary>
    ''' API mode stores the amounts through FormatCurrNS as plain two-decimal text, e.g. "1234.5"
    ''' becomes "1234.50". List mode shows them through FormatCurrPS as "£1,234.50". An amount that
    ''' is not a number becomes "" in either case.
    ''' </summary>
    Protected Sub liabilitiesSuc(R As API_Base, TPF As String, TPT As String, Typ As String, OrigAmt As String, OutSAmt As String, DueDt As String)
        Dim LI As ListViewItem
        Dim DT1 As DateTime
        Dim DT2 As DateTime
        Dim DT3 As DateTime
        Dim TLiab As VATProTypes.Liability

        If m_IsAPI Then
            DateTime.TryParse(TPF, DT1)
            DateTime.TryParse(TPT, DT2)
            DateTime.TryParse(DueDt, DT3)
            ' Dates that fail to parse reach the Liability as DateTime.MinValue rather than
            ' stopping the call.
            TLiab = New VATProTypes.Liability(DT1, DT2, Typ, FormatCurrNS(OrigAmt), FormatCurrNS(OutSAmt), DT3)
            LiabilitiesRec.Add(TLiab)
        Else
            LI = New ListViewItem
            LI.Text = R.CompanyName
            LI.SubItems.Add(R.VRN)
            LI.SubItems.Add(FormatDt(TPF))
            LI.SubItems.Add(FormatDt(TPT))
            LI.SubItems.Add(Typ)
            LI.SubItems.Add(FormatCurrPS(OrigAmt))
            LI.SubItems.Add(FormatCurrPS(OutSAmt))
            LI.SubItems.Add(FormatDt(DueDt))
            Success.Add(LI)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same split as liabilitiesSuc for one payment. It builds either a Payment record
    ''' of received date and amount, or a row of company, VRN, amount and date.
    ''' </summary>
    Protected Sub PaymentsSuc(R As API_Base, PaytAmt As String, DateRec As String)
        Dim LI As ListViewItem
        Dim DT1 As DateTime
        Dim TPayt As VATProTypes.Payment

        If m_IsAPI Then
            DateTime.TryParse(DateRec, DT1)
            TPayt = New VATProTypes.Payment(DT1, FormatCurrNS(PaytAmt))
            PaymentsRec.Add(TPayt)
        Else
            LI = New ListViewItem
            LI.Text = R.CompanyName
            LI.SubItems.Add(R.VRN)
            LI.SubItems.Add(FormatCurrPS(PaytAmt))
            LI.SubItems.Add(FormatDt(DateRec))
            Success.Add(LI)
        End If
    End Sub

    ''' <summary>
    ''' Reads the nine box values of a VAT return from the top-level JSON object. PKy is used as the
    ''' period key rather than any value from the response. API mode stores the values as a
    ''' VATReturn; otherwise one row is built with the period dates from R and the due and submitted
    ''' dates through FormatXD.
    ''' </summary>
    Protected Sub ReturnsSuc(R As VRDets, JSONTxt As String, PKy As String)
        Dim JOBJ As JObject
        Dim PeriodKey As String
        Dim vatDueSales As String
        Dim vatDueAcquisitions As String
        Dim totalVatDue As String
        Dim vatReclaimedCurrPeriod As String
        Dim netVatDue As String
        Dim totalValueSalesExVAT As String
        Dim totalValuePurchasesExVAT As String
        Dim totalValueGoodsSuppliedExVAT As String
        Dim totalAcquisitionsExVAT As String
        Dim LI As ListViewItem
        Dim TVat As VATProTypes.VATReturn

        JOBJ = JObject.Parse(JSONTxt)
        PeriodKey = PKy
        vatDueSales = JOBJ.SelectToken("vatDueSales", False)
        vatDueAcquisitions = JOBJ.SelectToken("vatDueAcquisitions", False)
        totalVatDue = JOBJ.SelectToken("totalVatDue", False)
        vatReclaimedCurrPeriod = JOBJ.SelectToken("vatReclaimedCurrPeriod", False)
        netVatDue = JOBJ.SelectToken("netVatDue", False)
        totalValueSalesExVAT = JOBJ.SelectToken("totalValueSalesExVAT", False)
        totalValuePurchasesExVAT = JOBJ.SelectToken("totalValuePurchasesExVAT", False)
        totalValueGoodsSuppliedExVAT = JOBJ.SelectToken("totalValueGoodsSuppliedExVAT", False)
        totalAcquisitionsExVAT = JOBJ.SelectToken("totalAcquisitionsExVAT", False)
        If m_IsAPI Then
            TVat = New VATProTypes.VATReturn(PeriodKey, FormatCurrNS(vatDueSales), FormatCurrNS(vatDueAcquisitions), FormatCurrNS(totalVatDue), FormatCurrNS(vatReclaimedCurrPeriod), FormatCurrNS(netVatDue), FormatCurrNS(totalValueSalesExVAT), FormatCurrNS(totalValuePurchasesExVAT), FormatCurrNS(totalValueGoodsSuppliedExVAT), FormatCurrNS(totalAcquisitionsExVAT))
            VatReturnsRec.Add(TVat)
        Else
            LI = New ListViewItem
            ' Tag keeps the registration id, so the row can be tied back to its registration
            ' without relying on the displayed company name.
            LI.Tag = R.vatRegID
            LI.Text = R.CompName
            LI.SubItems.Add(R.VRN)
            LI.SubItems.Add(FormatDt(R.PSD))
            LI.SubItems.Add(FormatDt(R.PED))
            LI.SubItems.Add(FormatCurrPS(netVatDue))
            LI.SubItems.Add(FormatCurrPS(vatDueSales))
            LI.SubItems.Add(FormatCurrPS(vatDueAcquisitions))
            LI.SubItems.Add(FormatCurrPS(totalVatDue))
            LI.SubItems.Add(FormatCurrPS(vatReclaimedCurrPeriod))
            LI.SubItems.Add(FormatCurrPS(netVatDue))
            LI.SubItems.Add(FormatCurrPS(totalValueSalesExVAT))
            LI.SubItems.Add(FormatCurrPS(totalValuePurchasesExVAT))
            LI.SubItems.Add(FormatCurrPS(totalValueGoodsSuppliedExVAT))
            LI.SubItems.Add(FormatCurrPS(totalAcquisitionsExVAT))
            LI.SubItems.Add(FormatXD(R.DueDate))
            LI.SubItems.Add(FormatXD(R.SubDate))
            Success.Add(LI)
        End If
    End Sub
    ''' <summary>
    ''' API mode stores an Invitations record. In list mode AltOrder picks the layout. When it is
    ''' set, the row leads with company and VRN for the invitation. Otherwise the row leads with R's
    ''' ARN and the raw self link.
    ''' </summary>
    Protected Sub AuthReqSuc(R As API_Base, Link_self As String, Created As String, arn As String, Service As String, status As String, updated As String, expiresOn As String, _
                             clientActionUrl As String, AltOrder As Boolean)
        Dim TI As VATProTypes.Invitations
        Dim LI As ListViewItem
        Dim Cmp As String
        Dim VRN As String
        Dim InvID As String

        If m_IsAPI Then
            TI = New VATProTypes.Invitations(Link_self, Service, arn, Created, updated, status, expiresOn, clientActionUrl)
            AuthReqRec.Add(TI)
        Else
            If AltOrder Then
                Cmp = ""
                VRN = ""
                InvID = MiscSub.ExtractInvIDFromLoc(Link_self, R.ARN)
                ' The invitation id is taken from the self link and passed with Cmp and VRN, which
                ' both start empty, to m_Con.API_GetVRDets to find the company and VRN for the
                ' row.
                m_Con.API_GetVRDets(InvID, Cmp, VRN)
                LI = New ListViewItem
                LI.Text = Cmp
                LI.SubItems.Add(VRN)
                LI.SubItems.Add(FormatDt(Created))
                LI.SubItems.Add(Service)
                LI.SubItems.Add(status)
                LI.SubItems.Add(FormatTs(updated))
                LI.SubItems.Add(FormatDt(expiresOn))
                LI.SubItems.Add(clientActionUrl)
                LI.SubItems.Add(InvID)
                Success.Add(LI)
            Else
                LI = New ListViewItem
                LI.Text = R.ARN
                LI.SubItems.Add(Link_self)
                LI.SubItems.Add(FormatDt(Created))
                LI.SubItems.Add(status)
                LI.SubItems.Add(clientActionUrl)
                LI.SubItems.Add(MiscSub.ExtractInvIDFromLoc(Link_self, R.ARN))
                Success.Add(LI)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works like AuthReqSuc without the alternate layout. The list row holds only ARN, VRN,
    ''' created date and status.
    ''' </summary>
    Protected Sub InvitationSuc(R As API_Base, Link_self As String, Created As String, arn As String, Service As String, status As String, updated As String, expiresOn As String, _
                             clientActionUrl As String)
        Dim TI As VATProTypes.Invitations
        Dim LI As ListViewItem

        If m_IsAPI Then
            TI = New VATProTypes.Invitations(Link_self, Service, arn, Created, updated, status, expiresOn, clientActionUrl)
            InvitationsRec.Add(TI)
        Else
            LI = New ListViewItem
            LI.Text = R.ARN
            LI.SubItems.Add(R.VRN)
            LI.SubItems.Add(FormatDt(Created))
            LI.SubItems.Add(status)
            Success.Add(LI)
        End If
    End Sub


    ''' <summary>
    ''' Gives two decimals with no currency symbol or grouping, e.g. 1234.5 gives "1234.50". The
    ''' decimal separator follows the current culture.
    ''' </summary>
    Protected Function FormatCurrNS(t As Decimal) As String
        Return Format(t, "0.00")
    End Function

    ''' <summary>
    ''' Parses text with comma grouping and a dot decimal point, e.g. "1,234.5", and then formats it
    ''' as above. Nothing, empty or non-numeric text returns "" rather than zero, so a missing field
    ''' shows blank.
    ''' </summary>
    Protected Function FormatCurrNS(t As String) As String
        Dim RVal As String
        Dim TDe As Decimal
        Dim Provider As Globalization.NumberFormatInfo = New Globalization.NumberFormatInfo()

        Provider.CurrencyGroupSeparator = ","
        Provider.CurrencyDecimalSeparator = "."

        If Decimal.TryParse(t, Globalization.NumberStyles.Currency, Provider, TDe) Then
            RVal = FormatCurrNS(TDe)
        Else
            RVal = ""
        End If
        Return RVal
    End Function

    ''' <summary>
    ''' Adds the pound sign, thousands grouping and two decimals, e.g. 1234.5 gives "£1,234.50" and
    ''' -12.3 gives "-£12.30".
    ''' </summary>
    Protected Function FormatCurrPS(t As Decimal) As String
        Return Format(t, "£#,##0.00")
    End Function

    ''' <summary>
    ''' Uses the same parsing rules as FormatCurrNS(String), and returns a blank result when parsing
    ''' fails.
    ''' </summary>
    Protected Function FormatCurrPS(t As String) As String
        Dim RVal As String
        Dim TDe As Decimal
        Dim Provider As Globalization.NumberFormatInfo = New Globalization.NumberFormatInfo()

        Provider.CurrencyGroupSeparator = ","
        Provider.CurrencyDecimalSeparator = "."

        If Decimal.TryParse(t, Globalization.NumberStyles.Currency, Provider, TDe) Then
            RVal = FormatCurrPS(TDe)
        Else
            RVal = ""
        End If
        Return RVal
    End Function


    ''' <summary>
    ''' Parses like FormatCurrPS(String) and returns the same pound-formatted text, or "" when the
    ''' text is not a number.
    ''' </summary>
    Protected Function FormatCurrObj(t As String) As String
        Dim RVal As String
        Dim TDe As Decimal
        Dim Provider As Globalization.NumberFormatInfo = New Globalization.NumberFormatInfo()

        Provider.CurrencyGroupSeparator = ","
        Provider.CurrencyDecimalSeparator = "."

        If Decimal.TryParse(t, Globalization.NumberStyles.Currency, Provider, TDe) Then
            RVal = FormatCurrPS(TDe)
        Else
            RVal = ""
        End If
        Return RVal
    End Function


    ''' <summary>
    ''' Turns any date text that Date.TryParse accepts under the current culture into day/month/year
    ''' with a two-digit day and month. Text that does not parse gives "".
    ''' </summary>
    Private Function FormatDate(S As String) As String
        Dim RVal As String
        Dim TDe As Date

        RVal = ""
        If Date.TryParse(S, TDe) Then
            RVal = Format(TDe, "dd/MM/yyyy")
        End If
        Return RVal
    End Function

End Class
