Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user-scoped application settings of Settings.settings; My.Settings.Save keeps them for
    ''' the next start.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DocumentAPIUser() As String
            Get
                Return CType(Me("DocumentAPIUser"), String)
            End Get
            Set(value As String)
                Me("DocumentAPIUser") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DocumentAPIPassword() As String
            Get
                Return CType(Me("DocumentAPIPassword"), String)
            End Get
            Set(value As String)
                Me("DocumentAPIPassword") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DocumentAPIServerAddress() As String
            Get
                Return CType(Me("DocumentAPIServerAddress"), String)
            End Get
            Set(value As String)
                Me("DocumentAPIServerAddress") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DocumentAPIPort() As String
            Get
                Return CType(Me("DocumentAPIPort"), String)
            End Get
            Set(value As String)
                Me("DocumentAPIPort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property DocumentWebAPIUri() As String
            Get
                Return CType(Me("DocumentWebAPIUri"), String)
            End Get
            Set(value As String)
                Me("DocumentWebAPIUri") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("500")>
        Public Property DocumentAPIMaxRecords() As Integer
            Get
                Return CType(Me("DocumentAPIMaxRecords"), Integer)
            End Get
            Set(value As Integer)
                Me("DocumentAPIMaxRecords") = value
            End Set
        End Property
    End Class

    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.CalroDor.My.MySettings
            Get
                Return Global.CalroDor.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
