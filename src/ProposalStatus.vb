''' <summary>
''' Holds a single integer Id and no other field.
''' </summary>
Public NotInheritable Class ProposalStatus
    Public Id As Integer
End Class
