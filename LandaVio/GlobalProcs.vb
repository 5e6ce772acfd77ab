Imports System.Globalization

''' <summary>
''' Helpers every part uses: text to number and Boolean, dates, money and VRNs for display and for
''' the database, the Enc… column cipher, and SQL WHERE building. Amounts in the database are
''' whole pence; on screen they are pounds.
''' </summary>
Public Module GlobalProcs

    ''' <summary>
    ''' Adds one condition: the first gives " WHERE C", the next " AND C".
    ''' </summary>
    Public Sub AddToWhere(ByRef W As String, ByVal C As String)
        If W = "" Then W = " WHERE " & C Else W = W & " AND " & C
    End Sub

    ''' <summary>
    ''' Case-insensitive; any other text, including "", gives False. "-1" is Jet's True.
    ''' </summary>
    Public Function SToB(ByVal S As Object) As Boolean
        Select Case UCase("" & S)
            Case "1", "-1", "TRUE", "YES", "T", "Y", "X"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Like Val, after commas are removed: "1,250" gives 1250 and "12abc" 12. Empty text, DBNull
    ''' and text that is no number give 0.
    ''' </summary>
    Public Function cLongS(ByVal S As Object) As Long
        Try
            Return CLng(Val(Replace("" & S, ",", "")))
        Catch ex As Exception
            Return 0
        End Try
    End Function

    Public Function cIntS(ByVal S As Object) As Integer
        Try
            Return CInt(Val(Replace("" & S, ",", "")))
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Drops the pence, toward zero: 123456 gives 123400. HMRC takes boxes 6 to 9 in whole pounds.
    ''' </summary>
    Public Function TrucateLong(ByVal V As Long) As Long
        Return (V \ 100) * 100
    End Function

#Region "Encryption"
    ''' <summary>
    ''' Empty text stays empty, so an empty field is saved as NULL.
    ''' </summary>
    Public Function Encrypt(ByVal E As Encryptor, ByVal S As String) As String
        If S = "" Then Return ""
        Return E.EncryptString(S)
    End Function

    Public Function Decrypt(ByVal E As Encryptor, ByVal S As String) As String
        If S = "" Then Return ""
        Return E.DecryptString(S)
    End Function

    ''' <summary>
    ''' Pounds are stored as whole pence: 12.5 is saved as the encrypted text "1250".
    ''' </summary>
    Public Function EncryptDecimal(ByVal E As Encryptor, ByVal D As Decimal) As String
        Return Encrypt(E, CStr(CLng(Math.Round(D * 100))))
    End Function
#End Region

#Region "Dates"
    ''' <summary>
    ''' The database form, yyyy-MM-dd.
    ''' </summary>
    Public Function FormatXD(ByVal D As Date) As String
        Return Format$(D, "yyyy-MM-dd")
    End Function

    ''' <summary>
    ''' Text that is no date, including "", gives "".
    ''' </summary>
    Public Function FormatXD(ByVal D As String) As String
        Dim Dt As Date
        If Date.TryParse(D, Dt) Then Return FormatXD(Dt)
        Return ""
    End Function

    ''' <summary>
    ''' The display form, dd/MM/yyyy. Text that is no date gives "".
    ''' </summary>
    Public Function FormatDt(ByVal D As Date) As String
        Return Format$(D, "dd/MM/yyyy")
    End Function

    Public Function FormatDt(ByVal D As String) As String
        Dim Dt As Date
        If Date.TryParse(D, Dt) Then Return FormatDt(Dt)
        Return ""
    End Function

    ''' <summary>
    ''' A time stamp for display, dd/MM/yyyy HH:mm:ss. Text that is no date gives "".
    ''' </summary>
    Public Function FormatTs(ByVal D As String) As String
        Dim Dt As Date
        If Date.TryParse(D, Dt) Then Return Format$(Dt, "dd/MM/yyyy HH:mm:ss")
        Return ""
    End Function

    ''' <summary>
    ''' A UTC time in the "u" form, 2020-01-31 14:05:00Z. Text without a zone counts as UTC; text
    ''' that is no date gives "".
    ''' </summary>
    Public Function FormatUTCTS(ByVal D As String) As String
        Dim Dt As Date
        If Date.TryParse(D, CultureInfo.CurrentCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, Dt) Then Return Format$(Dt, "u")
        Return ""
    End Function
#End Region

#Region "Money"
    ''' <summary>
    ''' Reads money as typed or shown: "£1,234.50", "-12.5", "(3.00)". Sets D and returns True only
    ''' when the whole text is an amount.
    ''' </summary>
    Public Function TryParseCurr(ByVal S As String, ByRef D As Decimal) As Boolean
        Dim Provider As New NumberFormatInfo With {.CurrencySymbol = "£", .CurrencyGroupSeparator = ",", .CurrencyDecimalSeparator = "."}
        Return Decimal.TryParse(Trim(S), NumberStyles.Currency, Provider, D)
    End Function

    Public Function IsCurrencyString(ByVal S As String) As Boolean
        Dim D As Decimal
        Return TryParseCurr(S, D)
    End Function

    ''' <summary>
    ''' Text that is no amount gives 0.
    ''' </summary>
    Public Function ToCurrency(ByVal S As String) As Decimal
        Dim D As Decimal = 0
        If Not TryParseCurr(S, D) Then D = 0
        Return D
    End Function

    ''' <summary>
    ''' Display form for lists: 1234.5 gives "£1,234.50" and -5 gives "-£5.00".
    ''' </summary>
    Public Function FormatCurrPS(ByVal t As Decimal) As String
        Return Format(t, "£#,##0.00")
    End Function

    ''' <summary>
    ''' As FormatCurrPS, from text; text that is no amount gives "".
    ''' </summary>
    Public Function FormatCurrStringPS(ByVal t As String) As String
        Dim D As Decimal
        If TryParseCurr(t, D) Then Return FormatCurrPS(D)
        Return ""
    End Function

    ''' <summary>
    ''' Whole pence as pounds for display: "12345" gives "£123.45". Empty text stays empty.
    ''' </summary>
    Public Function FrmtPencAsPnd(ByVal S As String) As String
        If S = "" Then Return ""
        Return FormatCurrPS(cLongS(S) / 100D)
    End Function

    ''' <summary>
    ''' Plain two-decimal text: 1234.5 gives "1234.50".
    ''' </summary>
    Public Function frmtSAsDec(ByVal D As Decimal) As String
        Return Format(D, "0.00")
    End Function

    ''' <summary>
    ''' Pounds as whole pence: "3.50" gives "350". Text that is no amount gives "".
    ''' </summary>
    Public Function ConvertToPenceString(ByVal S As String) As String
        Dim D As Decimal
        If TryParseCurr(S, D) Then Return CStr(CLng(Math.Round(D * 100)))
        Return ""
    End Function

    ''' <summary>
    ''' A VAT rate in one form, so "20" and "20.00" compare equal: both give "20.00%". Text that is
    ''' no number is returned as it is.
    ''' </summary>
    Public Function formatPercentString(ByVal S As String) As String
        If IsNumeric(S) Then Return Format(CDec(S), "0.00") & "%"
        Return S
    End Function
#End Region

    ''' <summary>
    ''' A UK VAT number for display: "123456789" gives "123 4567 89". Anything that is not nine
    ''' digits is returned as it is.
    ''' </summary>
    Public Function FormatVRN(ByVal S As String) As String
        Dim V As String = Replace("" & S, " ", "")
        If V Like "#########" Then Return Mid(V, 1, 3) & " " & Mid(V, 4, 4) & " " & Mid(V, 8, 2)
        Return S
    End Function

    ''' <summary>
    ''' Colours the item and all its sub-items.
    ''' </summary>
    Public Sub SetlviCol(ByVal itm As ListViewItem, ByVal C As Color)
        itm.UseItemStyleForSubItems = False
        itm.ForeColor = C
        For Each si As ListViewItem.ListViewSubItem In itm.SubItems
            si.ForeColor = C
        Next
    End Sub

End Module
