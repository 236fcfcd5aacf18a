''' <summary>
''' Wraps one list of ClientEntry values in the field particulier.
''' </summary>
Public NotInheritable Class PrivateApplicantGroup
    Public particulier As List(Of ClientEntry)
End Class
