Module Errhandling

    ''' <summary>
    ''' Reads the global Err object, so call it before anything clears it, such as inside an On
    ''' Error handler.
    ''' </summary>
    Public Sub DispErr()
        Dim lErrValue As Integer

        ' Display error information if an error exists.
        ' Do not pass command prompt errors.
        ' Do not pass CLEAR errors that occur when the program halts
        ' before the tool's error handler is deactived.
        'otherwise note the error number and description for debugging.

        lErrValue = Err.Number
        ' Err.Number 0 means no error, so no message is shown.
        If Err.Number <> 398 And Err.Number <> 482 And Err.Number <> 0 Then
            MsgBox("Note the error and request help" & vbCrLf & "Source : " & Err.Source & vbCrLf & "Number : " & Err.Number & vbCrLf & "Description : " & Err.Description, MsgBoxStyle.Exclamation, "  Error Occured")
        End If
    End Sub

    Public Sub DispErr2()

        ' Display error information if an error exists.
        ' Do not pass command prompt errors.
        ' Do not pass CLEAR errors that occur when the program halts
        ' before the tool's error handler is deactived.
        'otherwise note the error number and description for debugging.

        If Err.Number = 5 And Err.Description Like "Unauthorised for EmpRef *" Then 'Manager Overwrite user Token (JSON Login details)
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "   Error Occurred")
        Else
            If Err.Number <> 398 And Err.Number <> 482 And Err.Number <> 0 Then
                MsgBox("Note the error and request help" & vbCrLf & "Source : " & Err.Source & vbCrLf & "Number : " & Err.Number & vbCrLf & "Description : " & Err.Description, MsgBoxStyle.Exclamation, "  Error Occured")
            End If
        End If
    End Sub

    Public Sub DispErr(ByVal ex As Exception)

        MsgBox("Note the error and request help" & vbCrLf & "Source : " & ex.Source & vbCrLf & "Description : " & ex.Message, MsgBoxStyle.Exclamation, "  Error Occured")
    End Sub
End Module
