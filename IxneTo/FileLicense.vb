Imports Microsoft.Win32

''' <summary>
''' The licence kept for this computer in the current user's registry: the licence values under the
''' key SerialRegPath, the dates of Setting under its subkey named after the application (or add-in).
''' </summary>
Public Class FileLicense
    Inherits LicenseObject

    Public Overrides Property License(ByVal Key As String, Optional ByVal DefVal As String = "") As String
        Get
            Return ReadReg(SerialRegPath, Key, DefVal)
        End Get
        Set(value As String)
            WriteReg(SerialRegPath, Key, value)
        End Set
    End Property

    Public Overrides Property Setting(ByVal Name As String, ByVal AddIn As Boolean) As String
        Get
            Return ReadReg(SettingPath(AddIn), Name, "")
        End Get
        Set(value As String)
            WriteReg(SettingPath(AddIn), Name, value)
        End Set
    End Property

    Private Function SettingPath(ByVal AddIn As Boolean) As String
        Return SerialRegPath & "\" & If(AddIn, "AddIn.", "") & AppRef
    End Function

    Private Shared Function ReadReg(ByVal Pth As String, ByVal Name As String, ByVal DefVal As String) As String
        Using K As RegistryKey = Registry.CurrentUser.OpenSubKey(Pth)
            If K Is Nothing Then Return DefVal
            Return CStr(K.GetValue(Name, DefVal))
        End Using
    End Function

    Private Shared Sub WriteReg(ByVal Pth As String, ByVal Name As String, ByVal Value As String)
        Using K As RegistryKey = Registry.CurrentUser.CreateSubKey(Pth)
            K.SetValue(Name, If(Value, ""))
        End Using
    End Sub

End Class
