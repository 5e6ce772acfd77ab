''' <summary>
''' What a call to HMRC's VAT API needs about the registration and its sender (agent): who is
''' asked about, and the sender's tokens. Plain public fields, read from the database by
''' DataConnection.API_Get… and filled in by EvtaNor's cVATSub.
''' </summary>
Public Class API_Base
    Public VRN As String
    Public vrID As String
    Public sndrID As String
    Public CompanyName As String
    Public SndrName As String
    Public ARN As String
    Public HMRCAuth As String
    Public AccessToken As String
    Public RefreshToken As String
    ''' <summary>
    ''' The access token's expiry, UTC, in the "u" format (2020-01-31 14:05:00Z).
    ''' </summary>
    Public ExpDateUTC As String
End Class

''' <summary>
''' One VAT return to submit: the nine boxes in pounds, its period and, once submitted, HMRC's
''' receipt.
''' </summary>
Public Class API_VATRetData
    Inherits API_Base
    Public retID As String
    Public PeriodKey As String
    Public PeriodStartDate As String
    Public PeriodEndDate As String
    Public returnDueDate As String
    Public VATSales As Decimal
    Public VATAquisitions As Decimal
    Public VATTotal As Decimal
    Public VATPurchases As Decimal
    Public VATNet As Decimal
    Public totalSales As Decimal
    Public totalPurchases As Decimal
    Public totalSupplies As Decimal
    Public totalAquisitions As Decimal
    Public flatRate As String
    Public cashAcc As String
    Public retailSchm As String
    Public marginSchm As String
    Public partialExmpt As String
    Public goldSpecAccShm As String
    Public senderID As String
    Public senderPwd As String
    Public senderTyp As String
    Public ProcessingDate As String
    Public PaymentIndicator As String
    Public formBundleNumber As String
    Public chargeRefNumber As String
End Class

''' <summary>
''' An agent's request to act for a client (the registration).
''' </summary>
Public Class API_AuthAgent
    Inherits API_Base
    Public Service As String
    Public clientType As String
    Public clientIdType As String
    Public clientID As Long
    Public knownFact As String
    ''' <summary>
    ''' Where HMRC says the new invitation is.
    ''' </summary>
    Public location As String
End Class

Public Class API_Invitation
    Inherits API_Base
    Public InvitationID As String
End Class

''' <summary>
''' A sender (agent) and one of the registrations it acts for.
''' </summary>
Public Class AgentIDS
    Public sndrID As Long
    Public VatRegID As Long

    Public Sub New(ByVal f_sndrID As Long, ByVal f_VatRegID As Long)
        sndrID = f_sndrID
        VatRegID = f_VatRegID
    End Sub
End Class
