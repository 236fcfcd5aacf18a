''' <summary>
''' Holds database and API connection values in public fields. Configure sets only the four database
''' values together. No method here touches ApiUser, ApiPassword or ApiBaseUrl, so they must be
''' assigned directly.
''' </summary>
Public NotInheritable Class ConnectionSettings
    Public ApiUser As String
    Public ApiPassword As String
    Public Server As String
    Public Database As String
    Public User As String
    Public Password As String
    Public ApiBaseUrl As String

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
