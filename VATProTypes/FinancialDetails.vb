''' <summary>
''' Holds account-level totals and a two-level breakdown: documentDetails lists documents, and each
''' document carries its own lineItemDetails list. Every amount, date and rate is kept as text and
''' starts as an empty string, so an unfilled value reads as an empty string rather than Nothing,
''' and callers must parse values before doing arithmetic or date comparisons.
''' </summary>
Public Class FinancialDetails
    Public totalOverdue As String = ""
    Public totalNotYetDue As String = ""
    Public totalBalance As String = ""
    Public totalCredit As String = ""
    Public totalCleared As String = ""
    Public totalAccountPostedInterest As String = ""
    Public totalAccountAccruingInterest As String = ""

    Public Class clineItemDetails
        Public chargeDescription As String = ""
        Public periodFromDate As String = ""
        Public periodToDate As String = ""
        Public periodKey As String = ""
        Public netDueDate As String = ""
        Public amount As String = ""
        Public interestKey As String = ""
        Public interestStartDate As String = ""
        Public currentInterestRate As String = ""
        Public interestPostedAmount As String = ""
        Public interestAccruingAmount As String = ""

    End Class
    Public Class cdocumentDetails
        Public postingDate As String = ""
        Public issueDate As String = ""
        Public documentTotalAmount As String = ""
        Public documentClearedAmount As String = ""
        Public documentOutstandingAmount As String = ""
        Public interestPostedAmount As String = ""
        Public interestAccruingAmount As String = ""

        ''' <summary>
        ''' Created with each document, so a new document starts with an empty list that callers
        ''' fill with Add. The field is public, so it can also be replaced outright.
        ''' </summary>
        Public lineItemDetails As New List(Of clineItemDetails)

    End Class

    ''' <summary>
    ''' Created with the object, so a new instance starts with no documents rather than Nothing.
    ''' </summary>
    Public documentDetails As New List(Of cdocumentDetails)

End Class
