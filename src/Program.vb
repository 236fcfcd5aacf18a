''' <summary>
''' Decodes the stored password, builds an exporter from settings, then dispatches on arguments:
''' none calls Run, one exports that dossier id, and '/all' plus a number calls ExportAllDossiers.
''' Any other argument shape does nothing.
''' </summary>
Module Program
    <STAThread>
    Sub Main(ByVal args As String())
        Dim password As String = IniSettings.ShiftCharacterCodes(My.Settings.Password)
        Dim exporter As New DossierExporter(My.Settings.ApiBaseUrl, My.Settings.Username, password)

        If args.Length = 0 Then
            exporter.Run()
        ElseIf args.Length = 1 Then
            exporter.ExportDossier(CLng(args(0)))
        ElseIf args.Length = 2 AndAlso args(0) = "/all" Then
            exporter.ExportAllDossiers(CLng(args(1)))
        End If
    End Sub
End Module
