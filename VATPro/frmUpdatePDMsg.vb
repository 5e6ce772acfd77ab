' Asks the user what to do with a record that matches an earlier import but has a changed paid
' date. The caller fills in the text with SetMsg, shows the form, and then reads the public flags.
' Each action button sets exactly one of Skip, Ignore, UpdateExist and Cancelled, stores the
' "apply to all" checkbox in AppAll, and closes the form.
Imports LandaVio

Public Class frmUpdatePDMsg
    ''' <summary>
    ''' Cancelled starts as True, so closing without pressing a button counts as a cancel.
    ''' </summary>
    Public Skip As Boolean = False, Cancelled As Boolean = True, Ignore As Boolean = False, AppAll As Boolean = False, UpdateExist As Boolean = False

    Private Sub frmUpdatePDMsg_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Values are shown exactly as given, and only Dt is reformatted; NRV is not used for sales
    ''' records.
    ''' </summary>
    Public Sub SetMsg(Dt As String, InvNo As String, Desc As String, Gross As String, Net As String, InvoiceDate As String, RV As String, NRV As String, IsSales As Boolean)
        Dim strMsg As New System.Text.StringBuilder

        strMsg.AppendFormat("Invoice No: {0}", InvNo)
        strMsg.AppendLine()

        strMsg.AppendFormat("Invoice Date: {0}", InvoiceDate)
        strMsg.AppendLine()

        strMsg.AppendFormat("Description: {0}", Desc)
        strMsg.AppendLine()

        strMsg.AppendFormat("Net: {0}", Net)
        strMsg.AppendLine()

        ' Sales records show one VAT line, while purchases show both the recoverable and the
        ' non-recoverable amounts.
        If IsSales Then
            strMsg.AppendFormat("VAT: {0}", RV)
            strMsg.AppendLine()
        Else
            strMsg.AppendFormat("Recoverable VAT: {0}", RV)
            strMsg.AppendLine()

            strMsg.AppendFormat("Non Recoverable: {0}", NRV)
            strMsg.AppendLine()
        End If

        strMsg.AppendFormat("Gross: {0}", Gross)
        strMsg.AppendLine()


        Label1.Text = "The following record is the same as a record that was previously imported on " & GlobalProcs.FormatDt(Dt) & " but the paid date has been updated.  Please confirm the action to be taken." & vbNewLine & vbNewLine & strMsg.ToString
    End Sub

    Private Sub frmUpdatePDMsg_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Runs on every close, so AppAll matches the checkbox even when the window is closed
        ' without pressing a button.
        AppAll = chkAppAll.Checked
    End Sub

    Private Sub CancelBtn_Click(sender As System.Object, e As System.EventArgs) Handles CancelBtn.Click
        ' Every button clears the other three flags, so the caller sees only one choice.
        Cancelled = True
        Skip = False
        Ignore = False
        UpdateExist = False
        AppAll = chkAppAll.Checked

        Me.Close()
    End Sub

    Private Sub SkipBtn_Click(sender As System.Object, e As System.EventArgs) Handles SkipBtn.Click
        Cancelled = False
        Skip = True
        Ignore = False
        UpdateExist = False
        AppAll = chkAppAll.Checked

        Me.Close()
    End Sub

    Private Sub IgnoreBtn_Click(sender As System.Object, e As System.EventArgs) Handles IgnoreBtn.Click
        Cancelled = False
        Skip = False
        Ignore = True
        UpdateExist = False
        AppAll = chkAppAll.Checked

        Me.Close()
    End Sub

    Private Sub UpdateBtn_Click(sender As System.Object, e As System.EventArgs) Handles UpdateBtn.Click
        Cancelled = False
        Skip = False
        Ignore = False
        UpdateExist = True
        AppAll = chkAppAll.Checked

        Me.Close()

    End Sub

End Class
