''' <summary>
''' A name and type pair; LoadLink fills both through column aliases matched by name.
''' </summary>
Public NotInheritable Class NameKindPair
    Public Name As String
    Public [type] As String
End Class
