Namespace My

    ''' <summary>
    ''' The user's settings: Com_Selected is the serial port opened at start, saved when the window closes.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Com_Selected() As String
            Get
                Return CType(Me("Com_Selected"), String)
            End Get
            Set(value As String)
                Me("Com_Selected") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.Webcam_step_motor.My.MySettings
            Get
                Return Global.Webcam_step_motor.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
