''' <summary>
''' Holds a single public integer Id and nothing else.
''' </summary>
Public NotInheritable Class EntityReference
    Public Id As Integer
End Class
