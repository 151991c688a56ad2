' Keeps one process-wide log of notification entries in a shared SafeObservableCollection, which
' the shared constructor fills from LogMessageObserver.NewLogEntry. It also exposes commands to
' register with the notification server and to copy the log as text to the clipboard. Every
' instance reads the same shared Log, and CleanLog empties it only once it has grown large enough.
Imports System.ComponentModel
Imports System.Text

Namespace ViewModel

    Public Class NotificationServiceLogViewModel
        Implements INotifyPropertyChanged

        Private Shared _loggedEntries As Mvvm.SafeObservableCollection(Of DocuProNotificationClient.NotificationLogEntry)

        Public Shared Property Log As Mvvm.SafeObservableCollection(Of DocuProNotificationClient.NotificationLogEntry)
            Get
                ' Created lazily on first access, and its constructor captures
                ' Dispatcher.CurrentDispatcher, so whichever thread first reads Log becomes the
                ' thread that applies all later adds.
                If _loggedEntries Is Nothing Then _loggedEntries = New Mvvm.SafeObservableCollection(Of DocuProNotificationClient.NotificationLogEntry)()
                Return _loggedEntries
            End Get
            Private Set(value As Mvvm.SafeObservableCollection(Of DocuProNotificationClient.NotificationLogEntry))
                _loggedEntries = value
            End Set
        End Property

        ''' <summary>
        ''' Shared, so the shared log is subscribed once, however many views are made.
        ''' </summary>
        Shared Sub New()
            ' When the event fires on another thread, Add posts the insert to the collection's
            ' dispatcher, so the entry appears later rather than immediately.
            AddHandler DocuProNotificationClient.LogMessageObserver.NewLogEntry, Sub(s, e) Log.Add(e.Value)
        End Sub

        Public Shared Sub CleanLog()
            ' With 14 entries nothing happens; with 15 or more the whole log is cleared, not
            ' trimmed back.
            If Log.Count < 15 Then Return
            Log.Clear()
        End Sub

        Private _registerClient As Mvvm.RelayCommand
        Public ReadOnly Property RegisterClient As System.Windows.Input.ICommand
            Get
                ' Built on first get and cached, so every binding receives the same command
                ' instance.
                If _registerClient Is Nothing Then _registerClient = New Mvvm.RelayCommand(Sub() DocuProNotificationClient.modMain.RegisterWithDocuProServerNotification())
                Return _registerClient
            End Get
        End Property

        Private _copyToClipboard As Mvvm.RelayCommand
        Public ReadOnly Property CopyToClipboard As System.Windows.Input.ICommand
            Get
                If _copyToClipboard Is Nothing Then _copyToClipboard = New Mvvm.RelayCommand(AddressOf createTextFromLogEntries)
                Return _copyToClipboard
            End Get
        End Property

        Private Sub Notify(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub

        Private Sub createTextFromLogEntries()
            Dim logBuilder As New StringBuilder
            ' Enumerating Log walks a copy taken under the reader lock, so entries added during
            ' formatting are left out of this text.
            For Each entry In Log
                ' Each entry becomes a header line with its timestamp, a "Message:" line and a
                ' blank separator line.
                logBuilder.AppendFormat("----------------Following entry created on {0}--------------{1}", entry.EntryDateTime.ToString(), Environment.NewLine)
                logBuilder.AppendLine("Message: " + entry.Message)
                logBuilder.AppendLine("")
            Next
            System.Windows.Clipboard.SetText(logBuilder.ToString)
        End Sub

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    End Class

End Namespace
