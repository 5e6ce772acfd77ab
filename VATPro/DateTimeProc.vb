''' <summary>
''' Returns a file's last-modified time through the ByRef MD argument.
''' </summary>
Module DateTimeProc
    Public Sub GetFileDates(ByRef FN As String, ByRef MD As Date)
        MD = FileDateTime(FN)
    End Sub

End Module
