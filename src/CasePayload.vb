''' <summary>
''' Holds a single public naam string and carries no other data.
''' </summary>
Public NotInheritable Class CasePayload
    Public naam As String
End Class
