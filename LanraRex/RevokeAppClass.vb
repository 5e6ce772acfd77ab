''' <summary>
''' Tools → Revoke License: shows frmUnLic for the licence handed in (the program's cLicence and
''' its PIN, licence and serial numbers) and tells whether the licence was revoked.
''' </summary>
Public Class RevokeAppClass

    Public CL As IxneTo.cLicence
    Public PinNo As String = ""
    Public LicNo As String = ""
    Public SerNo As String = ""

    Public Function RevokeLicense() As Boolean
        UnLic.CL = CL
        UnLic.PinNo = PinNo
        UnLic.LicNo = LicNo
        UnLic.SerNo = SerNo
        UnLic.Revoked = False
        Using F As New frmUnLic
            F.ShowDialog()
        End Using
        Return UnLic.Revoked
    End Function

End Class

''' <summary>What frmUnLic works on, handed in by RevokeAppClass; Revoked is set when the licence is revoked.</summary>
Friend Module UnLic
    Friend CL As IxneTo.cLicence
    Friend PinNo As String = ""
    Friend LicNo As String = ""
    Friend SerNo As String = ""
    Friend Revoked As Boolean
End Module
