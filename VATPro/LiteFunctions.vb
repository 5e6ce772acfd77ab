Module LiteFunctions
    ''' <summary>
    ''' Uses mainMenu as the owner window for the launched program.
    ''' </summary>
    Public Sub OpenFile(ByRef FN As String)
        OpenFile(mainMenu, FN)
    End Sub
    ''' <summary>
    ''' ShellExecute returns a value above 32 on success and 32 or less on failure. Only the codes
    ''' listed show a message; any other code, and 4, 6 and 7, returns silently.
    ''' </summary>
    Public Sub OpenFile(FRM As Form, ByRef FN As String)
        ' Show command 3 opens the associated program's window maximized.
        Dim Res As Short = ShellExecute(FRM.Handle.ToInt32, "open", FN, "", "", 3)
        Select Case Res
            Case 2 : MsgBox("The specified file was not found.")
            Case 3 : MsgBox("The specified path was not found.")
            Case 4
            Case 5 : MsgBox("The operating system denied access to the specified file. ")
            Case 6 '(OS X only)(Error code 6)The specified file type does not have an application associated with it.
            Case 7 '(OS X only)(Error code 7)The specified file type is associated with an application that does not have the appropriate capabilities for the requested operation.
            Case 8 : MsgBox("There was not enough memory to complete the operation.")
            Case 26 : MsgBox("A sharing violation occurred.")
            Case 27 : MsgBox("The file name association is incomplete or invalid.")
            Case 28 : MsgBox("The DDE transaction could not be completed because the request timed out.")
            Case 29 : MsgBox("The DDE transaction failed.")
            Case 30 : MsgBox("The DDE transaction could not be completed because other DDE transactions were being processed.")
            Case 31 : MsgBox("There is no application associated with the given file name extension.")
        End Select
    End Sub

    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal lpOperation As String,
        ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer

End Module
