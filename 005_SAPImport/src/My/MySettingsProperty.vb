Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' My.Settings for this project. No setting is defined; MySettings.Designer.vb holds the class.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.SAPImport.My.MySettings
            Get
                Return Global.SAPImport.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
