' Holds the e-recording submission settings that InformationFactory fills from the settings file
' and writes back to it. Every public string setter stores the value first and then calls the
' inherited Notify with that property's name. IsChanged is separate from these setters and moves
' only through SetToDirty.
Namespace Settings
Public Class SubmissionInformation
    Inherits Domain.AChangeable
    Private _package As XElement
    Private _pluginAddress As String = String.Empty
    Private _serviceUrl As String = String.Empty
    Private _basicServiceUrl As String = String.Empty
    Private _alternateServiceUrl As String = String.Empty
    Private _pluginPort As String = String.Empty
    Private _username As String = String.Empty
    Private _password As String = String.Empty
    Private _type As Domain.SubmissionType
    Private _version As Double = 0
    ''' <summary>
    ''' Set only by SetToDirty; no setter here changes it, and nothing in this class resets it to
    ''' False.
    ''' </summary>
    Private _isChanged As Boolean = False
    ''' <summary>
    ''' Unlike the other string fields, this one starts as Nothing, so VendorCode reads Nothing
    ''' until it is assigned.
    ''' </summary>
    Private _vendorCode As String

    Public Property ERecordingServiceURL As String
        Get
            Return _serviceUrl
        End Get
        Set(value As String)
            _serviceUrl = value
            ' The value is assigned before Notify runs, so anything reacting to the call and
            ' reading the property sees the new value.
            Notify("ERecordingServiceURL")
        End Set
    End Property

    Public Property ERecordingBasicServiceURL As String
        Get
            Return _basicServiceUrl
        End Get
        Set(value As String)
            _basicServiceUrl = value
            Notify("ERecordingBasicServiceURL")
        End Set
    End Property

    Public Property ERecordingAlternateServiceURL As String
        Get
            Return _alternateServiceUrl
        End Get
        Set(value As String)
            _alternateServiceUrl = value
            Notify("ERecordingAlternateServiceURL")
        End Set
    End Property

    Public Property ERecordingPluginAddress As String
        Get
            Return _pluginAddress
        End Get
        Set(value As String)
            _pluginAddress = value
            Notify("ERecordingPluginAddress")
        End Set
    End Property

    Public Property ERecordingPluginPort As String
        Get
            Return _pluginPort
        End Get
        Set(value As String)
            _pluginPort = value
            Notify("ERecordingPluginPort")
        End Set
    End Property

    Public Property Username As String
        Get
            Return _username
        End Get
        Set(value As String)
            _username = value
            Notify("Username")
        End Set
    End Property

    Public Property Password As String
        Get
            Return _password
        End Get
        Set(value As String)
            ' Holds plain text. InformationFactory decrypts the value on load and encrypts it only
            ' when writing the file.
            _password = value
            Notify("Password")
        End Set
    End Property

    Public Property VendorCode As String
        Get
            Return _vendorCode
        End Get
        Set(value As String)
            _vendorCode = value
            Notify("VendorCode")
        End Set
    End Property

    ''' <summary>
    ''' This setter raises no Notify. The value is written as the section's version attribute and is
    ''' read back on load.
    ''' </summary>
    Public Property Version As Double
        Get
            Return _version
        End Get
        Set(value As Double)
            _version = value
        End Set
    End Property

    Public ReadOnly Property IsChanged As Boolean
        Get
            Return _isChanged
        End Get
    End Property

    Public Sub SetToDirty()
        ' Marks the object dirty without calling Notify.
        _isChanged = True
    End Sub

    Private Property Package As XElement
        Get
            Return _package
        End Get
        Set(value As XElement)
            _package = value
            Notify("Package")
        End Set
    End Property

    Private Property Response As String

    Private Property Type As Domain.SubmissionType
        Get
            Return _type
        End Get
        Set(value As Domain.SubmissionType)
            _type = value
            ' The name passed is SubmissionType, not the property's own name, Type.
            Notify("SubmissionType")
        End Set
    End Property
End Class
End Namespace
