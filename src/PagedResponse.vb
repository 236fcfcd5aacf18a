''' <summary>
''' Wraps an _embedded validation result in one public field, with no methods.
''' </summary>
Public NotInheritable Class PagedResponse
    Public _embedded As ValidationResult
End Class
