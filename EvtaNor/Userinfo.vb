''' <summary>
''' Two data holders made only of public string fields for user details, with no behavior or
''' validation.
''' </summary>
Public Class NewUser
    Public userID As String
    Public userPwd As String
    Public VRN As String
    Public FirstRegDate As String
End Class
Public Class NewAUser
    Public userID As String
    Public userPwd As String
    Public userFullNamen As String
    Public emailAddress As String
    Public ARN As String
    Public groupID As String

End Class
