''' <summary>
''' Holds a single public integer Id with no other members.
''' </summary>
Public NotInheritable Class Organisation
    Public Id As Integer
End Class
