''' <summary>
''' Holds one public integer Id and nothing more.
''' </summary>
Public NotInheritable Class PrimaryApplicant
    Public Id As Integer
End Class
