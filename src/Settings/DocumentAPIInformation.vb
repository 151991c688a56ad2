Imports CalroDor.Domain

Namespace Settings
    ''' <summary>
    ''' Represents the data needed to connect to the documentapi 
    ''' </summary>
    ''' <remarks>
    ''' Because this object is in the settings object, it is automatically serialized
    ''' and deserialized.  If you add any new internal variables, they have to have
    ''' a property as well.
    ''' </remarks>
    Public Class DocumentAPIInformation
        Inherits Domain.AChangeable

        ' Used to limit the amount of records returned by a search
        Private _maxRecords As Int32 = 500

        ' Used to build web url
        Private _brateNoServerAddress As String = String.Empty
        Private _documentAPIPort As String = String.Empty
        ''' <summary>
        ''' Unlike the other fields this one has no initializer, so it stays Nothing until set.
        ''' </summary>
        Private _documentWebAPIUri As String
#Region "config value"
        ''' <summary>
        ''' No range check: zero or negative values are stored as given. Defaults to 500.
        ''' </summary>
        Public Property MaxRecords As Int32
            Get
                Return _maxRecords
            End Get
            Set(value As Int32)
                _maxRecords = value
                ' The string passed to Notify must match the property name, so a rename needs both
                ' changed.
                Notify("MaxRecords")
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets the name of the brateNo server
        ''' </summary>
        Public Property DocuProServerAddress As String
            Get
                Return _brateNoServerAddress
            End Get
            Set(ByVal value As String)
                _brateNoServerAddress = value
                Notify("DocuProServerAddress")
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets the port number used by the document api web service.
        ''' </summary>
        Public Property DocumentAPIPort As String
            Get
                Return _documentAPIPort
            End Get
            Set(ByVal value As String)
                _documentAPIPort = value
                Notify("DocumentAPIPort")
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets the uri used to connect to documents web api.
        ''' </summary>
        Public Property DocumentWebAPIUri As String
            Get
                Return _documentWebAPIUri
            End Get
            Set(ByVal value As String)
                _documentWebAPIUri = value
                Notify("DocumentWebAPIUri")
            End Set
        End Property
        ''' <summary>
        ''' Gets or sets the username used to authenticate against the brateNo application.
        ''' </summary>
        Public Property Username As String
            Get
                Return _username
            End Get
            Set(ByVal value As String)
                _username = value
                Notify("Username")
            End Set
        End Property
        ''' <summary>
        ''' Backing field for Username, declared after its property; the remarks require each field
        ''' to keep such a property.
        ''' </summary>
        Private _username As String = String.Empty
        ''' <summary>
        ''' Gets or sets the password used to connect to the document api.
        ''' </summary>
        Public Property Password As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
                Notify("Password")
            End Set
        End Property
        Private _password As String = String.Empty
#End Region
#Region "status"
        ''' <summary>
        ''' Only SetToDirty changes this, and nothing in this class clears it; property setters
        ''' notify but leave it untouched.
        ''' </summary>
        Public ReadOnly Property IsChanged() As Boolean
            Get
                Return _isChanged
            End Get
        End Property
        ''' <summary>
        ''' Marks the document api config as changed since it was last saved.
        ''' </summary>
        Public Sub SetToDirty()
            _isChanged = True
        End Sub
        ''' <summary>
        ''' Declared without a public setter, so it is read only through IsChanged.
        ''' </summary>
        Private _isChanged As Boolean = False
#End Region
    End Class
End Namespace
