''' <summary>
''' Holds a single public integer Id and no other field.
''' </summary>
Public NotInheritable Class FileOwner
    Public Id As Integer
End Class
