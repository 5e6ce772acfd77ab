''' <summary>
''' A data file whose version is above the highest the Converter knows.
''' </summary>
Public Class InvalidVersion
    Inherits Exception

    Public Sub New()
        MyBase.New("The data file is of a later version than this program can use. Please install the latest version.")
    End Sub
End Class

''' <summary>
''' The amounts of one VATReturns row as the 17 to 18 step rewrites them (pence, then encrypted).
''' </summary>
Public Class VATReturns
    Public RecID As Long
    Public encVATSales As String
    Public encVATAquisitions As String
    Public encVATTotal As String
    Public encVATPurchases As String
    Public encVATNet As String
    Public enctotalSales As String
    Public enctotalPurchases As String
    Public enctotalSupplies As String
    Public enctotalAquisitions As String
    Public encAdjVATSales As String
    Public encAdjVATPurchases As String
    Public encAdjTotalSales As String
    Public encAdjTotalPurchases As String
    Public encActVATSales As String
    Public encActVATPurchases As String
    Public encActTotalSales As String
    Public encActTotalPurchases As String
End Class

''' <summary>
''' The amounts of one Purchases row as the 17 to 18 step rewrites them.
''' </summary>
Public Class Purchases
    Public RecID As Long
    Public encnetAmt As String
    Public encgrossAmt As String
    Public encRecVAT As String
    Public encNonRecVAT As String
End Class

''' <summary>
''' The amounts of one Sales row as the 17 to 18 step rewrites them.
''' </summary>
Public Class Sales
    Public RecID As Long
    Public encnetAmt As String
    Public encvatAmt As String
    Public encgrossAmt As String
End Class
