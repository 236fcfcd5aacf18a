''' <summary>
''' Holds a type string and a name string, with no behaviour.
''' </summary>
Public NotInheritable Class NameKindRecord
    Public [type] As String
    Public Name As String
End Class
