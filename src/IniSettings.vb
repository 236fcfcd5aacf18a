Imports System.Text

Public NotInheritable Class IniSettings
    ''' <summary>
    ''' Reads key from section of fileName into a 500-character buffer. An empty default is passed
    ''' to the call, so a missing key and an empty value both come back as defaultValue.
    ''' </summary>
    Public Shared Function ReadSetting(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
        Dim value As String
        Dim buffer As New StringBuilder(500)

        DataAccess.GetPrivateProfileString(section, key, String.Empty, buffer, buffer.Capacity, fileName)

        value = buffer.ToString()
        If Len(value) = 0 Then value = defaultValue

        Return value
    End Function

    ''' <summary>
    ''' Returns False only when the write call throws. Its own result is not checked, so a write
    ''' that fails without throwing still gives True.
    ''' </summary>
    Public Shared Function TrySaveSetting(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal value As String) As Boolean
        Try
            DataAccess.WritePrivateProfileString(section, key, value, fileName)
            Return True

        Catch ex As Exception
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Moves each character's code across 128. Codes below 128 go up by 128 and codes above 128 go
    ''' down by 128, so 'A' (65) becomes 193 and a second pass turns 193 back into 65.
    ''' </summary>
    Public Shared Function ShiftCharacterCodes(ByVal as_InString As String) As String
        Dim shiftedCode As String = String.Empty
        Dim l_Length As Int32
        Dim i_Counter As Int32


        l_Length = Len(as_InString)
        For i_Counter = 1 To l_Length
            If Asc(Mid(as_InString, i_Counter, 1)) < 128 Then
                shiftedCode = Asc(Mid(as_InString, i_Counter, 1)) + 128
            ElseIf Asc(Mid(as_InString, i_Counter, 1)) > 128 Then
                shiftedCode = Asc(Mid(as_InString, i_Counter, 1)) - 128
            End If
            Mid(as_InString, i_Counter, 1) = Chr(shiftedCode)
        Next i_Counter

        ShiftCharacterCodes = as_InString

    End Function


End Class
