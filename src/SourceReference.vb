''' <summary>
''' Holds only an integer Id, with no behaviour of its own.
''' </summary>
Public NotInheritable Class SourceReference
    Public Id As Integer
End Class
