''' <summary>
''' Holds an address as four public strings, which LoadAddress fills from an adres row.
''' </summary>
Public NotInheritable Class Address
    Public straat As String
    Public huisnummer As String
    Public postcode As String
    Public woonplaats As String
End Class
