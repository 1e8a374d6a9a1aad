Namespace My

    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=127.0.0.1,1433;Initial Catalog=escolar;User ID=escolar;Password=escolar")>
        Public ReadOnly Property escolarConnectionString() As String
            Get
                Return CType(Me("escolarConnectionString"), String)
            End Get
        End Property

        ''' <summary>
        ''' Replaces escolarConnectionString with the caller's connection string.
        ''' </summary>
        Public WriteOnly Property ChangeConnectionString() As String
            Set(ByVal value As String)
                Me("escolarConnectionString") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.Inserta_Kardex_Directo.My.MySettings
            Get
                Return Global.Inserta_Kardex_Directo.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
