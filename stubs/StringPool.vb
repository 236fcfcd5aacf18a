' Stand-in for the program's pooled strings. The real pool hides the program's own texts from a
' reader; its contents are not part of this source and are not recovered here. This stand-in gives
' each entry as its key's text (-1662330768 reads as "-1662330768"), so every run shows which pooled
' string stands where, and numbers read from pooled defaults still convert.
Friend NotInheritable Class StringPool
    Public Shared Function GetString(ByVal key As Integer) As String
        Return key.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
