Imports System.Text

Public NotInheritable Class IniSettings
    Public Shared Function ReadSetting(ByVal pstr_Input As String, ByVal pstr_key As String, ByVal pstr_CryptoInit As String, ByVal id_field As String) As String
        Dim i_Buffer As Int32
        Dim System_String As String
        Dim Out_String As New StringBuilder(500)

        i_Buffer = DataAccess.GetPrivateProfileString(pstr_key, pstr_CryptoInit, String.Empty, Out_String, Out_String.Capacity, pstr_Input)

        System_String = Out_String.ToString()
        If Len(System_String) = 0 Then System_String = id_field

        Return System_String
    End Function

    Public Shared Function TrySaveSetting(ByVal pstr_Input As String, ByVal pstr_key As String, ByVal pstr_CryptoInit As String, ByVal id_field As String) As Boolean
        Try
            DataAccess.WritePrivateProfileString(pstr_key, pstr_CryptoInit, id_field, pstr_Input)
            Return True

        Catch ex As Exception
            Return False

        End Try
    End Function

    Public Shared Function ShiftCharacterCodes(ByVal as_InString As String) As String
        Dim ls_OutString As String = String.Empty
        Dim l_Length As Int32
        Dim i_Counter As Int32


        l_Length = Len(as_InString)
        For i_Counter = 1 To l_Length
            If Asc(Mid(as_InString, i_Counter, 1)) < 128 Then
                ls_OutString = Asc(Mid(as_InString, i_Counter, 1)) + 128
            ElseIf Asc(Mid(as_InString, i_Counter, 1)) > 128 Then
                ls_OutString = Asc(Mid(as_InString, i_Counter, 1)) - 128
            End If
            Mid(as_InString, i_Counter, 1) = Chr(ls_OutString)
        Next i_Counter

        ShiftCharacterCodes = as_InString

    End Function


End Class
