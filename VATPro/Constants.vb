' Declares shared callback delegates and a payment page address. It also works out the licence
' type from the stored licence key and guards VAT submission behind a setting and a
' legal-declaration prompt.
Imports IxneTo
Imports System.Windows.Forms
Module Constants
    Public Delegate Sub dlg_Finish(ByVal API As EvtaNor.cVATSub, ByVal Proc As EvtaNor.cVATSub.Process, ByVal RV As Boolean)
    Public Delegate Sub dlg_FinishWEM(ByVal API As EvtaNor.cVATSub, ByVal Proc As EvtaNor.cVATSub.Process, ByVal RV As Boolean, ByVal ErrMsg As String)
    Public PayVATURL As String = "https://www.gov.uk/pay-vat"
    ''' <summary>
    ''' Reads the key from a new FileLicense on every access. It strips dashes and takes characters
    ''' 11 to 15 (Mid is 1-based), then maps the prefix to STD, BRD or LIT. The result is empty when
    ''' there is no key or the prefix is unknown.
    ''' </summary>
    Public ReadOnly Property LicAppTyp As String
        Get
            Dim RV As String = ""
            Dim L As LicenseObject = New FileLicense
            L.AppRef = "VATPRO1"
            L.SerialRegPath = APP_REF
            Dim LK As String = L.License("LicenseKey", "")
            L = Nothing
            If LK <> "" Then
                Dim s As String = Mid(LK.Replace("-", ""), 11, 5)
                If s.StartsWith("53") Or s.StartsWith("953") Then
                    RV = "STD"
                ElseIf s.StartsWith("57") Or s.StartsWith("957") Then
                    RV = "BRD"
                ElseIf s.StartsWith("58") Or s.StartsWith("958") Then
                    RV = "LIT"
                End If
            End If
            Return RV
        End Get
    End Property
    ''' <summary>
    ''' Each check re-reads the licence through LicAppTyp.
    ''' </summary>
    Public ReadOnly Property IsBridge As Boolean
        Get
            Return LicAppTyp = "BRD"
        End Get
    End Property
    Public ReadOnly Property IsLite As Boolean
        Get
            Return LicAppTyp = "LIT"
        End Get
    End Property
    ''' <summary>
    ''' Returns False without prompting when submission is disabled. Otherwise only a Yes answer
    ''' returns True, and DefaultButton2 makes No the Enter-key choice.
    ''' </summary>
    Public Function AcceptDec() As Boolean
        Dim ret As Boolean = True
        If Not My.Application.AdvSetting.AllowSubmission Then
            ret = False
        Else
            If MsgBox("When you submit this VAT information you are making a legal declaration that the information is true and complete. A false declaration can result in prosecution.  Do you wish to continue?", _
                      MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "   Submit VAT Returns") = MsgBoxResult.No Then ret = False
        End If
        Return ret
    End Function

End Module
