Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' The cipher of the encrypted database columns: AES (Rijndael) with a key and IV derived from the
''' password, text as UTF-16 and the result as Base64. The same password and text always give the
''' same cipher text, which the duplicate checks rely on, as they compare stored cipher text.
''' </summary>
Public Class EncryptDecrypt
    ' Placeholder salt; replace with the deployment's own value.
    Protected Shared ReadOnly Salt As Byte() = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13}
    Protected m_Key As Byte()
    Protected m_IV As Byte()

    ''' <summary>
    ''' The key is derived once here, as the derivation is slow and a list may decrypt many rows.
    ''' </summary>
    Public Sub New(ByVal Pwd As String)
        Dim p As New Rfc2898DeriveBytes(Pwd, Salt)
        m_Key = p.GetBytes(32)
        m_IV = p.GetBytes(16)
    End Sub

    Public Function EncryptData(ByVal ClearText As String) As String
        Dim btInput As Byte() = System.Text.Encoding.Unicode.GetBytes(ClearText)
        Return Convert.ToBase64String(Transform(btInput, True))
    End Function

    ''' <summary>
    ''' Text that is not Base64, or not made with this password, throws.
    ''' </summary>
    Public Function DecryptData(ByVal CipherText As String) As String
        Dim btInput As Byte() = Convert.FromBase64String(CipherText)
        Return System.Text.Encoding.Unicode.GetString(Transform(btInput, False))
    End Function

    Protected Function Transform(ByVal Data As Byte(), ByVal Encrypt As Boolean) As Byte()
        Dim ms As New MemoryStream
        Dim alg As Rijndael = Rijndael.Create
        alg.Key = m_Key
        alg.IV = m_IV
        Dim cs As New CryptoStream(ms, If(Encrypt, alg.CreateEncryptor(), alg.CreateDecryptor()), CryptoStreamMode.Write)
        cs.Write(Data, 0, Data.Length)
        cs.Close()   ' Closing writes the final block.
        Return ms.ToArray
    End Function
End Class
