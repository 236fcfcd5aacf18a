Namespace My

    ''' <summary>
    ''' HideModuleName lets code write My.Settings directly, and every call returns the one shared
    ''' MySettings.Default instance.
    ''' </summary>
    <HideModuleName(), DebuggerNonUserCode()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeyword("My.Settings")>
        Friend ReadOnly Property Settings() As My.MySettings
            Get
                Return My.MySettings.Default
            End Get
        End Property

    End Module
End Namespace
