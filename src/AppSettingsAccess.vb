<HideModuleName(), DebuggerNonUserCode()>
Friend Module AppSettingsAccess

    <Global.System.ComponentModel.Design.HelpKeyword("My.Settings")>
    Friend ReadOnly Property AppSettings() As My.MySettings
        Get
            Return My.MySettings.GetInstance()
        End Get
    End Property

End Module
