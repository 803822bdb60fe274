Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' HideModuleName lets callers write My.Settings instead of naming this module, and
    ''' DebuggerNonUserCode makes the debugger step over it.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module MySettingsProperty
        
        ''' <summary>
        ''' The property is read-only, so callers can change setting values on the returned object
        ''' but cannot replace the object itself.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.Syvoza.Detail.dtBons2.My.MySettings
            Get
                ' Every access returns the same shared MySettings.Default instance.
                Return Global.Syvoza.Detail.dtBons2.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
