Imports System.Net
Imports LandaVio
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports VATProTypes.VATProStruct

''' <summary>
''' The JSON of HMRC's VAT API: the request bodies cVATSub sends and the parts of the answers it
''' reads (tokens, period keys, receipts, invitation ids and error texts).
''' </summary>
Public Module MiscSub

    Private Function ToJSON(ByVal Body As Object) As String
        Return JsonConvert.SerializeObject(Body, New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore})
    End Function

    ''' <summary>
    ''' The nine boxes of a VAT return, declared final.
    ''' </summary>
    Public Function BuildJSONForVatRet(ByVal R As API_VATRetData) As String
        Return ToJSON(New VATReturnBody With {.periodKey = R.PeriodKey, .vatDueSales = R.VATSales, .vatDueAcquisitions = R.VATAquisitions,
            .totalVatDue = R.VATTotal, .vatReclaimedCurrPeriod = R.VATPurchases, .netVatDue = R.VATNet, .totalValueSalesExVAT = R.totalSales,
            .totalValuePurchasesExVAT = R.totalPurchases, .totalValueGoodsSuppliedExVAT = R.totalSupplies, .totalAcquisitionsExVAT = R.totalAquisitions,
            .finalised = True})
    End Function

    ''' <summary>
    ''' An agent's request to act for a client, identified by VRN (nine digits, leading zeros kept)
    ''' and proven by its registration date.
    ''' </summary>
    Public Function BuildJSONForAgentAut(ByVal R As API_AuthAgent) As String
        Return ToJSON(New AgentClientBody With {.service = {R.Service}, .clientType = R.clientType, .clientIdType = R.clientIdType,
            .clientId = Format(R.clientID, "000000000"), .knownFact = R.knownFact})
    End Function

    ''' <summary>
    ''' Whether the agent acts for the VAT client VRN registered on VRD (yyyy-MM-dd).
    ''' </summary>
    Public Function BuildJSONForCheckRel(ByVal VRN As String, ByVal VRD As String) As String
        Return ToJSON(New AgentClientBody With {.service = {"MTD-VAT"}, .clientIdType = "vrn", .clientId = VRN, .knownFact = VRD})
    End Function

    Public Function BuildJSONForOrg() As String
        Return ToJSON(New TestUserBody With {.serviceNames = {"mtd-vat"}})
    End Function

    Public Function BuildJSONForAA() As String
        Return ToJSON(New TestUserBody With {.serviceNames = {"agent-services"}})
    End Function

    Public Function GetResponseBody(ByVal Resp As WebResponse) As String
        Using Rdr As New IO.StreamReader(Resp.GetResponseStream())
            Return Rdr.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' The body as a JSON object, or Nothing when it is not one (an HTML error page, say).
    ''' </summary>
    Private Function ParseObj(ByVal Body As String) As JObject
        Try
            Return JObject.Parse(Body)
        Catch ex As JsonException
            Return Nothing
        End Try
    End Function

    Public Function GetAccessTokenFromString(ByVal Body As String) As String
        Return CStr(JObject.Parse(Body)("access_token"))
    End Function

    ''' <summary>
    ''' The error code of an answer: "code" for the API's errors, "error" for the token endpoint's.
    ''' </summary>
    Public Function GetErrorCodeFromString(ByVal Body As String) As String
        Dim J As JObject = ParseObj(Body)
        If J Is Nothing Then Return ""
        Return If(CStr(J("code")), If(CStr(J("error")), ""))
    End Function

    ''' <summary>
    ''' The messages of an error answer, one per error: each of "errors" when HMRC lists several,
    ''' else the one "message" (or the token endpoint's "error_description"). A body that is not
    ''' JSON is its own message.
    ''' </summary>
    Public Function GetErrorsFromString(ByVal Body As String) As String()
        Dim J As JObject = ParseObj(Body)
        If J Is Nothing Then Return {Body}
        Dim Errs As JArray = TryCast(J("errors"), JArray)
        If Errs IsNot Nothing AndAlso Errs.Count > 0 Then Return Errs.Select(Function(E) CStr(E("message"))).ToArray
        Return {If(CStr(J("message")), If(CStr(J("error_description")), CStr(J("error"))))}
    End Function

    ''' <summary>
    ''' The messages of an error answer as one text joined by ", ". Code, when given, becomes HMRC's
    ''' own error code in place of the status number.
    ''' </summary>
    Public Function GetConErrorFromString(ByVal Body As String, Optional ByRef Code As String = "") As String
        Dim C As String = GetErrorCodeFromString(Body)
        If C <> "" Then Code = C
        Return String.Join(", ", GetErrorsFromString(Body))
    End Function

    ''' <summary>
    ''' The messages of a VAT number check's error answer; IsRequesterError tells whether they are
    ''' about the requester's VRN rather than the one checked.
    ''' </summary>
    Public Function GetErrorsFromStringVRNC(ByVal Body As String, ByRef IsRequesterError As Boolean) As String()
        Dim Msgs As String() = GetErrorsFromString(Body)
        IsRequesterError = Msgs.Any(Function(M) M IsNot Nothing AndAlso M.IndexOf("requesterVrn", StringComparison.OrdinalIgnoreCase) >= 0)
        Return Msgs
    End Function

    ''' <summary>
    ''' The period key of the obligation running from SDt to EDt, "" when none does. A body that
    ''' can't be read sets ErrText and ErrCode.
    ''' </summary>
    Public Function GetPeriodKeyFromString(ByVal Body As String, ByRef ErrText As String, ByVal SDt As Date, ByVal EDt As Date, ByRef ErrCode As String) As String
        Dim J As JObject = ParseObj(Body)
        If J Is Nothing OrElse TryCast(J("obligations"), JArray) Is Nothing Then
            ErrText = "The VAT Obligations could not be read"
            ErrCode = "SUB_ERROR"
            Return ""
        End If
        For Each O As JToken In J("obligations")
            If CType(O("start"), Date).Date = SDt.Date AndAlso CType(O("end"), Date).Date = EDt.Date Then Return CStr(O("periodKey"))
        Next
        Return ""
    End Function

    ''' <summary>
    ''' HMRC's receipt for a submitted return.
    ''' </summary>
    Public Sub ExtractFieldsFromVRSubResp(ByVal Body As String, ByRef ProcessingDate As String, ByRef PaymentIndicator As String, ByRef FormBundleNumber As String, ByRef ChargeRefNumber As String)
        Dim J As JObject = ParseObj(Body)
        If J Is Nothing Then Exit Sub
        ProcessingDate = CStr(J("processingDate"))
        PaymentIndicator = CStr(J("paymentIndicator"))
        FormBundleNumber = CStr(J("formBundleNumber"))
        ChargeRefNumber = CStr(J("chargeRefNumber"))
    End Sub

    ''' <summary>
    ''' A JSON list field as one text, its items joined by ", " (a plain value as it is).
    ''' </summary>
    Public Function GetJSONArray(ByVal Tkn As JToken, ByVal Name As String) As String
        Dim V As JToken = Tkn.SelectToken(Name, False)
        If V Is Nothing Then Return ""
        If V.Type = JTokenType.Array Then Return String.Join(", ", V.Select(Function(I) CStr(I)))
        Return CStr(V)
    End Function

    ''' <summary>
    ''' The invitation id at the end of an invitation's address (/agents/{ARN}/invitations/{id}).
    ''' </summary>
    Public Function ExtractInvIDFromLoc(ByVal Loc As String, ByVal ARN As String) As String
        If Loc = "" Then Return ""
        Return Loc.TrimEnd("/"c).Split("/"c).Last
    End Function

End Module

''' <summary>
''' The screen's scaling factor (1 at 96 dpi, 1.25 at 120 dpi) for the fraud-prevention headers.
''' </summary>
Public Module Scaling
    Public Function GetScreenScaling() As Single
        Using G As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Return G.DpiX / 96
        End Using
    End Function
End Module
