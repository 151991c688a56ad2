Imports System.Threading
Imports DocuProNotificationClient
Imports DocuProNotificationModule
Imports Xunit

''' <summary>
''' The Client tab's notification jobs, through the library calls that MainWindow and the Send
''' windows make. Notifications are raised through the SynchronizationContext of the thread that
''' registered: here the test's own, which the test runs as the WPF thread would.
''' </summary>
<Collection("Server")>
Public Class NotificationTests
    ''' <summary>
    ''' The collection's shared fixture; its Port is the one both register and the direct
    ''' NotificationConnector calls point at.
    ''' </summary>
    Private ReadOnly _server As ServerFixture
    ''' <summary>
    ''' Each test instance gets its own context, so work posted during one test is never pumped by
    ''' another.
    ''' </summary>
    Private ReadOnly _thread As New TestThreadContext

    Public Sub New(server As ServerFixture)
        _server = server
        ' The context must be current before register runs, because notifications are raised
        ' through the context of the registering thread; registering first would capture whatever
        ' context was current then.
        SynchronizationContext.SetSynchronizationContext(_thread)
    End Sub

    ''' <summary>
    ''' Queues what is posted to it until the test runs it on its own thread.
    ''' </summary>
    Private Class TestThreadContext
        Inherits SynchronizationContext
        ''' <summary>
        ''' A BlockingCollection lets Post add work from any thread while pumpUntil takes it, with a
        ''' timeout, on the test thread.
        ''' </summary>
        Public ReadOnly Queue As New Concurrent.BlockingCollection(Of Action)

        ''' <summary>
        ''' Post only queues the callback, so handlers run on the test thread, in posting order, and
        ''' only while pumpUntil is running.
        ''' </summary>
        Public Overrides Sub Post(callback As SendOrPostCallback, state As Object)
            Queue.Add(Sub() callback(state))
        End Sub
    End Class

    ''' <summary>
    ''' Runs queued callbacks one at a time until the condition holds or the deadline passes; each
    ''' empty TryTake waits up to 20 ms, so the default 5 seconds allows about 250 empty waits
    ''' before giving up.
    ''' </summary>
    Private Function pumpUntil(condition As Func(Of Boolean), Optional seconds As Double = 5) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        Dim work As Action = Nothing
        Do Until condition() OrElse Date.Now > deadline
            If _thread.Queue.TryTake(work, 20) Then work()
        Loop
        ' The condition is checked again rather than trusting why the loop ended, so work done
        ' just before the deadline still counts; callers that ignore the result use the call only
        ' to drain posted work.
        Return condition()
    End Function

    ''' <summary>
    ''' Each call makes a separate registration on the fixture's port; the caller owns it and must
    ''' call Unregister.
    ''' </summary>
    Private Function register() As NotificationConnectionManager
        Dim manager As New NotificationConnectionManager
        manager.RegisterClient("127.0.0.1", CStr(_server.Port))
        Return manager
    End Function

    ''' <summary>
    ''' With no user ids the package carries an empty list, which
    ''' StatusNotificationReachesOnlyTheListedUsers expects to reach every user.
    ''' </summary>
    Private Shared Function statusChange(message As String, ParamArray userIds As Integer()) As NotificationContainer
        Dim notification = MessageFactory.GetContainer(NotifyType.RecorderStatusChange)
        notification.Message = message
        notification.Data = New ERecordNotificationPackage With {.CurrentStatusFriendlyName = "Recorded", .RelatedUserIds = userIds.ToList()}
        Return notification
    End Function

    <Fact>
    Public Sub TextNotificationArrivesInTheLogAndAsAlertsAsTheSettingsSay()
        modMain.CurrentUser = New cUser With {.UserID = 1, .UserName = "demouser"}
        ' Log is read through the type, so both views share one log, and the Single assertion
        ' below requires each message to be logged once even with two views open.
        Dim logViews = {New ViewModel.NotificationServiceLogViewModel, New ViewModel.NotificationServiceLogViewModel}
        Dim log = ViewModel.NotificationServiceLogViewModel.Log
        Dim manager = register()
        Dim sounds As New List(Of String)
        Dim toasts As New List(Of String)
        Dim providers = {New AlertProvider("yes", "yes", True), New AlertProvider("yes", "no", True)}
        Dim messages = {"Counter closes at noon", "Counter opens at one"}
        For i = 0 To 1
            providers(i).AttachEvent(modMain.DocuProNotifier)
            ' Only the sound event checks ShouldPlaySound; the expected lists at the end show that
            ' the first provider's settings give a sound and the second's do not, while both
            ' messages give a toast.
            AddHandler providers(i).SoundMessageReceived, Sub(s, e) If e.Value.ShouldPlaySound Then sounds.Add(e.Value.Toast)
            AddHandler providers(i).ToastMessageReceived, Sub(s, e) toasts.Add(e.Value.Toast)
            Dim notify = MessageFactory.GetContainer(NotifyType.Info)
            notify.Type = NotifyType.Info
            notify.Message = messages(i)
            manager.Notify(notify)
            ' The message only reaches the log once pumpUntil runs the posted callback, so
            ' asserting without pumping would fail.
            Assert.True(pumpUntil(Function() log.Any(Function(entry) entry.Message = notify.Message)))
            Assert.Single(log, Function(entry) entry.Message = notify.Message)
        Next
        manager.Unregister()
        Assert.Equal({"Counter closes at noon"}, sounds)
        Assert.Equal(messages, toasts)
    End Sub

    ''' <summary>
    ''' The log is read on other threads while the window's thread writes to it.
    ''' </summary>
    <Fact>
    Public Sub LogStaysOpenToOtherThreadsAfterACallWithABadIndex()
        Dim log As New ViewModel.Mvvm.SafeObservableCollection(Of String)
        log.Add("Registered")
        ' With one item, index 1 is already out of range.
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() log(1))
        ' A read on another thread must finish within 2 seconds after the failed call; Wait
        ' returning False fails the test instead of hanging it.
        Assert.True(Tasks.Task.Run(Sub() log.CopyTo(New String(0) {}, 0)).Wait(2000))
        ' Valid insert positions here are 0 and 1, so 5 throws.
        Assert.Throws(Of ArgumentOutOfRangeException)(Sub() log.Insert(5, "Unregistered"))
        Assert.True(Tasks.Task.Run(Function() log.Count).Wait(2000))
    End Sub

    <Fact>
    Public Sub StatusNotificationReachesOnlyTheListedUsers()
        ' User 7 is listed in the first package, not in the second, and the third lists nobody.
        modMain.CurrentUser = New cUser With {.UserID = 7, .UserName = "clerk"}
        Dim manager = register()
        Dim received As New List(Of String)
        Dim handler As EventHandler(Of DocuProEventArgs(Of NotificationContainer)) = Sub(s, e) received.Add(e.Value.Message)
        AddHandler modMain.DocuProNotifier.NotificationReceived, handler
        ' The connector is given a resolved address here and a plain host:port string in
        ' NothingArrivesAfterUnregister.
        Dim address = Utilities.Networking.IPNetworking.ResolveTCPServer("localhost", _server.Port)
        NotificationConnector.Notify(statusChange("for 3 and 7", 3, 7), address)
        NotificationConnector.Notify(statusChange("for 3", 3), address)
        NotificationConnector.Notify(statusChange("for everyone"), address)
        ' The expected order in the final assertion assumes packages arrive in the order they were
        ' sent.
        pumpUntil(Function() received.Contains("for everyone"))
        ' DocuProNotifier lives on modMain and outlives the test, so the handler is removed before
        ' the next test sends anything.
        RemoveHandler modMain.DocuProNotifier.NotificationReceived, handler
        manager.Unregister()
        Assert.Equal({"for 3 and 7", "for everyone"}, received)
    End Sub

    <Fact>
    Public Sub NothingArrivesAfterUnregister()
        modMain.CurrentUser = New cUser With {.UserID = 1, .UserName = "demouser"}
        Dim leaving = register()
        ' Two registrations are made so that the one left active shows delivery still works while
        ' the unregistered one receives nothing.
        Dim staying = register()
        leaving.Unregister()
        Dim received = 0
        Dim handler As EventHandler(Of DocuProEventArgs(Of NotificationContainer)) = Sub(s, e) received += 1
        AddHandler modMain.DocuProNotifier.NotificationReceived, handler
        NotificationConnector.Notify(statusChange("after unregister"), $"127.0.0.1:{_server.Port}")
        pumpUntil(Function() received = 1)
        ' A half-second pump gives a delivery to the unregistered client time to show up as a
        ' second count.
        pumpUntil(Function() received > 1, 0.5)
        RemoveHandler modMain.DocuProNotifier.NotificationReceived, handler
        staying.Unregister()
        Assert.Equal(1, received)
    End Sub
End Class
