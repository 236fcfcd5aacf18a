''' <summary>
''' Holds only an integer Id, with no behaviour of its own.
''' </summary>
Public NotInheritable Class IntroducerPerson
    Public Id As Integer
End Class
