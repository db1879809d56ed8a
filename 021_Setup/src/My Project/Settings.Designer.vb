' My.Settings of the setup program: what InstallForm reads (TargetDir, IsTargetDirReadonly).
Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Folder the setup proposes; [WindowsVolume] is replaced by the SystemDrive variable.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("[WindowsVolume]\GartaNia")> _
        Public ReadOnly Property TargetDir() As String
            Get
                Return CType(Me("TargetDir"), String)
            End Get
        End Property

        ''' <summary>
        ''' True locks the folder text box and the Browse button.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public ReadOnly Property IsTargetDirReadonly() As Boolean
            Get
                Return CType(Me("IsTargetDirReadonly"), Boolean)
            End Get
        End Property

    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.Setup.My.MySettings
            Get
                Return Global.Setup.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
