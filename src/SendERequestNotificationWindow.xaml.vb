' Gathers an eRequest status-change notification from a WPF form and sends it to a notification
' server. Load must run before anything else: it builds the window, gets the message container
' from MessageFactory and binds a new package as the DataContext, so the form's bound fields fill
' that package. Clicking Send completes the package from the user-id text, passes the notification
' to NotificationConnector.Notify with the address stored in Load, then closes the window.
Imports System.Windows
Imports System.Windows.Controls
Imports DocuProNotificationModule

Public Class SendERequestNotificationWindow
    Private _notification As ERequestNotification
    Private _notificationPackage As ERequestNotificationPackage
    Private _notificationServerAddress As String
    Public ReadOnly Property ERequestNotification As ERequestNotificationPackage
        Get
            Return _notificationPackage
        End Get
    End Property

    Public Sub Load(serverAddress As String)
        InitializeComponent()
        ' CType throws InvalidCastException if the factory returns a container of another type.
        _notification = CType(MessageFactory.GetContainer(NotifyType.eRequestStatusChange), ERequestNotification)
        _notificationPackage = New ERequestNotificationPackage
        _notification.Data = _notificationPackage
        DataContext = _notificationPackage
        _notificationServerAddress = serverAddress
    End Sub

    Private Sub SendButton_Click(sender As Object, e As RoutedEventArgs) Handles SendButton.Click
        ' Send runs before Close, so the text box is still readable when the ids are parsed.
        Send()
        Close()
    End Sub

    Protected Sub Send()
        With _notification
            .Type = NotifyType.eRequestStatusChange
            .Message = "Test eRequest Status Change"
            .Data = convertContextToPackage()
        End With
        NotificationConnector.Notify(_notification, _notificationServerAddress)
    End Sub

    Private Function convertContextToPackage() As Object
        Dim package = CType(DataContext, ERequestNotificationPackage)
        ' Entries that Integer.TryParse rejects are dropped without warning; for "3, x, 7" the
        ' list holds 3 and 7, and an empty box gives an empty list.
        Dim parseNumbers = RelatedUserIdsTextBox.Text.Split(CChar(","))
        Dim intNumbers As New List(Of Integer)
        For Each number In parseNumbers
            Dim parsednumber As Integer
            If Integer.TryParse(number, parsednumber) Then
                intNumbers.Add(parsednumber)
            End If
        Next

        package.RelatedUserIds = intNumbers
        Return package
    End Function
End Class
