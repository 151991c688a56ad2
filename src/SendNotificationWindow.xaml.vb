' Gathers a recorder status-change notification from a WPF form and sends it to a notification
' server. Load must be called first: it builds the window, casts the factory's container to
' ERecordingNotification and makes a new package the DataContext, so the form's bindings write
' into it. The Send button then sets the message fields, fills the related user ids from the
' comma-separated text box, sends through NotificationConnector.Notify to the address from Load,
' and closes the window.
Imports System.Windows
Imports System.Windows.Controls
Imports DocuProNotificationModule

Public Class SendNotificationWindow
    Private _eRecordingNotification As ERecordingNotification
    Private _eRecordingNotificationPackage As ERecordNotificationPackage
    Private _notificationServerAddress As String
    Public ReadOnly Property ERecordingNotification As ERecordNotificationPackage
        Get
            Return _eRecordingNotificationPackage
        End Get
    End Property

    Public Sub Load(serverAddress As String)
        InitializeComponent()
        ' The cast fails with InvalidCastException if the factory's container for this type is not
        ' an ERecordingNotification.
        _eRecordingNotification = CType(MessageFactory.GetContainer(NotifyType.RecorderStatusChange), ERecordingNotification)
        _eRecordingNotificationPackage = New ERecordNotificationPackage
        _eRecordingNotification.Data = _eRecordingNotificationPackage
        DataContext = _eRecordingNotificationPackage
        _notificationServerAddress = serverAddress
    End Sub

    Private Sub SendButton_Click(sender As Object, e As RoutedEventArgs) Handles SendButton.Click
        Send()
        Close()
    End Sub

    Protected Sub Send()

        With _eRecordingNotification
            .Type = NotifyType.RecorderStatusChange
            .Message = "Test eRecord Status Change"
            ' This is the same package object that Load already attached, now with RelatedUserIds
            ' filled in.
            .Data = convertContextToPackage()
        End With
        NotificationConnector.Notify(_eRecordingNotification, _notificationServerAddress)
    End Sub

    Private Function convertContextToPackage() As Object
        Dim package = CType(DataContext, ERecordNotificationPackage)
        ' Each comma-separated piece is kept only if Int32.TryParse accepts it; "12,,abc,5" yields
        ' 12 and 5.
        Dim parseNumbers = RelatedUserIdsTextBox.Text.Split(CChar(","))
        Dim intNumbers As New List(Of Integer)
        For Each number In parseNumbers
            Dim parsednumber As Integer
            If Int32.TryParse(number, parsednumber) Then
                intNumbers.Add(parsednumber)
            End If
        Next

        ' Replaces any list from an earlier send, so only the ids now in the box are sent.
        package.RelatedUserIds = intNumbers
        Return package
    End Function
End Class
