''' <summary>
''' Holds a Path and a message string side by side, nothing more.
''' </summary>
Public NotInheritable Class ErrorDetails
    Public Path As String
    Public message As String
End Class
