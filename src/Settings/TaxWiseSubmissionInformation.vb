Imports System.Xml.Linq
Imports CalroDor.Domain

Namespace Settings
    ''' <summary>
    ''' Represents the data needed to connect to a TaxWise portal plugin
    ''' </summary>
    ''' <remarks>
    ''' Because this object is in the settings object, it is automatically serialized
    ''' and deserialized.  If you add any new internal variables, they have to have
    ''' a property as well.
    ''' </remarks>
    Public Class TaxWiseSubmissionInformation
        Inherits Domain.AChangeable

        ' Used to build web url
        Private _package As XElement
        ''' <summary>
        ''' String fields start empty rather than Nothing; _package and _vendorCode have no
        ''' initializer and stay Nothing until set.
        ''' </summary>
        Private _pluginAddress As String = String.Empty
        Private _serviceUrl As String = String.Empty
        Private _basicServiceUrl As String = String.Empty
        Private _alternateServiceUrl As String = String.Empty
        Private _pluginPort As String = String.Empty

        ' Used to authenticate
        Private _username As String = String.Empty
        Private _password As String = String.Empty

        ' Version of plugin we require to function
        Private _version As Double = 0.0

        Private _vendorCode As String

#Region "config values"
        ''' <summary>
        ''' Gets or sets the address of the TaxWise plugin endpoint.
        ''' </summary>
        Public Property TaxWiseBasicServiceURL() As String
            Get
                Return _basicServiceUrl
            End Get
            Set(ByVal value As String)
                _basicServiceUrl = value
                ' The Notify string must match the property name exactly; rename both together.
                Notify("TaxWiseBasicServiceURL")
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets the address of the taxwise plugin endpoint.
        ''' </summary>
        Public Property TaxWisePluginAddress() As String
            Get
                Return _pluginAddress
            End Get
            Set(ByVal value As String)
                _pluginAddress = value
                Notify("TaxWisePluginAddress")
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the port number used by the taxwise plugin web service.
        ''' </summary>
        Public Property TaxWisePluginPort() As String
            Get
                Return _pluginPort
            End Get
            Set(ByVal value As String)
                ' Port is stored as any string; nothing checks it is numeric.
                _pluginPort = value
                Notify("TaxWisePluginPort")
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
                ' Calls no Notify, unlike the other setters, so listeners are not told of a
                ' Version change.
                _version = value
            End Set
        End Property
#End Region

#Region "status"
        ''' <summary>
        ''' Only SetToDirty sets this; setters notify but leave it False, and nothing here resets
        ''' it.
        ''' </summary>
        Public ReadOnly Property IsChanged() As Boolean
            Get
                Return _isChanged
            End Get
        End Property

        ''' <summary>
        ''' Marks the TaxWise config as changed since it was last saved.
        ''' </summary>
        Public Sub SetToDirty()
            _isChanged = True
        End Sub

        Private _isChanged As Boolean = False
#End Region

#Region "Settings"
        ''' <summary>
        ''' Private, so only code inside this class can read or set the package; setting it raises a
        ''' Package notification.
        ''' </summary>
        Private Property Package() As XElement
            Get
                Return _package
            End Get
            Set(value As XElement)
                _package = value
                Notify("Package")
            End Set
        End Property

        ''' <summary>
        ''' An auto-property: assigning it raises no notification and does not mark the object
        ''' changed.
        ''' </summary>
        Private Property Response() As String
#End Region

        Private Property Type() As SubmissionType
            Get
                Return _type
            End Get
            Set(value As SubmissionType)
                _type = value
                ' The notification name is SubmissionType, not the property name Type, so
                ' listeners must watch for that string.
                Notify("SubmissionType")
            End Set
        End Property
        Private _type As SubmissionType
    End Class
End Namespace
