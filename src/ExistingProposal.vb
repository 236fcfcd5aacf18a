''' <summary>
''' Carries one integer Id; LoadLoanApplication sets it from caseId.
''' </summary>
Public NotInheritable Class ExistingProposal
    Public Id As Integer
End Class
