Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' My.Settings of Easy.Win, which MySettings.Designer.vb uses to save the settings on exit.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.Easy.Win.My.MySettings
            Get
                Return Global.Easy.Win.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
