Public NotInheritable Class ConnectionSettings
    Public Name As String
    Public Host As String
    Public Server As String
    Public Database As String
    Public User As String
    Public Password As String
    Public Port As String

#Region "Constructor"
    Public Sub New()
    End Sub
#End Region
#Region "Public methodes"
    Public Sub Configure(ByVal pServer As String, ByVal pDatabase As String, ByVal pUser As String, ByVal pPassword As String)
        Server = pServer
        Database = pDatabase
        User = pUser
        Password = pPassword
    End Sub
#End Region
End Class
