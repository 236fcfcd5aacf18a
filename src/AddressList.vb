''' <summary>
''' Wraps a single list of EntityId values in the field adressen.
''' </summary>
Public NotInheritable Class AddressList
    Public adressen As List(Of EntityId)
End Class
