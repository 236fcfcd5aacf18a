''' <summary>
''' Holds only an omschrijving string, which LoadDossierSummary fills from the application row.
''' </summary>
Public NotInheritable Class DossierSummary
    Public omschrijving As String
End Class
