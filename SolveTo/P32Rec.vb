''' <summary>
''' One month of the employer payment record (P32), amounts as text, as SetOnP32 reads them.
''' </summary>
Public Class P32Rec
    Public PAYEIncTax As String
    Public GrossNICs As String
    Public StudLoanDeds As String
    Public ALDueThisMonth As String
    Public IncTaxSubCont As String
    Public SMPRec As String
    Public OSPPRec As String
    Public ASPPRec As String
    Public SAPRec As String
    Public SPBPRec As String
    Public SMPNIComp As String
    Public OSPPNIComp As String
    Public ASPPNIComp As String
    Public SAPNIComp As String
    Public SPBPNIComp As String
    Public EmpAllow As String
    Public AmountDue As String
End Class
