''' <summary>
''' Supplies shared helpers for the payroll code: ID matching, a payment list that sorts into a
''' fixed order so its last element is the latest payment, and a module of conversions and
''' tax-period arithmetic. Number parsing strips commas and goes through Val, so malformed text
''' becomes 0 rather than raising, while date formatting goes through CDate and raises on text it
''' cannot parse. Period numbers count tax months and weeks from 6 April, the date GetTaxYrStartDate
''' returns.
''' </summary>
Public Class Finder
    Public ID As Integer = 0

    Public Sub New()

    End Sub
    Public Sub New(fID As Integer)
        ID = fID
    End Sub
    ''' <summary>
    ''' Zero never matches, even when ID is also 0, so an ID of 0 matches nothing.
    ''' </summary>
    Public Function Find(I As Integer) As Boolean
        Return (I <> 0) AndAlso (ID = I)
    End Function
End Class
Public Class PaytSummary
    Public index As Long
    Public PDate As Date
    Public FPSSubmitted As Boolean
    Public Refunded As Boolean
    Public Amount As Decimal
    Public Sub New()
        Me.New("0", Nothing, False, False)
    End Sub

    Public Sub New(Id As String, Dt As Date, Sb As Boolean, Rf As Boolean, Optional Amt As Decimal = Nothing)
        index = CDecL(Id)
        PDate = Dt
        FPSSubmitted = Sb
        Refunded = Rf
        Amount = Amt
    End Sub

End Class
Public Class SummaryPaymentsCollection
    Inherits List(Of PaytSummary)

    Public Sub New()
    End Sub
    Public Overloads Sub Add(Index As String, Dt As Date, Sb As Boolean, Rf As Boolean, Optional Amt As Decimal = Nothing, Optional subID As String = "0")
        ' A refunded payment with a nonzero subID is dropped; refunded ones with subID 0 and all
        ' unrefunded ones are kept. And evaluates both sides, so subID is parsed even when Rf is
        ' False.
        If Rf And CDecL(subID) <> 0 Then Exit Sub
        MyBase.Add(New PaytSummary(Index, Dt, Sb, Rf, Amt))
    End Sub
    ''' <summary>
    ''' LastRecord and LastPaymentID read the final element, so they give the latest payment only
    ''' after this sort.
    ''' </summary>
    Public Sub SortList()
        If Me.Count > 0 Then
            Me.Sort(New Comp)
        End If
    End Sub
    Protected Class Comp
        Implements Generic.IComparer(Of PaytSummary)

        ''' <summary>
        ''' Orders by calendar day first, ignoring time. On the same day, two submitted payments
        ''' order by index, a submitted one comes before an unsubmitted one, and two unsubmitted
        ''' ones order by amount, e.g. 50.00 before 75.00.
        ''' </summary>
        Public Function Compare(x As PaytSummary, y As PaytSummary) As Integer Implements Generic.IComparer(Of PaytSummary).Compare
            If x.PDate.Date < y.PDate.Date Then Return -1
            If x.PDate.Date = y.PDate.Date Then
                If (x.FPSSubmitted And y.FPSSubmitted) Then
                    Return (x.index.CompareTo(y.index))
                ElseIf (x.FPSSubmitted And Not y.FPSSubmitted) Then
                    Return -1
                ElseIf (Not x.FPSSubmitted And y.FPSSubmitted) Then
                    Return 1
                End If
                Return x.Amount.CompareTo(y.Amount)
            End If
            Return 1
        End Function
    End Class
    Public ReadOnly Property LastRecord As PaytSummary
        Get
            Dim I As Integer = Me.Count - 1
            If I >= 0 Then
                Return Me.Item(I)
            End If
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' -1 marks an empty list, distinct from the index 0 that a default PaytSummary holds.
    ''' </summary>
    Public ReadOnly Property LastPaymentID As Long
        Get
            Dim I As Integer = Me.Count - 1
            If I >= 0 Then
                Return Me.Item(I).index
            End If
            Return -1
        End Get
    End Property
End Class
Public Module GlobalProcs

    Public Function IIf(ByVal B As Boolean, ByVal S1 As String, ByVal S2 As String) As String
        'Shortcut for immediate If
        If B Then Return S1
        Return S2
    End Function
    Public Function IIf(ByVal B As Boolean, ByVal S1 As Decimal, ByVal S2 As Decimal) As Decimal
        'Shortcut for immediate If
        If B Then Return S1
        Return S2
    End Function

    ''' <summary>
    ''' Case-insensitive; any text outside this set, including an empty string, gives False.
    ''' </summary>
    Public Function SToB(ByRef S As String) As Boolean
        'Converts string to Boolean
        Dim R As Boolean = False
        Select Case UCase(S)
            Case "1", "TRUE", "YES", "T", "Y", "X"
                R = True
        End Select
        Return R
    End Function


    ''' <summary>
    ''' The separator goes only between non-empty parts, e.g. S1 "A", S2 "B", S ", " gives "A, B";
    ''' an empty S1 simply takes S2.
    ''' </summary>
    Public Sub AddString(ByRef S1 As String, S2 As String, S As String)
        'Adds S2 to S1 using S to separate
        If S2 = "" Then Exit Sub
        If S1 <> "" Then
            S1 += S + S2
            Exit Sub
        End If
        S1 = S2
    End Sub

    ''' <summary>
    ''' Only when both are non-empty is the result parsed and formatted as 0.00 without thousands
    ''' separators, e.g. "1,200.5" and "3" give "1203.50"; otherwise the non-empty argument comes
    ''' back unchanged. S1 is not modified.
    ''' </summary>
    Public Function AddVString(ByRef S1 As String, S2 As String) As String
        'Used for adding (money)
        If (S1 <> "" And S2 <> "") Then Return FormatC2(CDecS(S1) + CDecS(S2))
        If (S1 <> "") Then Return S1
        Return S2
    End Function

    ''' <summary>
    ''' Unparsable text returns Nothing, which is Date.MinValue, instead of raising.
    ''' </summary>
    Public Function CDateS(ByVal S As String) As Date
        Try
            Return CDate(S)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Math.Round with no mode rounds halves to even, so "2.345" with N 2 gives 2.34.
    ''' </summary>
    Public Function CDecS(ByVal S As String, N As Short) As Decimal
        'Converts string to Decimal removing commas if found using VAL
        Return Math.Round(CDecS(S), N)
    End Function

    ''' <summary>
    ''' Val reads the leading number and stops at the first character it cannot use, so "12.5kg"
    ''' gives 12.5 and "£10" or an empty string gives 0.
    ''' </summary>
    Public Function CDecS(ByVal S As String) As Decimal
        'Converts string to Decimal removing commas if found using VAL
        Return Val(Replace(S, ",", ""))
    End Function

    ''' <summary>
    ''' Val's Double result is rounded into a Long with halves to even, so "1,234.6" gives 1235 and
    ''' "2.5" gives 2; CDecI rounds the same way.
    ''' </summary>
    Public Function CDecL(ByVal S As String) As Long
        'Converts string to Long removing commas if found using VAL
        Return Val(Replace(S, ",", ""))
    End Function

    Public Function CDecI(ByVal S As String) As Integer
        'Converts string to Integer removing commas if found using VAL
        Return Val(Replace(S, ",", ""))
    End Function

    Public Function CFSDec(ByVal S As String) As String
        Return FormatC(CDecS(S))
    End Function

    ''' <summary>
    ''' A DP of 0 or less formats as a whole number; DP 2 uses "0.00", so "1234.5" gives "1234.50"
    ''' with no thousands separator.
    ''' </summary>
    Public Function FormatN(ByVal V As String, ByVal DP As Integer) As String
        Dim F As String
        If V <> "" Then
            F = "0"
            If DP > 0 Then F = "0." & New String("0", DP)
            FormatN = Format(CDecS(V), F)
        Else
            FormatN = ""
        End If
    End Function

    Public Function FormatN(ByVal V As Decimal, ByVal DP As Integer) As String
        Dim F As String = "0"
        If DP > 0 Then F = "0." & New String("0", DP)
        Return Format(V, F)
    End Function

    Public Function FormatXD(ByVal D As Date) As String
        'Used for SQL Server and MySQL
        Return Format$(D, "yyyy-MM-dd")
    End Function

    ''' <summary>
    ''' Non-empty text that CDate cannot parse raises an exception here, unlike CDateS.
    ''' </summary>
    Public Function FormatXD(ByVal D As String) As String
        If D <> "" Then
            Return FormatXD(CDate(D))
        End If
        Return ""
    End Function

    Public Function FormatD(ByVal D As String) As String
        If D <> "" Then
            Return Format$(CDate(D), "dd/MM/yyyy")
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Thousands separators and two decimals, e.g. "1234.5" gives "1,234.50".
    ''' </summary>
    Public Function FormatC(ByVal D As String) As String
        If D <> "" Then
            Return Format$(CDecS(D), "#,##0.00")
        End If
        Return ""
    End Function
    Public Function FormatC(ByVal D As Decimal) As String
        Return Format$(D, "#,##0.00")
    End Function
    Public Function FormatC2(ByVal D As Decimal) As String
        Return Format$(D, "0.00")
    End Function

    Public Function FormatC2(ByVal D As String) As String
        Return FormatC2(CDecS(D))
    End Function

    Public Function FormatC4(ByVal D As String) As String
        If D <> "" Then
            Return Format$(CDecS(D), "#,##0.0000")
        End If
        Return ""
    End Function

    Public Function FormatC5(ByVal D As String) As String
        If D <> "" Then
            Return Format$(CDecS(D), "#,##0.00000")
        End If
        Return ""
    End Function

    Public Function CalcPerNoOld(ByVal PP As String, ByVal Dt As Date) As Integer
        If PP <> "MA" Then
            Dim PT As String = Mid(PP, 1, 1)
            Dim P As Integer = Val(Mid(PP, 2, 1))
            If P = 0 Then P = 1
            If PT = "I" Then PT = "W"
            If PT = "M" Then
                Return CalcMonthNo(Dt, P)
            Else
                Return CalcWeekNo(Dt, P)
            End If
        Else
            Return 12
        End If
    End Function
    ''' <summary>
    ''' Tax months run from the 6th to the 5th, so a day before the 6th counts with the previous
    ''' month: 3 May gives month 1, 6 May gives 2, and 10 January wraps from -2 to 10.
    ''' </summary>
    Public Function CalcMonthNo(ByVal Dt As Date, ByVal P As Integer) As Integer
        Dim PS As Date = GetTaxYrStartDate(Dt)
        Dim R As Integer = Dt.Month
        If Dt.Day < 6 Then
            R -= 4
        Else
            R -= 3
        End If
        If R < 1 Then R += 12
        ' Rounds up to the end of the multi-month period, e.g. month 2 with P 3 becomes 3 and
        ' month 4 becomes 6.
        R = P * ((R + P - 1) \ P)
        Return R
    End Function
    Public Function CalcWeekNo(ByVal Dt As Date, ByVal P As Integer) As Integer
        Dim PS As Date = GetTaxYrStartDate(Dt)
        ' The tax year's first day is in week 1: 6 April and 12 April give week 1, and 13 April
        ' gives week 2.
        Dim R As Integer = (CInt(DateDiff(DateInterval.Day, PS, Dt)) + 7) \ 7
        R = P * ((R + P - 1) \ P)
        Return R
    End Function

    ''' <summary>
    ''' SD is the latest 6 April on or before Dt and ED the earliest 5 April on or after it, so for
    ''' 1 January SD falls in the previous calendar year.
    ''' </summary>
    Public Sub GetTaxYrDate(ByVal Dt As Date, ByRef SD As Date, ByRef ED As Date)
        SD = New Date(Dt.Year, 4, 6)
        ED = New Date(Dt.Year, 4, 5)
        If SD > Dt Then
            SD = SD.AddYears(-1)
        End If
        If ED < Dt Then
            ED = ED.AddYears(1)
        End If
    End Sub

    ''' <summary>
    ''' Nothing, an empty array or one holding only empty strings all count as blank.
    ''' </summary>
    Public Function BlankStringArr(ByVal S As String()) As Boolean
        Dim Strs() As String
        If S IsNot Nothing Then
            Strs = Array.FindAll(S, New Predicate(Of String)(AddressOf FindNonBlank))
            Return Strs.Length = 0
        End If
        Return True
    End Function

    Public Function FindNonBlank(ByVal S As String) As Boolean
        Return S <> ""
    End Function

    Public Function GetTaxYrStartDate(ByVal Dt As Date) As Date
        Dim R As New Date(Dt.Year, 4, 6)
        If R > Dt Then
            R = R.AddYears(-1)
        End If
        Return R
    End Function
    Public Function GetTaxYrEndDate(ByVal Dt As Date) As Date
        Dim R As New Date(Dt.Year, 4, 5)
        If R < Dt Then
            R = R.AddYears(1)
        End If
        Return R
    End Function
End Module
