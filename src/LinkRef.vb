''' <summary>
''' Declares no members, so an instance carries no data of its own.
''' </summary>
Public NotInheritable Class LinkRef
End Class
