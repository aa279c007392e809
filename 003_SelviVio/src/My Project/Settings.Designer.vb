Namespace My

    ''' <summary>
    ''' The program's settings, read from SelviVio.exe.config (app.config).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' The ODBC connection string used when the program starts without an argument.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Dsn=OeeDemo_OEE;uid=oee;pwd=oee")> _
        Public ReadOnly Property ConnString() As String
            Get
                Return CType(Me("ConnString"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.SelviVio.My.MySettings
            Get
                Return Global.SelviVio.My.MySettings.Default
            End Get
        End Property

    End Module

End Namespace
