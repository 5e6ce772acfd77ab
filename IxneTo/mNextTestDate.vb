''' <summary>
''' The next test date carried in the full licence number (the licence number, this token, then the
''' packed computer name): seven digits, the days from 1 January 2000 plus the licence's PIN.
''' </summary>
Module mNextTestDate

    Private ReadOnly Base As New Date(2000, 1, 1)

    Public Function PackDate(ByVal Pin As String, ByVal Dt As String) As String
        Return Format(CLng((CDate(Dt).Date - Base).TotalDays) + clngS(Pin), "0000000")
    End Function

    ''' <summary>The next test date of a full licence number, or Date.MinValue (a test is due) when it carries none.</summary>
    Public Function ExtractNTD(ByVal LicNo As String, ByVal FullLicNo As String, ByVal SerNo As String) As Date
        Dim Nfull As String = Replace(FullLicNo, "-", "")
        Dim L As Integer = Len(Nfull) - 25 - Len(Mid(Replace(SerNo, "-", ""), 21))
        If L < 1 Then Return Date.MinValue
        Dim Tok As String = Mid(Nfull, 26, L)
        Dim Days As Long = clngS(Tok) - clngS(Mid(Replace(LicNo, "-", ""), 11, 5))
        If Not IsNumeric(Tok) OrElse Days < 0 OrElse Days > 100000 Then Return Date.MinValue
        Return Base.AddDays(Days)
    End Function

End Module
