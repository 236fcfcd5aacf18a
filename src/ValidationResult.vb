''' <summary>
''' Exposes one auto-implemented property holding an array of ErrorDetails.
''' </summary>
Public NotInheritable Class ValidationResult
    Public Property errors As ErrorDetails()
End Class
