Imports LandaVioClass

''' <summary>
''' Encrypts and decrypts the Enc… columns with one key, given once. Built through the
''' GlobalProcs helpers Encrypt, Decrypt and EncryptDecimal, or called directly.
''' </summary>
Public Class Encryptor
    Protected m_Cipher As EncryptDecrypt

    Public Sub New(ByVal Key As String)
        m_Cipher = New EncryptDecrypt(Key)
    End Sub

    Public Function EncryptString(ByVal V As String) As String
        Return m_Cipher.EncryptData(V)
    End Function

    Public Function DecryptString(ByVal V As String) As String
        Return m_Cipher.DecryptData(V)
    End Function
End Class
