''' <summary>
''' Works the dialogs that a click opens, as the user would: each step waits for its form (or
''' message box) to come up, works it once, then the next step waits for the next. A dialog that no
''' step expects is closed after a while, so a test fails rather than waits for ever.
''' </summary>
Friend Class VATRetDialogs
    Private ReadOnly Steps As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))
    ''' <summary>The texts of the message boxes answered, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    Public Function Form(Of T As Form)(ByVal Work As Action(Of T)) As VATRetDialogs
        Steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(Function(F) TypeOf F Is T, Sub(F) Work(DirectCast(F, T))))
        Return Me
    End Function

    Public Function Answer(ByVal Button As String) As VATRetDialogs
        Steps.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(
                  Function(F) F.GetType.Name.Contains("MessageBox"),
                  Sub(F)
                      Messages.Add(CStr(F.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F)))
                      Dim B As Button = F.Controls.OfType(Of Button).FirstOrDefault(Function(X) X.Text.Replace("&", "") = Button)
                      If B Is Nothing Then F.Close() Else B.PerformClick()
                  End Sub))
        Return Me
    End Function

    Public Sub Run(ByVal A As Action)
        Dim Waited As Integer = 0
        Dim Failure As Exception = Nothing
        Dim T As New Timer With {.Interval = 50}
        AddHandler T.Tick, Sub()
                               Dim F As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(X) X.Visible)
                               If F Is Nothing Then Exit Sub
                               If Steps.Count > 0 AndAlso Steps(0).Key(F) Then
                                   Dim S = Steps(0)
                                   Steps.RemoveAt(0)
                                   Waited = 0
                                   ' Worked from the form's queue, not inside the tick: a dialog it opens
                                   ' then runs its own loop while the timer ticks on.
                                   F.BeginInvoke(New Action(Sub()
                                                                Try
                                                                    S.Value.Invoke(F)
                                                                Catch ex As Exception
                                                                    Failure = ex
                                                                    F.Close()
                                                                End Try
                                                            End Sub))
                               ElseIf F.Modal OrElse F.GetType.Name.Contains("MessageBox") Then
                                   Waited += 1
                                   If Waited > 400 Then
                                       Waited = 0
                                       Messages.Add("Unexpected: " & F.Text)
                                       F.Close()
                                   End If
                               End If
                           End Sub
        T.Start()
        Try
            A()
        Finally
            T.Stop()
        End Try
        If Failure IsNot Nothing Then Throw New Exception(Failure.Message, Failure)
        Assert.True(Steps.Count = 0, "Dialogs not seen; messages: " & String.Join(" | ", Messages))
    End Sub
End Class
