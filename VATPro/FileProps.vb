''' <summary>
''' Builds file paths under the system temp folder, adding a trailing backslash when it lacks one,
''' and names a CSV file there from the current time to the second.
''' </summary>
Friend Module FileProps

    Public ReadOnly Property TempFolder() As String
        Get
            TempFolder = My.Computer.FileSystem.SpecialDirectories.Temp
            If Not TempFolder = "" Then If Not TempFolder.EndsWith("\") Then TempFolder &= "\"
        End Get
    End Property

    Public ReadOnly Property CSVFileName() As String
        Get
            CSVFileName = TempFolder & "VAT " & Format(Now, "yyyyMMddHHmmss") & ".csv"
        End Get
    End Property

End Module
