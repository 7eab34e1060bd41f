Namespace My
    ''' <summary>
    ''' My.Settings: the settings designer's shortcut to MySettings.Default.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.PcReader.My.MySettings
            Get
                Return Global.PcReader.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
