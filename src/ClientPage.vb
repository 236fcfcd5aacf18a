''' <summary>
''' Wraps an _embedded group and hands back its particulier list through GetClients.
''' </summary>
Public NotInheritable Class ClientPage
    Public _embedded As PrivateApplicantGroup

    Public Function GetClients() As List(Of ClientEntry)
        Return _embedded.particulier
    End Function
End Class
