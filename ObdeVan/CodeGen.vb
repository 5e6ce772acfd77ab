''' <summary>
''' Add-in activation codes. A code is bought for one installation: unpacked with that
''' installation's PIN it gives the reference of the add-in it activates.
''' </summary>
Module CodeGen

    ''' <summary>
    ''' The add-in reference that Code unpacks to with Pin, or "" when it unpacks to nothing. The
    ''' maker's packing scheme is not part of this program, so no code unpacks: every activation
    ''' code is refused and no add-in counts as installed.
    ''' </summary>
    Public Function Unpack(ByVal Pin As String, ByVal Code As String) As String
        Return ""
    End Function

End Module
