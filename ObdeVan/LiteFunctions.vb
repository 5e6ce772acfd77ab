' Opens a document for the user, either through the Windows shell's "open" verb or by passing it
' to Excel through COM late binding. Failures are reported to the user in message boxes instead of
' being raised to the caller. OpenFile hands the form's window handle to ShellExecute and turns
' known error return values into messages. OpenFileXLS first tries an Excel instance that is
' already running and starts a new one only if none is found.
Imports System.Runtime.InteropServices.Marshal
Module LiteFunctions
    ' VAT LITE FUNCTIONS AND PROCEDURES
    Private Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" ( _
                                          ByVal hwnd As Integer, _
                                          ByVal lpOperation As String, _
                                          ByVal lpFile As String, _
                                          ByVal lpParameters As String, _
                                          ByVal lpDirectory As String, _
                                          ByVal nShowCmd As Integer _
                                          ) As Integer
    ''' <summary>
    ''' ShellExecute returns a value greater than 32 on success, and show command 3 asks for a
    ''' maximized window. Only return values in the ranges below produce a message, so success and
    ''' any other failure code pass silently.
    ''' </summary>
    Public Sub OpenFile(ByVal Frm As Form, ByRef FN As String)
        Dim iRet As Short
        iRet = ShellExecute(Frm.Handle.ToInt32, "open", FN, "", "", 3)
        Select Case iRet
            ' Values 4, 6 and 7 fall inside the 2 To 8 range but have no inner case, so for
            ' example a return of 4 shows nothing.
            Case 2 To 8, 26 To 31
                If iRet = 31 Then
                    MsgBox("There is no application associated with the given file name extension.")
                Else
                    Select Case iRet
                        Case 2
                            MsgBox("The specified file was not found.")
                        Case 3
                            MsgBox("The specified path was not found.")
                        Case 5
                            MsgBox("The operating system denied access to the specified file. ")
                        Case 8
                            MsgBox("There was not enough memory to complete the operation.")
                        Case 26
                            MsgBox("A sharing violation occurred.")
                        Case 27
                            MsgBox("The file name association is incomplete or invalid.")
                        Case 28
                            MsgBox("The DDE transaction could not be completed because the request timed out.")
                        Case 29
                            MsgBox("The DDE transaction failed.")
                        Case 30
                            MsgBox("The DDE transaction could not be completed because other DDE transactions were being processed.")

                    End Select
                End If
        End Select
    End Sub
    Public Sub OpenFileXLS(ByVal Frm As Form, ByRef FN As String)
        Try
            Dim objExcel As Object = Nothing
            ' GetObject with no path throws when no Excel instance is running, and that exception
            ' is the cue to start a new one.
            Try
                ' Get the Excel Application object if running
                objExcel = Microsoft.VisualBasic.GetObject(, "Excel.Application")
            Catch ex As Exception
                ' Otherwise start a new Excel Application
                objExcel = Microsoft.VisualBasic.CreateObject("Excel.Application")
            End Try
            ' Workbooks.Add with a file name creates a new workbook based on FN as a template.
            ' Excel is made visible only after the workbook exists, so a failure here leaves any
            ' newly started instance hidden.
            objExcel.Workbooks.Add(FN)
            objExcel.Visible = True
        Catch ex As Exception
            MsgBox(ex.Message, vbExclamation, "Error Occurred")
        End Try


    End Sub

End Module
