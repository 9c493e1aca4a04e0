Namespace My

    ''' <summary>
    ''' User settings: whether and when the donation dialog was last shown.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property Donation() As Boolean
            Get
                Return CType(Me("Donation"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Donation") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute()> _
        Public Property ShowDate() As Date
            Get
                Return CType(Me("ShowDate"), Date)
            End Get
            Set(ByVal value As Date)
                Me("ShowDate") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.AIFPC.My.MySettings
            Get
                Return Global.AIFPC.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
