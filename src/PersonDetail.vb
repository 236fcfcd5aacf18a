''' <summary>
''' Wraps an _embedded address list and hands back its adressen through GetAddresses.
''' </summary>
Public NotInheritable Class PersonDetail
    Public _embedded As AddressList

    Public Function GetAddresses() As List(Of EntityId)
        Return _embedded.adressen
    End Function
End Class
