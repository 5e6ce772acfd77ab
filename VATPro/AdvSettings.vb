Imports System.IO
Imports AlnoDor.AlnoDorClass

Class Encryptor
  Public Function EncryptString(ByVal V As String, ByVal Key As String) As String
    Dim ec As New Encryption
    EncryptString = ec.EncrpytData(V, Key)
  End Function

  Public Function DecryptString(ByVal V As String, ByVal Key As String) As String
    Dim ec As New Encryption
    DecryptString = ec.DecryptData(V, Key)
  End Function

  Public Function HashString(ByVal V As String, Optional ByVal Salt As String = "") As String
    Dim h As New System.Security.Cryptography.SHA512Managed
    Dim btData As Byte() = System.Text.Encoding.Default.GetBytes(V & Salt)
    Dim btResult As Byte() = h.ComputeHash(btData)
    Return System.Text.Encoding.Default.GetString(btResult)
  End Function

  ''' <summary>
  ''' Encryption turns a password into a 32-byte key and a 16-byte IV with Rfc2898DeriveBytes at its
  ''' default iteration count, using the IV field as the salt, then runs Rijndael over the UTF-16
  ''' bytes of the text.
  ''' </summary>
  Protected Class Encryption
    ' Placeholder salt; replace with the deployment's own value.
    Protected IV As Byte() = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13}
    Public Function EncrpytData(ByVal ClearText As String, ByVal Pwd As String) As String
      Dim btInput As Byte() = System.Text.Encoding.Unicode.GetBytes(ClearText)
      Dim p As New System.Security.Cryptography.Rfc2898DeriveBytes(Pwd, IV)
      ' The two GetBytes calls must stay in this order: the first 32 derived bytes become the key
      ' and the next 16 the IV, and DecryptData repeats the same order so one password always
      ' yields the same pair.
      Dim btEncrypted As Byte() = EncryptByte(btInput, p.GetBytes(32), p.GetBytes(16))
      EncrpytData = Convert.ToBase64String(btEncrypted)
    End Function

    Protected Function EncryptByte(ByVal ClearData As Byte(), ByVal Key As Byte(), ByVal IV As Byte()) As Byte()
      Dim ms As New MemoryStream
      ' Rijndael.Create defaults to a 128-bit block, CBC mode and PKCS7 padding, so a 10-character
      ' string (20 UTF-16 bytes) encrypts to 32 bytes before Base64.
      Dim alg As System.Security.Cryptography.Rijndael = System.Security.Cryptography.Rijndael.Create
      alg.Key = Key
      alg.IV = IV
      Dim cs As New System.Security.Cryptography.CryptoStream(ms, _
                  alg.CreateEncryptor(), _
                  System.Security.Cryptography.CryptoStreamMode.Write)
      cs.Write(ClearData, 0, ClearData.Length)
      cs.Close()   ' Need to do this to be ensure all is written.
      Dim encryptedData As Byte() = ms.ToArray
      Return encryptedData
    End Function

    Public Function DecryptData(ByVal CipherText As String, ByVal Pwd As String) As String
      ' Throws FormatException when CipherText is not valid Base64.
      Dim btInput As Byte() = Convert.FromBase64String(CipherText)
      Dim p As New System.Security.Cryptography.Rfc2898DeriveBytes(Pwd, IV)
      Dim btDecrypted As Byte() = DecryptByte(btInput, p.GetBytes(32), p.GetBytes(16))
      ' Decoding as UTF-16 mirrors the encoding used in EncrpytData.
      DecryptData = System.Text.Encoding.Unicode.GetString(btDecrypted)
    End Function

    Protected Function DecryptByte(ByVal CipherData As Byte(), ByVal Key As Byte(), ByVal IV As Byte()) As Byte()
      Dim ms As New System.IO.MemoryStream
      Dim alg As System.Security.Cryptography.Rijndael = System.Security.Cryptography.Rijndael.Create
      alg.Key = Key
      alg.IV = IV
      Dim cs As New System.Security.Cryptography.CryptoStream(ms, _
      alg.CreateDecryptor(), System.Security.Cryptography.CryptoStreamMode.Write)
      cs.Write(CipherData, 0, CipherData.Length)
      ' Padding is checked as the stream closes, so a wrong password or altered data typically
      ' raises CryptographicException here.
      cs.Close()   ' Need this to ensure data is written.
      Dim decryptedData As Byte() = ms.ToArray
      Return decryptedData
    End Function
  End Class
End Class


''' <summary>
''' AdvSettings keeps the admin and submission passwords, encrypted, under VATPRO/AdvancedSettings
''' in the user settings XML file, and asks for a password through CapPwd before an action when one
''' is stored.
''' </summary>
Class AdvSettings
  Protected m_AppRef As String
  Public Property AppRef As String
    Get
      AppRef = m_AppRef
    End Get
    Set(ByVal value As String)
      m_AppRef = value
    End Set
  End Property

  Public Sub New(ByVal fAppRef As String)
    m_AppRef = fAppRef
  End Sub

  ''' <summary>
  ''' Matching is case-insensitive, so "Adm" selects ADM; the ADM and SUB keys wrap m_AppRef, so a
  ''' value stored under one AppRef won't decrypt under another, and an unknown type returns "ERROR"
  ''' &amp; Typ.
  ''' </summary>
  Protected Function GetEncPwd(ByVal Typ As String) As String
    GetEncPwd = "ERROR" & Typ
    Select Case UCase(Typ)
      Case "ADM"
        Return "2A3" & m_AppRef & "8A0"
      Case "SUB"
        Return "S4B" & m_AppRef & "S6B"
      Case "HMRC"
        Return "HMRC-KEY-PLACEHOLDER"
    End Select
  End Function

  ''' <summary>
  ''' The comparison is against the freshly decrypted stored password; the method is handed to
  ''' CapPwd as its check callback.
  ''' </summary>
  Protected Function ValidAdminPassword(ByVal P As String) As Boolean
    ValidAdminPassword = (P = AdminPassword)
  End Function

  Protected Function ValidSubPassword(ByVal P As String) As Boolean
    ValidSubPassword = (P = SubmissionPassword)
  End Function

  ''' <summary>
  ''' Empty input gives empty output without encrypting, and StringDec does the same, so blank
  ''' values round-trip unchanged.
  ''' </summary>
  Public Function StringEnc(ByVal V As String) As String
    Dim e As Encryptor = New Encryptor
    If V <> "" Then
      StringEnc = e.EncryptString(V, GetEncPwd("HMRC"))
    Else
      StringEnc = ""
    End If
  End Function

  Public Function StringDec(ByVal V As String) As String
    Dim e As Encryptor = New Encryptor
    If V <> "" Then
      StringDec = e.DecryptString(V, GetEncPwd("HMRC"))
    Else
      StringDec = ""
    End If
  End Function

  ''' <summary>
  ''' Every call reloads the file from disk; a missing or malformed file yields an empty document,
  ''' which the Setting setter then rebuilds.
  ''' </summary>
  Protected Function SettingsDoc() As System.Xml.XmlDocument
    Dim SetDoc As New System.Xml.XmlDocument
    Try
      SetDoc.Load(Properties.UserSettingsFile)
    Catch ex As Exception
    End Try
    SettingsDoc = SetDoc
  End Function

  Protected Sub SaveSettingsDoc(ByVal Doc As Xml.XmlDocument)
    Try
      Doc.Save(Properties.UserSettingsFile)
    Catch ex As Exception

    End Try

  End Sub
  ''' <summary>
  ''' N is used both as an XPath step and as an element name, so it must be a valid XML name;
  ''' reading a missing node gives "".
  ''' </summary>
  Protected Default Property Setting(ByVal N As String) As String
    Get
      Dim Doc As Xml.XmlDocument = SettingsDoc()
      Dim vNode As Xml.XmlNode = Doc.SelectSingleNode("VATPRO/AdvancedSettings/" & N)
      If vNode Is Nothing Then
        Setting = ""
      Else
        Setting = vNode.InnerText
      End If
    End Get
    Set(ByVal value As String)
      Dim Doc As Xml.XmlDocument = SettingsDoc()
      Dim RootNode As Xml.XmlNode = Doc.SelectSingleNode("VATPRO")
      If RootNode Is Nothing Then
        ' A file whose root is some other element is cleared entirely before the VATPRO root is
        ' created, so its old content is lost.
        If Doc.DocumentElement IsNot Nothing Then Doc.RemoveAll()
        RootNode = Doc.CreateElement("VATPRO")
        Doc.AppendChild(RootNode)
      End If
      Dim ParentNode As Xml.XmlNode = RootNode.SelectSingleNode("AdvancedSettings")
      If ParentNode Is Nothing Then
        ParentNode = Doc.CreateElement("AdvancedSettings")
        RootNode.AppendChild(ParentNode)
      End If
      Dim Node As Xml.XmlNode = ParentNode.SelectSingleNode(N)
      If Node Is Nothing Then
        Node = Doc.CreateElement(N)
        ParentNode.AppendChild(Node)
      End If
      Node.InnerText = value
      ' Each assignment reloads and rewrites the whole file, and SaveSettingsDoc discards save
      ' errors, so the caller cannot tell whether the value was written.
      SaveSettingsDoc(Doc)
    End Set
  End Property

  Friend ReadOnly Property RequireAdminPassword As Boolean
    Get
      ' A stored value is enough to make this True; nothing is decrypted.
      RequireAdminPassword = (Setting("Adm") <> "")
    End Get
  End Property

  Friend ReadOnly Property RequireSubmissionPassword As Boolean
    Get
      RequireSubmissionPassword = (Setting("Sub") <> "")
    End Get
  End Property

  Friend Property AdminPassword As String
    Get
      AdminPassword = ""
      ' An empty stored value means no password, so decryption is skipped and "" is returned.
      Select Case Setting("Adm")
        Case ""
        Case Else
          Dim e As New Encryptor
          AdminPassword = e.DecryptString(Setting("Adm"), GetEncPwd("Adm"))
      End Select
    End Get
    Set(ByVal value As String)
      ' Assigning "" clears the requirement by storing an empty element rather than an encrypted
      ' empty string.
      If value = "" Then
        Setting("Adm") = ""
      Else
        Dim e As New Encryptor
        Dim s As String = e.EncryptString(value, GetEncPwd("Adm"))
        Setting("Adm") = s
      End If
    End Set
  End Property

  Friend Property SubmissionPassword As String
    Get
      SubmissionPassword = ""
      Select Case Setting("Sub")
        Case ""
        Case Else
          Dim e As New Encryptor
          SubmissionPassword = e.DecryptString(Setting("Sub"), GetEncPwd("Sub"))
      End Select
    End Get
    Set(ByVal value As String)
      If value = "" Then
        Setting("Sub") = ""
      Else
        Dim e As New Encryptor
        Dim s As String = e.EncryptString(value, GetEncPwd("Sub"))
        Setting("Sub") = s
      End If
    End Set
  End Property

  ''' <summary>
  ''' The result is False with no prompt when AppRef is empty, True with no prompt when no admin
  ''' password is stored, and otherwise whatever dlg.IsValidPassword holds after the modal dialog
  ''' closes.
  ''' </summary>
  Public Function AllowAdminAccess() As Boolean
    AllowAdminAccess = False
    If m_AppRef <> "" Then
      ' The stored value is decrypted here and again inside ValidAdminPassword on every check the
      ' dialog makes.
      If AdminPassword <> "" Then
        Dim dlg As New CapPwd
        dlg.CheckPassword = AddressOf ValidAdminPassword
        dlg.ShowDialog()
        If dlg.IsValidPassword Then
          AllowAdminAccess = True
        Else
          AllowAdminAccess = False
        End If
      Else
        AllowAdminAccess = True
      End If
    End If
  End Function

  ''' <summary>
  ''' This follows the same three-way flow as AllowAdminAccess, using the submission password and
  ''' ValidSubPassword.
  ''' </summary>
  Public Function AllowSubmission() As Boolean
    AllowSubmission = False
    If m_AppRef <> "" Then
      If SubmissionPassword <> "" Then
        Dim dlg As New CapPwd
        dlg.CheckPassword = AddressOf ValidSubPassword
        dlg.ShowDialog()
        If dlg.IsValidPassword Then
          AllowSubmission = True
        Else
          AllowSubmission = False
        End If
      Else
        AllowSubmission = True
      End If
    End If
  End Function
End Class
