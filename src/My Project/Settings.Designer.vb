Namespace My

    ''' <summary>
    ''' The program's settings; the service URL points at this machine.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost/JALRIVIAService.asmx")>
        Public ReadOnly Property AuditManager_in_quanolin_www_JALRIVIAService() As String
            Get
                Return CType(Me("AuditManager_in_quanolin_www_JALRIVIAService"), String)
            End Get
        End Property
    End Class
End Namespace
