' Stand-in for the maker's notification libraries, which cannot be had here: notifications are
' sent to, and fetched from, the stand-in DocuPro server over HTTP.
Imports System.Threading
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports DocuProNotificationModule

Namespace DocuProNotificationModule
    Public Enum NotifyType
        Info
        RecorderStatusChange
        eRequestStatusChange
    End Enum

    Public Class NotificationContainer
        Public Property Type As NotifyType
        Public Property Message As String
        Public Property Data As Object
    End Class

    Public Class ERecordingNotification
        Inherits NotificationContainer
    End Class

    Public Class ERequestNotification
        Inherits NotificationContainer
    End Class

    Public Class ERecordNotificationPackage
        Public Property NotifyingServer As String
        Public Property CurrentStatusFriendlyName As String
        Public Property DocumentNumberPrefix As String
        Public Property DocumentNumberSuffix As String
        Public Property StartingDocNo As String
        Public Property EndingDocNo As String
        Public Property RelatedUserIds As New List(Of Integer)
    End Class

    Public Class ERequestNotificationPackage
        Public Property NotifyingServer As String
        Public Property CurrentStatusFriendlyName As String
        Public Property Name As String
        Public Property RelatedUserIds As New List(Of Integer)
    End Class

    Public Class MessageFactory
        Public Shared Function GetContainer(type As NotifyType) As NotificationContainer
            Select Case type
                Case NotifyType.RecorderStatusChange
                    Return New ERecordingNotification With {.Type = type}
                Case NotifyType.eRequestStatusChange
                    Return New ERequestNotification With {.Type = type}
                Case Else
                    Return New NotificationContainer With {.Type = type}
            End Select
        End Function
    End Class

    Public Class NotificationConnector
        ''' <summary>
        ''' Sends the notification to the server at address, given as "host:port".
        ''' </summary>
        Public Shared Sub Notify(container As NotificationContainer, address As String)
            Post(BaseAddress("http://" & address), "Notification", "Notify", NotificationXml.Write(container))
        End Sub
    End Class

    ''' <summary>
    ''' A notification travels as the XML of its container, the package in Data included.
    ''' </summary>
    Friend Module NotificationXml
        Private ReadOnly _serializer As New XmlSerializer(GetType(NotificationContainer),
            {GetType(ERecordingNotification), GetType(ERequestNotification), GetType(ERecordNotificationPackage), GetType(ERequestNotificationPackage)})

        Friend Function Write(container As NotificationContainer) As String
            Dim document As New XDocument
            Using writer = document.CreateWriter()
                _serializer.Serialize(writer, container)
            End Using
            Return document.Root.ToString()
        End Function

        Friend Function Read(element As XElement) As NotificationContainer
            Return CType(_serializer.Deserialize(element.CreateReader()), NotificationContainer)
        End Function
    End Module
End Namespace

Namespace DocuProNotificationClient
    Public Class cUser
        Public Property UserID As Integer
        Public Property UserName As String
    End Class

    Public Class DocuProEventArgs(Of T)
        Inherits EventArgs

        Public Sub New(value As T)
            Me.Value = value
        End Sub

        Public ReadOnly Property Value As T
    End Class

    ''' <summary>
    ''' Raises one event for each notification that reaches this user.
    ''' </summary>
    Public Class Notifier
        Public Event NotificationReceived As EventHandler(Of DocuProEventArgs(Of NotificationContainer))

        ''' <summary>
        ''' The alert provider attached last; attaching another one takes its place.
        ''' </summary>
        Friend Property AlertProvider As AlertProvider

        Friend Sub Raise(container As NotificationContainer)
            RaiseEvent NotificationReceived(Me, New DocuProEventArgs(Of NotificationContainer)(container))
        End Sub
    End Class

    Public Class NotificationLogEntry
        Public Property EntryDateTime As DateTime
        Public Property Message As String
    End Class

    Public Class LogMessageObserver
        Public Shared Event NewLogEntry As EventHandler(Of DocuProEventArgs(Of NotificationLogEntry))

        Friend Shared Sub Write(message As String)
            RaiseEvent NewLogEntry(Nothing, New DocuProEventArgs(Of NotificationLogEntry)(New NotificationLogEntry With {.EntryDateTime = DateTime.Now, .Message = message}))
        End Sub
    End Class

    Public Module modMain
        Public CurrentUser As cUser
        Public ReadOnly DocuProNotifier As New Notifier
        Friend LastManager As NotificationConnectionManager

        ''' <summary>
        ''' Registers again with the server last given to RegisterClient.
        ''' </summary>
        Public Sub RegisterWithDocuProServerNotification()
            If LastManager Is Nothing Then
                LogMessageObserver.Write("No DocuPro server has been given to register with.")
            Else
                LastManager.RegisterClient(LastManager.Address, LastManager.Port)
            End If
        End Sub
    End Module

    ''' <summary>
    ''' While registered, fetches the server's notifications for this client and passes on those
    ''' whose RelatedUserIds is empty or holds the current user, on the SynchronizationContext that
    ''' was current at RegisterClient.
    ''' </summary>
    Public Class NotificationConnectionManager
        Private _base As String
        Private _clientId As String
        Private _context As SynchronizationContext
        Private _stop As ManualResetEvent
        Private _poller As Thread

        Friend Property Address As String
        Friend Property Port As String

        ''' <summary>
        ''' The program holds one registration: the one made last, by this manager or another, ends first.
        ''' </summary>
        Public Sub RegisterClient(address As String, port As String)
            LastManager?.Unregister()
            Me.Address = address
            Me.Port = port
            _base = BaseAddress($"http://{address}:{port}")
            _clientId = Post(_base, "Notification", "Register", Nothing)
            _context = SynchronizationContext.Current
            _stop = New ManualResetEvent(False)
            _poller = New Thread(AddressOf poll) With {.IsBackground = True}
            _poller.Start()
            LastManager = Me
            LogMessageObserver.Write($"Registered with the DocuPro server at {address}:{port}.")
        End Sub

        Public Sub Notify(container As NotificationContainer)
            NotificationConnector.Notify(container, $"{Address}:{Port}")
        End Sub

        ''' <summary>
        ''' Nothing is passed on once this returns.
        ''' </summary>
        Public Sub Unregister()
            If _poller Is Nothing Then Return
            _stop.Set()
            _poller.Join()
            _poller = Nothing
            Post(_base, "Notification", "Unregister", Nothing, "clientId", _clientId)
        End Sub

        Private Sub poll()
            Do Until _stop.WaitOne(200)
                For Each element In XElement.Parse(Post(_base, "Notification", "Poll", Nothing, "clientId", _clientId)).Elements()
                    Dim container = NotificationXml.Read(element)
                    If reachesCurrentUser(container) Then
                        If _context Is Nothing Then deliver(container) Else _context.Post(AddressOf deliver, container)
                    End If
                Next
            Loop
        End Sub

        Private Shared Function reachesCurrentUser(container As NotificationContainer) As Boolean
            Dim eRecording = TryCast(container.Data, ERecordNotificationPackage)
            Dim eRequest = TryCast(container.Data, ERequestNotificationPackage)
            Dim userIds = If(eRecording?.RelatedUserIds, eRequest?.RelatedUserIds)
            Return userIds Is Nothing OrElse userIds.Count = 0 OrElse (CurrentUser IsNot Nothing AndAlso userIds.Contains(CurrentUser.UserID))
        End Function

        Private Shared Sub deliver(state As Object)
            Dim container = CType(state, NotificationContainer)
            DocuProNotifier.Raise(container)
            LogMessageObserver.Write(container.Message)
        End Sub
    End Class

    ''' <summary>
    ''' Turns each notification into a sound and a toast event, as its two settings say ("yes"
    ''' switches an alert on).
    ''' </summary>
    Public Class AlertProvider
        Private ReadOnly _showToast As Boolean
        Private ReadOnly _playSound As Boolean
        Private ReadOnly _enabled As Boolean

        Public Event SoundMessageReceived As EventHandler(Of DocuProEventArgs(Of AlertProvider))
        Public Event ToastMessageReceived As EventHandler(Of DocuProEventArgs(Of AlertProvider))

        Public Sub New(toastSetting As String, soundSetting As String, enabled As Boolean)
            _showToast = String.Equals(toastSetting?.Trim(), "yes", StringComparison.OrdinalIgnoreCase)
            _playSound = String.Equals(soundSetting?.Trim(), "yes", StringComparison.OrdinalIgnoreCase)
            _enabled = enabled
        End Sub

        Public ReadOnly Property ShouldPlaySound As Boolean
            Get
                Return _enabled AndAlso _playSound
            End Get
        End Property

        Public Property Toast As String

        Public Sub AttachEvent(notifier As Notifier)
            If notifier.AlertProvider IsNot Nothing Then RemoveHandler notifier.NotificationReceived, AddressOf notifier.AlertProvider.alert
            notifier.AlertProvider = Me
            AddHandler notifier.NotificationReceived, AddressOf alert
        End Sub

        Private Sub alert(sender As Object, e As DocuProEventArgs(Of NotificationContainer))
            If Not _enabled Then Return
            Toast = e.Value.Message
            If _playSound Then RaiseEvent SoundMessageReceived(Me, New DocuProEventArgs(Of AlertProvider)(Me))
            If _showToast Then RaiseEvent ToastMessageReceived(Me, New DocuProEventArgs(Of AlertProvider)(Me))
        End Sub
    End Class
End Namespace

Namespace Utilities.Networking
    Public Class IPNetworking
        ''' <summary>
        ''' Gives "ip:port" for the host's first IPv4 address.
        ''' </summary>
        Public Shared Function ResolveTCPServer(address As String, port As Integer) As String
            Dim ip = Net.Dns.GetHostAddresses(address).First(Function(candidate) candidate.AddressFamily = Net.Sockets.AddressFamily.InterNetwork)
            Return $"{ip}:{port}"
        End Function
    End Class
End Namespace
