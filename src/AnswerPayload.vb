''' <summary>
''' Holds two public strings, naam and type, with no behaviour of its own.
''' </summary>
Public NotInheritable Class AnswerPayload
    Public naam As String
    Public [type] As String
End Class
