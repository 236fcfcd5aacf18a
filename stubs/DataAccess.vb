' Managed replacement for the Windows profile functions GetPrivateProfileString and
' WritePrivateProfileString, with the parameters that IniSettings passes. Sections and keys are
' matched without regard to case; a missing file, section or key gives the default and no error,
' and a write creates the file, section or key it needs.
Imports System.IO
Imports System.Text

Friend Module DataAccess
    Public Function GetPrivateProfileString(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByVal returned As StringBuilder, ByVal size As Integer, ByVal fileName As String) As Integer
        Dim value As String = defaultValue
        If File.Exists(fileName) Then
            Dim lines As String() = File.ReadAllLines(fileName)
            Dim index As Integer = FindKey(lines, section, key, Nothing)
            If index >= 0 Then value = lines(index).Substring(lines(index).IndexOf("="c) + 1).Trim()
        End If
        If value.Length > size - 1 Then value = value.Substring(0, size - 1)
        returned.Clear()
        returned.Append(value)
        Return value.Length
    End Function

    Public Function WritePrivateProfileString(ByVal section As String, ByVal key As String, ByVal value As String, ByVal fileName As String) As Boolean
        Dim lines As New List(Of String)
        If File.Exists(fileName) Then lines.AddRange(File.ReadAllLines(fileName))
        Dim sectionEnd As Integer
        Dim index As Integer = FindKey(lines.ToArray(), section, key, sectionEnd)
        If index >= 0 Then
            lines(index) = key & "=" & value
        ElseIf sectionEnd >= 0 Then
            lines.Insert(sectionEnd, key & "=" & value)
        Else
            lines.Add("[" & section & "]")
            lines.Add(key & "=" & value)
        End If
        File.WriteAllLines(fileName, lines)
        Return True
    End Function

    ' Gives the line of the key within the section, or -1. sectionEnd is where a new key of the
    ' section goes, or -1 when the section is missing.
    Private Function FindKey(ByVal lines As String(), ByVal section As String, ByVal key As String, ByRef sectionEnd As Integer) As Integer
        Dim inSection As Boolean = False
        sectionEnd = -1
        For i As Integer = 0 To lines.Length - 1
            Dim line As String = lines(i).Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso line.Contains("=") Then
                If String.Equals(line.Substring(0, line.IndexOf("="c)).Trim(), key, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
            If inSection AndAlso line.Length > 0 Then sectionEnd = i + 1
        Next
        Return -1
    End Function
End Module
