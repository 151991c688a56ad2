''' <summary>
''' Holds the client-side settings read from the ClientInformation section of the settings XML: the
''' server address and port plus two notification options, all kept as plain strings. Change
''' tracking is manual, because setting a property neither raises PropertyChanged nor sets
''' IsChanged.
''' </summary>
Public Class ClientInformation
    Inherits AChangeable

#Region "Private Properties"
    Private _brateNoServerPort As String = String.Empty
    Private _brateNoServerAddress As String = String.Empty
    Private _soundForERecording As String = String.Empty
    Private _toastForERecording As String = String.Empty
    Private _isChanged As Boolean = False
#End Region

#Region "Public Properties"
    Public Property BrateNoServerAddress() As String
        Get
            Return _brateNoServerAddress
        End Get
        Set(ByVal value As String)
            _brateNoServerAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text rather than a number, so any string from the XML is accepted without parsing.
    ''' </summary>
    Public Property BrateNoServerPort() As String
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

    Public ReadOnly Property IsChanged() As Boolean
        Get
            Return _isChanged
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The only way IsChanged becomes True; no member here sets it back to False, so once dirty the
    ''' object stays dirty.
    ''' </summary>
    Public Sub SetToDirty()
        _isChanged = True
    End Sub

End Class
