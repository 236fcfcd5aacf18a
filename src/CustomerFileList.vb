''' <summary>
''' Wraps one list of DossierRecord entries in the field klantdossiers.
''' </summary>
Public NotInheritable Class CustomerFileList
    Public klantdossiers As List(Of DossierRecord)
End Class
