''' <summary>
''' Text fields filled by LoadPersonDetails. Because geboortedatum is a String, a date column
''' arrives as invariant-culture text.
''' </summary>
Public NotInheritable Class PersonDetails
    Public geslacht As String
    Public initialen As String
    Public titel As String
    Public voornaam As String
    Public tussenvoegsel As String
    Public achternaam As String
    Public SocialSecurityNumber As String
    Public geboortedatum As String
    Public burgerlijkestaat As String
End Class
