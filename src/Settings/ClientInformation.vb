Imports CalroDor.Domain

Namespace Settings
    ''' <summary>
    ''' Represents the client's server connection and notification settings
    ''' </summary>
    ''' <remarks>
    ''' Because this object is in the settings object, it is automatically serialized
    ''' and deserialized.  If you add any new internal variables, they have to have
    ''' a property as well.
    ''' </remarks>
    Public Class ClientInformation
        Inherits Domain.AChangeable

        ' Used to build web url
        Private _brateNoServerPort As String = String.Empty
        Private _brateNoServerAddress As String = String.Empty
        ''' <summary>
        ''' Both notification settings start empty and are stored as free-form strings with no
        ''' checks.
        ''' </summary>
        Private _soundForERecording As String = String.Empty
        Private _toastForERecording As String = String.Empty

#Region "config value"
        Public Property DocuProServerAddress() As String
            Get
                Return _brateNoServerAddress
            End Get
            Set(ByVal value As String)
                ' These setters call no Notify, unlike the other settings classes, so listeners
                ' see no change; call SetToDirty when an edit must be saved.
                _brateNoServerAddress = value

            End Set
        End Property
        ''' <summary>
        ''' Port is a string with no check that it is numeric.
        ''' </summary>
        Public Property DocuProServerPort() As String
            Get
                Return _brateNoServerPort
            End Get

            Set(ByVal value As String)
                _brateNoServerPort = value

            End Set
        End Property
        Public Property ToastForERecording() As String
            Get
                Return _toastForERecording
            End Get
            Set(ByVal value As String)
                _toastForERecording = value
            End Set
        End Property
        Public Property SoundForERecording() As String
            Get
                Return _soundForERecording
            End Get
            Set(ByVal value As String)
                _soundForERecording = value
            End Set
        End Property

        ''' <summary>
        ''' Starts False; only SetToDirty sets it and nothing here clears it.
        ''' </summary>
        Private _isChanged As Boolean = False
#End Region
#Region "status"
        Public ReadOnly Property IsChanged() As Boolean
            Get
                Return _isChanged
            End Get
        End Property

        ''' <summary>
        ''' Marks the client config as changed since it was last saved.
        ''' </summary>
        Public Sub SetToDirty()
            _isChanged = True
        End Sub
#End Region
    End Class
End Namespace
