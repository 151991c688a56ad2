Imports CalroDor.Domain

Namespace Settings
    ''' <summary>
    ''' Represents the data needed to connect to an ERequest portal plugin
    ''' </summary>
    ''' <remarks>
    ''' Because this object is in the settings object, it is automatically serialized
    ''' and deserialized.  If you add any new internal variables, they have to have
    ''' a property as well.
    ''' </remarks>
    Public Class ERequestSubmissionInformation
        Inherits Domain.AChangeable

        ' Used to build web url
        Private _pluginAddress As String = String.Empty
        ''' <summary>
        ''' String fields start empty rather than Nothing, so readers get an empty string before
        ''' anything is loaded.
        ''' </summary>
        Private _basicServiceUrl As String = String.Empty
        Private _pluginPort As String = String.Empty

        ' Used to authenticate
        Private _username As String = String.Empty
        Private _password As String = String.Empty

        ' Version of plugin we require to function
        Private _version As Double = 0.0

#Region "config value"
        ''' <summary>
        ''' Gets or sets the address of the e-request plugin endpoint.
        ''' </summary>
        Public Property ERequestBasicServiceURL() As String
            Get
                Return _basicServiceUrl
            End Get
            Set(ByVal value As String)
                _basicServiceUrl = value
                ' The Notify string must match the property name, so rename both together.
                Notify("ERequestBasicServiceURL")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the address of the e-request plugin endpoint.
        ''' </summary>
        Public Property ERequestPluginAddress() As String
            Get
                Return _pluginAddress
            End Get
            Set(ByVal value As String)
                _pluginAddress = value
                Notify("ERequestPluginAddress")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the port number used by the e-request plugin web service.
        ''' </summary>
        Public Property ERequestPluginPort() As String
            Get
                Return _pluginPort
            End Get
            Set(ByVal value As String)
                ' The port is kept as a string with no check that it is numeric.
                _pluginPort = value
                Notify("ERequestPluginPort")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the username used to authenticate against the plugin.
        ''' </summary>
        Public Property Username() As String
            Get
                Return _username
            End Get
            Set(ByVal value As String)
                _username = value
                Notify("Username")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the password used to connect to the plugin.
        ''' </summary>
        Public Property Password() As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
                Notify("Password")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the version of plugin to submit packages to.
        ''' </summary>
        Public Property Version() As Double
            Get
                Return _version
            End Get
            Set(ByVal value As Double)
                ' Unlike the other setters this one calls no Notify, so listeners are not told
                ' when Version changes.
                _version = value
            End Set
        End Property
#End Region

#Region "status"
        ''' <summary>
        ''' Setters notify but never set this; only SetToDirty makes it True, and nothing here
        ''' resets it.
        ''' </summary>
        Public ReadOnly Property IsChanged() As Boolean
            Get
                Return _isChanged
            End Get
        End Property

        ''' <summary>
        ''' Marks the eRequest config as changed since it was last saved.
        ''' </summary>
        Public Sub SetToDirty()
            ' Call after any edit that must be saved, since the setters do not do it.
            _isChanged = True
        End Sub

        Private _isChanged As Boolean = False
#End Region

    End Class
End Namespace
