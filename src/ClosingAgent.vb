''' <summary>
''' Holds one public integer Id and declares nothing else.
''' </summary>
Public NotInheritable Class ClosingAgent
    Public Id As Integer
End Class
