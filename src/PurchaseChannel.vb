''' <summary>
''' Holds one public integer Id with nothing else declared.
''' </summary>
Public NotInheritable Class PurchaseChannel
    Public Id As Integer
End Class
