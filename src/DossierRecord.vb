''' <summary>
''' Holds one dossier's id, omschrijving and aanmaakdatum, the last kept as text.
''' </summary>
Public NotInheritable Class DossierRecord
    Public id As Long
    Public omschrijving As String
    Public aanmaakdatum As String
End Class
