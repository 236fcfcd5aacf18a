''' <summary>
''' Holds naam and type strings, which LoadFile fills from a bestand row.
''' </summary>
Public NotInheritable Class FilePayload
    Public naam As String
    Public [type] As String
End Class
