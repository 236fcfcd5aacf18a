Public NotInheritable Class CustomerRecord
    Public _primaryText As String = String.Empty
    Public _primaryNumber As Long
    Public _code As String = String.Empty
    Public _primaryDate As DateTime
    Public _secondaryNumber As Long
    Public _secondaryCode As String = String.Empty
    Public _secondaryDate As DateTime
    Public _note As String = String.Empty
End Class
