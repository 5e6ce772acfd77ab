Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Field checks shared by the registration form and the spreadsheet imports. A blank value passes
''' every check except a required date; callers test for required blanks themselves.
''' </summary>
Module Validation

    Public Function ValidTitle(ByVal S As String) As Boolean
        Return ValidName(S, 4)
    End Function

    Public Function ValidFore(ByVal S As String) As Boolean
        Return ValidName(S, 35)
    End Function

    Public Function ValidSur(ByVal S As String) As Boolean
        Return ValidName(S, 35)
    End Function

    ''' <summary>
    ''' Letters first, then letters, spaces, apostrophes, hyphens and full stops.
    ''' </summary>
    Private Function ValidName(ByVal S As String, ByVal MaxLen As Integer) As Boolean
        S = Trim(S)
        If S = "" Then Return True
        Return Len(S) <= MaxLen AndAlso Regex.IsMatch(S, "^[A-Za-z][A-Za-z '\-\.]*$")
    End Function

    ''' <summary>
    ''' Digits with spaces, brackets, hyphens and a leading plus, up to 35 characters.
    ''' </summary>
    Public Function ValidTelno(ByVal S As String) As Boolean
        S = Trim(S)
        If S = "" Then Return True
        Return Len(S) <= 35 AndAlso Regex.IsMatch(S, "^\+?[0-9 ()\-]*[0-9][0-9 ()\-]*$")
    End Function

    Public Function validYesNo(ByVal S As String) As Boolean
        Select Case UCase(Trim(S))
            Case "", "Y", "N", "YES", "NO", "T", "F", "TRUE", "FALSE", "1", "0", "X"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Nine digits, spaces ignored.
    ''' </summary>
    Public Function ValidateVRN(ByVal S As String) As Boolean
        Return Regex.IsMatch(If(Replace(Trim(S), " ", ""), ""), "^[0-9]{9}$")
    End Function

    ''' <summary>
    ''' A blank date passes unless Required. Otherwise it must read as a date.
    ''' </summary>
    Public Function ValidateDateString(ByVal S As String, ByVal Required As Boolean) As Boolean
        If Trim(S) = "" Then Return Not Required
        Return IsDate(S)
    End Function

    ''' <summary>
    ''' An amount in pounds and pence with at most MaxDigits digits before the point.
    ''' </summary>
    Public Function ValidAmtPence(ByVal S As String, ByVal MaxDigits As Integer) As Boolean
        Dim D As Decimal
        If Trim(S) = "" Then Return True
        If Not ParseAmt(S, D) Then Return False
        Return D * 100 = Decimal.Truncate(D * 100) AndAlso Len(CStr(Decimal.Truncate(Math.Abs(D)))) <= MaxDigits
    End Function

    ''' <summary>
    ''' A whole-pound amount with at most MaxDigits digits.
    ''' </summary>
    Public Function ValidAmtPounds(ByVal S As String, ByVal MaxDigits As Integer) As Boolean
        Dim D As Decimal
        If Trim(S) = "" Then Return True
        If Not ParseAmt(S, D) Then Return False
        Return D = Decimal.Truncate(D) AndAlso Len(CStr(Decimal.Truncate(Math.Abs(D)))) <= MaxDigits
    End Function

    ''' <summary>
    ''' Box 3 is box 1 plus box 2.
    ''' </summary>
    Public Function ValidTV(ByVal Outputs As String, ByVal Acquisitions As String, ByVal Total As String) As Boolean
        Return Amt(Outputs) + Amt(Acquisitions) = Amt(Total)
    End Function

    ''' <summary>
    ''' Box 5 is the difference between box 3 and box 4, without its sign.
    ''' </summary>
    Public Function ValidNV(ByVal Total As String, ByVal Reclaimed As String, ByVal Net As String) As Boolean
        Return Math.Abs(Amt(Total) - Amt(Reclaimed)) = Math.Abs(Amt(Net))
    End Function

    Private Function ParseAmt(ByVal S As String, ByRef D As Decimal) As Boolean
        Return Decimal.TryParse(Trim(S), NumberStyles.Number Or NumberStyles.AllowCurrencySymbol, CultureInfo.CurrentCulture, D)
    End Function

    ''' <summary>
    ''' The amount typed in S, or 0 when it does not read as one.
    ''' </summary>
    Public Function Amt(ByVal S As String) As Decimal
        Dim D As Decimal = 0
        ParseAmt(S, D)
        Return D
    End Function

End Module
