''' <summary>
''' Holds a Long id paired with a type string, nothing else.
''' </summary>
Public NotInheritable Class RelationPayload
    Public id As Long
    Public [type] As String
End Class
