''' <summary>
''' One VAT obligation (a period a return is due for) as HMRC lists it. Status is "O" (open) or
''' "F" (fulfilled); Received is Date.MinValue while the return is outstanding.
''' </summary>
Public Class Obligation
    Public ReadOnly Start As Date
    Public ReadOnly [End] As Date
    Public ReadOnly Due As Date
    Public ReadOnly Status As String
    Public ReadOnly PeriodKey As String
    Public ReadOnly Received As Date

    Public Sub New(ByVal fStart As Date, ByVal fEnd As Date, ByVal fDue As Date, ByVal fStatus As String, ByVal fPeriodKey As String, ByVal fReceived As Date)
        Start = fStart
        [End] = fEnd
        Due = fDue
        Status = fStatus
        PeriodKey = fPeriodKey
        Received = fReceived
    End Sub
End Class

''' <summary>
''' One VAT liability (a charge) for a tax period. The amounts are "0.00" text.
''' </summary>
Public Class Liability
    Public ReadOnly PeriodFrom As Date
    Public ReadOnly PeriodTo As Date
    Public ReadOnly Type As String
    Public ReadOnly OriginalAmount As String
    Public ReadOnly OutstandingAmount As String
    Public ReadOnly Due As Date

    Public Sub New(ByVal fFrom As Date, ByVal fTo As Date, ByVal fType As String, ByVal fOriginalAmount As String, ByVal fOutstandingAmount As String, ByVal fDue As Date)
        PeriodFrom = fFrom
        PeriodTo = fTo
        Type = fType
        OriginalAmount = fOriginalAmount
        OutstandingAmount = fOutstandingAmount
        Due = fDue
    End Sub
End Class

''' <summary>
''' One payment HMRC received. The amount is "0.00" text.
''' </summary>
Public Class Payment
    Public ReadOnly Received As Date
    Public ReadOnly Amount As String

    Public Sub New(ByVal fReceived As Date, ByVal fAmount As String)
        Received = fReceived
        Amount = fAmount
    End Sub
End Class

''' <summary>
''' A submitted VAT return as HMRC gives it back: the period key and the nine boxes as "0.00" text.
''' </summary>
Public Class VATReturn
    Public ReadOnly periodKey As String
    Public ReadOnly vatDueSales As String
    Public ReadOnly vatDueAcquisitions As String
    Public ReadOnly totalVatDue As String
    Public ReadOnly vatReclaimedCurrPeriod As String
    Public ReadOnly netVatDue As String
    Public ReadOnly totalValueSalesExVAT As String
    Public ReadOnly totalValuePurchasesExVAT As String
    Public ReadOnly totalValueGoodsSuppliedExVAT As String
    Public ReadOnly totalAcquisitionsExVAT As String

    Public Sub New(ByVal fPeriodKey As String, ByVal fVatDueSales As String, ByVal fVatDueAcquisitions As String, ByVal fTotalVatDue As String,
                   ByVal fVatReclaimedCurrPeriod As String, ByVal fNetVatDue As String, ByVal fTotalValueSalesExVAT As String,
                   ByVal fTotalValuePurchasesExVAT As String, ByVal fTotalValueGoodsSuppliedExVAT As String, ByVal fTotalAcquisitionsExVAT As String)
        periodKey = fPeriodKey
        vatDueSales = fVatDueSales
        vatDueAcquisitions = fVatDueAcquisitions
        totalVatDue = fTotalVatDue
        vatReclaimedCurrPeriod = fVatReclaimedCurrPeriod
        netVatDue = fNetVatDue
        totalValueSalesExVAT = fTotalValueSalesExVAT
        totalValuePurchasesExVAT = fTotalValuePurchasesExVAT
        totalValueGoodsSuppliedExVAT = fTotalValueGoodsSuppliedExVAT
        totalAcquisitionsExVAT = fTotalAcquisitionsExVAT
    End Sub
End Class

''' <summary>
''' An agent's invitation (authorisation request) as HMRC lists it; dates are HMRC's own text.
''' </summary>
Public Class Invitations
    Public ReadOnly Self As String
    Public ReadOnly Service As String
    Public ReadOnly Arn As String
    Public ReadOnly Created As String
    Public ReadOnly Updated As String
    Public ReadOnly Status As String
    Public ReadOnly ExpiresOn As String
    Public ReadOnly ClientActionUrl As String

    Public Sub New(ByVal fSelf As String, ByVal fService As String, ByVal fArn As String, ByVal fCreated As String, ByVal fUpdated As String,
                   ByVal fStatus As String, ByVal fExpiresOn As String, ByVal fClientActionUrl As String)
        Self = fSelf
        Service = fService
        Arn = fArn
        Created = fCreated
        Updated = fUpdated
        Status = fStatus
        ExpiresOn = fExpiresOn
        ClientActionUrl = fClientActionUrl
    End Sub
End Class
