''' <summary>
''' Shows error details in an exclamation message box. The two parameterless versions read the
''' global Err object and must run while it still holds the error. They silently skip numbers 398,
''' 482 and 0.
''' </summary>
Module Errhandling

    Public Sub DispErr()

        If Err().Number = 5 Then ' Error when logging not necessarily a problem this could be when the file could not be found.
        End If

        Dim msg As String
        If Not Err().Number = 398 And Not Err().Number = 482 And Not Err().Number = 0 Then
            msg = "Note the error and request help" & vbCrLf & "Source : " & Err().Source & vbCrLf & _
                "Number : " & Err().Number & vbCrLf & "Description : " & Err().Description
            MsgBox(msg, MsgBoxStyle.Exclamation, "  Error Occured")

        End If
    End Sub

    Public Sub DispErr2()


        Dim msg As String
        ' A number-5 error whose description starts "Unauthorised for EmpRef " is shown as the
        ' bare description. All others are handled as in DispErr.
        If Err().Number = 5 And Err().Description Like "Unauthorised for EmpRef *" Then
            MsgBox(Err().Description, MsgBoxStyle.Exclamation, "   Error Occurred")
        ElseIf Not Err().Number = 398 And Not Err().Number = 482 And Not Err().Number = 0 Then
            msg = "Note the error and request help" & vbCrLf & "Source : " & Err().Source & vbCrLf & _
                "Number : " & Err().Number & vbCrLf & "Description : " & Err().Description
            MsgBox(msg, MsgBoxStyle.Exclamation, "  Error Occured")
        End If

    End Sub

    ''' <summary>
    ''' The exception overload has no number filter and always displays Source and Message.
    ''' </summary>
    Public Sub DispErr(ByVal ex As Exception)


        Dim msg As String
        msg = "Note the error and request help" & vbCrLf & "Source : " & ex.Source & vbCrLf & _
            "Description : " & ex.Message
        MsgBox(msg, MsgBoxStyle.Exclamation, "  Error Occured")

    End Sub

End Module
