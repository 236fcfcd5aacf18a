''' <summary>
''' Carries one integer Id; LoadLoanApplication builds these for the client and partner.
''' </summary>
Public NotInheritable Class Applicant
    Public Id As Integer
End Class
