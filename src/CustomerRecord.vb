''' <summary>
''' Filled by LoadCustomerRecord: a first row sets the person fields and a second row sets the
''' partner fields. Text fields start empty rather than Nothing.
''' </summary>
Public NotInheritable Class CustomerRecord
    Public _primaryText As String = String.Empty
    Public _personId As Long
    Public _lastName As String = String.Empty
    Public _birthDate As DateTime
    Public _partnerPersonId As Long
    Public _partnerLastName As String = String.Empty
    Public _partnerBirthDate As DateTime
    Public _note As String = String.Empty
End Class
