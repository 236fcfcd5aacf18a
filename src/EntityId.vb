''' <summary>
''' Holds one Long id, the element type GetAddresses returns for each address.
''' </summary>
Public NotInheritable Class EntityId
    Public id As Long
End Class
