''' <summary>
''' Wraps an _embedded list and hands back its klantdossiers through GetDossiers.
''' </summary>
Public NotInheritable Class DossierList
    Public _embedded As CustomerFileList

    Public Function GetDossiers() As List(Of DossierRecord)
        Return _embedded.klantdossiers
    End Function
End Class
