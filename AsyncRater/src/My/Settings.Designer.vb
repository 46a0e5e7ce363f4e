Namespace My

    ''' <summary>
    ''' The application settings. A host's .config can override the rating service's address in its
    ''' applicationSettings section.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl), _
         Global.System.Configuration.DefaultSettingValueAttribute("http://localhost:8731/RenvarexRaterService.asmx")> _
        Public ReadOnly Property AsyncRater_RenvarexRaterService_RenvarexRaterService() As String
            Get
                Return CType(Me("AsyncRater_RenvarexRaterService_RenvarexRaterService"), String)
            End Get
        End Property
    End Class

End Namespace
