' A form whose buttons each open one Excel workbook from the Excel Templates folder under the
' application settings path; every click handler sends a fixed file name to ViewTemplate, which
' builds the full path and passes it, with this form, to LiteFunctions.OpenFileXLS.
Imports System.Windows.Forms


Public Class frmVTemps

    Private Sub CloseBtn_Click(sender As System.Object, e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' FN is a bare file name relative to the Excel Templates folder.
    ''' </summary>
    Private Sub ViewTemplate(FN As String)
        Dim sPath As String = Properties.AppSettingsPath
        ' A backslash is added only when the settings path lacks one, so C:\Data and C:\Data\ both
        ' give C:\Data\Excel Templates\VAT Sales.xlsx.
        sPath &= IIf(sPath.EndsWith("\"), "", "\") & "Excel Templates\" & FN
        LiteFunctions.OpenFileXLS(Me, sPath)
    End Sub

    Private Sub VRStyle1BTn_Click(sender As System.Object, e As System.EventArgs) Handles VRStyle1BTn.Click
        ViewTemplate("VAT Return.xlsx")
    End Sub

    Private Sub VRStyle2BTn_Click(sender As System.Object, e As System.EventArgs) Handles VRStyle2BTn.Click
        ViewTemplate("VAT Return Import.xlsx")
    End Sub

    Private Sub SaleTxnCodeBtn_Click(sender As System.Object, e As System.EventArgs) Handles SaleTxnCodeBtn.Click
        ViewTemplate("VAT Txn Sales.xlsx")
    End Sub

    Private Sub PurchaseTxnCodeBtn_Click(sender As System.Object, e As System.EventArgs) Handles PurchaseTxnCodeBtn.Click
        ViewTemplate("VAT Txn Purchases.xlsx")
    End Sub

    Private Sub SaleNoTxnCodeBtn_Click(sender As System.Object, e As System.EventArgs) Handles SaleNoTxnCodeBtn.Click
        ViewTemplate("VAT Sales.xlsx")
    End Sub

    Private Sub PurchaseNoTxnCodeBtn_Click(sender As System.Object, e As System.EventArgs) Handles PurchaseNoTxnCodeBtn.Click
        ViewTemplate("VAT Purchases.xlsx")
    End Sub
End Class
