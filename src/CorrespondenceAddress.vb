''' <summary>
''' Carries one integer Id; LoadLoanApplication sets it from partyId.
''' </summary>
Public NotInheritable Class CorrespondenceAddress
    Public Id As Integer
End Class
