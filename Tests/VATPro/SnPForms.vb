Imports System.Reflection

''' <summary>
''' Works the program's windows as a user would: answers the modal windows a piece of work opens,
''' in the order given, and clicks, types and double-clicks in them.
''' </summary>
Public Module SnPForms

    ''' <summary>What to do with the next modal window whose type is named Name.</summary>
    Public Function Answer(Name As String, Act As Action(Of Form)) As Tuple(Of String, Action(Of Form))
        Return Tuple.Create(Name, Act)
    End Function

    ''' <summary>Answer that presses the button showing Text (a message box's "Yes", "OK" etc.).</summary>
    Public Function Press(Name As String, Text As String) As Tuple(Of String, Action(Of Form))
        Return Answer(Name, Sub(F) Click(F, Text))
    End Function

    ''' <summary>Answers the file dialog by typing the file's path and pressing Open or Save.</summary>
    Public Function ChooseFile(Path As String) As Tuple(Of String, Action(Of Form))
        Return Answer("DialogForm", Sub(F)
                                        All(Of ComboBox)(F).First(Function(C) C.GetType() Is GetType(ComboBox) AndAlso C.DropDownStyle = ComboBoxStyle.DropDown).Text = Path
                                        All(Of Button)(F).First(Function(B) B.Text = "Open" OrElse B.Text = "Save").PerformClick()
                                    End Sub)
    End Function

    ''' <summary>
    ''' Runs Work, answering each modal window it opens with the next step whose name fits; returns
    ''' the titles and texts of the message boxes met on the way. A window left unanswered for 20
    ''' seconds is closed and fails the test, as do a step that throws and a step never used. A step
    ''' that meets a button not shown yet is taken again on a later tick.
    ''' </summary>
    Public Function Run(Work As Action, ParamArray Steps() As Tuple(Of String, Action(Of Form))) As List(Of String)
        Dim Todo As New LinkedList(Of Tuple(Of String, Action(Of Form)))(Steps)
        Dim Seen As New HashSet(Of Form)
        Dim Msgs As New List(Of String)
        Dim Stuck As Form = Nothing, Since As Date = Now, Unanswered As String = Nothing, NotReadySince As Date? = Nothing
        Dim T As New Timer With {.Interval = 50}
        AddHandler T.Tick, Sub()
                               Dim F As Form
                               Try ' a worker thread's progress window may open or close meanwhile
                                   F = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(X) X.Visible AndAlso X.Modal AndAlso Not Seen.Contains(X))
                               Catch ex As InvalidOperationException
                                   Exit Sub
                               End Try
                               If F Is Nothing Then Exit Sub
                               If Todo.Count > 0 AndAlso F.GetType().Name = Todo.First.Value.Item1 Then
                                   Seen.Add(F)
                                   If F.GetType().Name.Contains("MessageBox") Then Msgs.Add(F.Text & ": " & CStr(F.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)))
                                   Dim S As Tuple(Of String, Action(Of Form)) = Todo.First.Value
                                   Todo.RemoveFirst()
                                   F.BeginInvoke(Sub()
                                                     Try
                                                         S.Item2.Invoke(F)
                                                         NotReadySince = Nothing
                                                     Catch ex As NotReadyException When (Now - If(NotReadySince, Now)).TotalSeconds < 20
                                                         NotReadySince = If(NotReadySince, Now)
                                                         ' The work that showed the window still lays it out: a later tick answers it again.
                                                         Todo.AddFirst(S)
                                                         Seen.Remove(F)
                                                     Catch ex As Exception
                                                         Unanswered = If(Unanswered, F.GetType().Name & ": " & ex.ToString())
                                                         F.Close()
                                                     End Try
                                                 End Sub)
                               ElseIf F IsNot Stuck Then
                                   Stuck = F : Since = Now
                               ElseIf (Now - Since).TotalSeconds > 20 Then
                                   Unanswered = If(Unanswered, F.GetType().Name & " " & F.Text & " left open")
                                   Seen.Add(F)
                                   F.Close()
                               End If
                           End Sub
        T.Start()
        Try
            Work()
        Finally
            T.Stop()
        End Try
        Assert.True(Unanswered Is Nothing, Unanswered & " after: " & String.Join("; ", Msgs))
        Assert.Empty(Todo.Select(Function(S) S.Item1))
        Return Msgs
    End Function

    ''' <summary>Every control of type C in Parent, at any depth.</summary>
    Public Function All(Of C As Control)(Parent As Control) As List(Of C)
        Dim L As New List(Of C)
        For Each X As Control In Parent.Controls
            If TypeOf X Is C Then L.Add(DirectCast(X, C))
            L.AddRange(All(Of C)(X))
        Next
        Return L
    End Function

    ''' <summary>Presses the button showing Text (ignoring an access key's "&amp;").</summary>
    Public Sub Click(F As Control, Text As String)
        Dim B As Button = All(Of Button)(F).First(Function(X) X.Text.Replace("&", "") = Text)
        If Not B.CanSelect Then Throw New NotReadyException
        B.PerformClick()
    End Sub

    ''' <summary>A button to click is not shown yet.</summary>
    Public Class NotReadyException
        Inherits Exception
    End Class

    ''' <summary>Points at the item with the mouse and double-clicks it, as the list's users do.</summary>
    Public Sub DoubleClick(Lv As ListView, Item As ListViewItem)
        Dim P As Point = Item.Bounds.Location + New Size(3, 3)
        Raise(Lv, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, P.X, P.Y, 0))
        Raise(Lv, "OnDoubleClick", EventArgs.Empty)
    End Sub

    ''' <summary>Types Text into the box and leaves it, so its validation runs.</summary>
    Public Sub Type(Box As Control, Text As String)
        Box.Text = Text
        Raise(Box, "OnValidated", EventArgs.Empty)
    End Sub

    Public Sub Raise(C As Control, Handler As String, E As EventArgs)
        GetType(Control).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(C, {E})
    End Sub

    ''' <summary>The texts of a list's rows, cells joined by "|".</summary>
    Public Function Rows(Lv As ListView) As List(Of String)
        Return Lv.Items.Cast(Of ListViewItem).Select(Function(I) String.Join("|", I.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(S) S.Text))).ToList()
    End Function

End Module
