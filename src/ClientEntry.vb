''' <summary>
''' Holds one client's id, achternaam and geboortedatum, as FetchClientPage's entries give them.
''' </summary>
Public NotInheritable Class ClientEntry
    Public id As Long
    Public achternaam As String
    Public geboortedatum As Date
End Class
