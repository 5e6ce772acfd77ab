''' <summary>
''' One exported row per invoice of a VAT return. Dates are yyyy-MM-dd text; amounts are pounds.
''' </summary>
Public Module DataStructs

    Public Class SalesRpt
        Public Property InvoiceNo As String = ""
        Public Property invDate As String = ""
        Public Property PaytDate As String = ""
        Public Property salesDesc As String = ""
        Public Property TxnCode As String = ""
        Public Property netAmt As Decimal
        Public Property vatAmt As Decimal
        Public Property GrossAmt As Decimal
    End Class

    ''' <summary>
    ''' As SalesRpt, with the VAT split into recoverable and non-recoverable.
    ''' </summary>
    Public Class PurchasesRpt
        Public Property InvoiceNo As String = ""
        Public Property invDate As String = ""
        Public Property PaytDate As String = ""
        Public Property purchaseDesc As String = ""
        Public Property TxnCode As String = ""
        Public Property netAmt As Decimal
        Public Property RecVAT As Decimal
        Public Property NonRecVAT As Decimal
        Public Property GrossAmt As Decimal
    End Class

End Module
