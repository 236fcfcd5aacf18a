''' <summary>
''' Holds a single access_token string in one public field, nothing else.
''' </summary>
Public NotInheritable Class AccessToken
    Public access_token As String
End Class
