Option Strict Off
Option Explicit On

Namespace My

    ''' <summary>
    ''' Gives My.Settings, the default instance of MySettings.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        ''' <summary>
        ''' The help keyword links this property to the My.Settings help topic, and the module's
        ''' HideModuleName attribute lets callers write My.Settings without naming this module.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.HomeButton.My.MySettings
            Get
                ' Reads the shared Default member on every access and keeps no copy here, so this
                ' property holds no state of its own.
                Return Global.HomeButton.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
