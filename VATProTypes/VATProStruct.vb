''' <summary>
''' The bodies of the requests sent to HMRC's VAT API, laid out field for field as HMRC's JSON names
''' them, so serialising one gives the request text.
''' </summary>
Public Module VATProStruct

    ''' <summary>
    ''' A VAT return (POST organisations/vat/{vrn}/returns): the period key and the nine boxes.
    ''' </summary>
    Public Structure VATReturnBody
        Public periodKey As String
        Public vatDueSales As Decimal
        Public vatDueAcquisitions As Decimal
        Public totalVatDue As Decimal
        Public vatReclaimedCurrPeriod As Decimal
        Public netVatDue As Decimal
        Public totalValueSalesExVAT As Decimal
        Public totalValuePurchasesExVAT As Decimal
        Public totalValueGoodsSuppliedExVAT As Decimal
        Public totalAcquisitionsExVAT As Decimal
        Public finalised As Boolean
    End Structure

    ''' <summary>
    ''' An agent's invitation to a client (POST agents/{arn}/invitations), and without clientType
    ''' the relationship check (POST agents/{arn}/relationships).
    ''' </summary>
    Public Structure AgentClientBody
        Public service As String()
        Public clientType As String
        Public clientIdType As String
        Public clientId As String
        Public knownFact As String
    End Structure

    ''' <summary>
    ''' A sandbox test user (POST create-test-user/organisations or /agents).
    ''' </summary>
    Public Structure TestUserBody
        Public serviceNames As String()
    End Structure

End Module
