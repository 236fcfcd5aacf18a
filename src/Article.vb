''' <summary>
''' Holds a single public integer Id and carries no other data.
''' </summary>
Public NotInheritable Class Article
    Public Id As Integer
End Class
