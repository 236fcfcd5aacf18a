''' <summary>
''' Declares no members at all, so an instance carries no data.
''' </summary>
Public NotInheritable Class EmptyPayload
End Class
