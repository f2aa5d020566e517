Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The project's settings (My Project\Settings.settings).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared ReadOnly defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>The label printed before the invoice number.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("شماره: ")>
        Public Property FactorSerial() As String
            Get
                Return CType(Me("FactorSerial"), String)
            End Get
            Set(value As String)
                Me("FactorSerial") = value
            End Set
        End Property
    End Class

    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.AccWin.AccReports.My.MySettings
            Get
                Return Global.AccWin.AccReports.My.MySettings.Default
            End Get
        End Property
    End Module

End Namespace
