Imports System.Reflection

''' <summary>
''' Stands in for the user at the windows an action opens on this thread while it runs: each message box is read
''' and closed, and each dialog given to Answer is worked by its handler.
''' </summary>
Public Class UserAnswers
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Handlers As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Seen As New HashSet(Of Form)
    Private WithEvents Tmr As New Timer With {.Interval = 50, .Enabled = True}

    Public Sub Answer(Of T As Form)(Handler As Action(Of T))
        Handlers(GetType(T)) = Sub(F) Handler(CType(F, T))
    End Sub

    Private Sub Tmr_Tick(sender As Object, e As EventArgs) Handles Tmr.Tick
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
            ' Windows of tests running on other threads are left alone.
            If F.InvokeRequired OrElse Not F.Visible OrElse Not Seen.Add(F) Then Continue For
            If F.GetType.Name = "MessageBoxForm" Then
                Messages.Add(CStr(F.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)))
                F.Close()
            ElseIf Handlers.ContainsKey(F.GetType) Then
                ' Run after this tick, as Mono's timer doesn't tick again while its handler runs.
                Dim H As Action(Of Form) = Handlers(F.GetType), D As Form = F
                F.BeginInvoke(Sub() H(D))
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tmr.Dispose()
    End Sub
End Class
