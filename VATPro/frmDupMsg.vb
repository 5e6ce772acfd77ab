' Shows a dialog describing an imported record that matches one imported earlier and records the
' user's response in public fields that the caller reads after the dialog closes. SetMsg must fill
' the message first. Each button sets exactly one of Cancelled, Skip and Ignore to True before
' closing. AppAll copies the checkbox state.
Imports System.ComponentModel

Public Class frmDupMsg

    Public Skip As Boolean = False
    ''' <summary>
    ''' Defaults to True, so closing the dialog without pressing a button counts as cancelling.
    ''' </summary>
    Public Cancelled As Boolean = True
    Public Ignore As Boolean = False
    Public AppAll As Boolean = False

    Private Sub frmDupMsg_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Amounts arrive as preformatted strings. IsSales decides whether RV is shown as a single VAT
    ''' line or as a recoverable line followed by an NRV line.
    ''' </summary>
    Public Sub SetMsg(Dt As String, InvNo As String, Desc As String, Gross As String, Net As String, InvoiceDate As String, RV As String, NRV As String, IsSales As Boolean)
        Dim SB As New System.Text.StringBuilder
        SB.AppendFormat("Invoice No: {0}", InvNo)
        SB.AppendLine()
        SB.AppendFormat("Invoice Date: {0}", InvoiceDate)
        SB.AppendLine()
        SB.AppendFormat("Description: {0}", Desc)
        SB.AppendLine()
        SB.AppendFormat("Net: {0}", Net)
        SB.AppendLine()
        If IsSales = True Then
            SB.AppendFormat("VAT: {0}", RV)
            SB.AppendLine()
        Else
            SB.AppendFormat("Recoverable VAT: {0}", RV)
            SB.AppendLine()
            SB.AppendFormat("Non Recoverable: {0}", NRV)
            SB.AppendLine()
        End If
        SB.AppendFormat("Gross: {0}", Gross)
        SB.AppendLine()
        ' Dt is the earlier import's date, formatted through FormatDt, while InvoiceDate is shown
        ' as given.
        Label1.Text = "The following record is the same as a record that was previously imported on " & LandaVio.GlobalProcs.FormatDt(Dt) & ".  Please confirm the action to be taken." & vbCrLf & vbCrLf & SB.ToString
    End Sub

    ''' <summary>
    ''' Closing fires for every way out, including the window's close box, so AppAll is captured
    ''' even when no button was pressed.
    ''' </summary>
    Private Sub frmDupMsg_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        Me.AppAll = chkAppAll.Checked
    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Cancelled = True
        Skip = False
        Ignore = False
        Me.AppAll = chkAppAll.Checked
        Me.Close()
    End Sub

    Private Sub SkipBtn_Click(sender As Object, e As EventArgs) Handles SkipBtn.Click
        Cancelled = False
        Skip = True
        Ignore = False
        Me.AppAll = chkAppAll.Checked
        Me.Close()
    End Sub

    Private Sub IgnoreBtn_Click(sender As Object, e As EventArgs) Handles IgnoreBtn.Click
        Cancelled = False
        Skip = False
        Ignore = True
        Me.AppAll = chkAppAll.Checked
        Me.Close()
    End Sub
End Class
