''' <summary>
''' Checks IniSettings against a fresh temporary file that is deleted afterwards. It saves to two
''' sections and rewrites one key with differently cased section and key names, so the later value
''' replaces the first rather than adding a second entry. Reads must return each section's own
''' value, and the default for a missing key or file. It also checks that ShiftCharacterCodes turns
''' a password into different characters and that a second application restores it.
''' </summary>
Public Class IniSettingsTests
    <Fact>
    Public Sub SavedSettingIsReadBackAndMissingKeyGivesDefault()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ini")
        Try
            Assert.True(IniSettings.TrySaveSetting(file, "Database", "Server", "db01"))
            Assert.True(IniSettings.TrySaveSetting(file, "Other", "Server", "db02"))
            Assert.True(IniSettings.TrySaveSetting(file, "database", "SERVER", "db03"))
            Assert.True(IniSettings.TrySaveSetting(file, "Database", "Port", "5432"))

            Assert.Equal("db03", IniSettings.ReadSetting(file, "Database", "Server", "none"))
            Assert.Equal("db02", IniSettings.ReadSetting(file, "Other", "Server", "none"))
            Assert.Equal("5432", IniSettings.ReadSetting(file, "Database", "Port", "none"))
            Assert.Equal("none", IniSettings.ReadSetting(file, "Database", "User", "none"))
            Assert.Equal("none", IniSettings.ReadSetting(file & ".missing", "Database", "Server", "none"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ShiftCharacterCodesEncodesAndDecodesPasswords()
        Dim stored As String = IniSettings.ShiftCharacterCodes("geheim")

        Assert.Equal("çåèåéí", stored)
        Assert.Equal("geheim", IniSettings.ShiftCharacterCodes(stored))
    End Sub
End Class
