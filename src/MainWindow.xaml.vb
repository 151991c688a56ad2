' Serves as the main test window: it edits connection settings, drives notification sending and
' listening, and runs document API queries. Settings are loaded once in the Loaded handler into
' _localInformation, which nearly every button handler reads, so those handlers depend on Loaded
' having run first. Each settings dialog is opened without blocking and pushes its edits straight
' into the matching panel through an event. Document API requests are gathered from the controls
' on the UI thread, run on a BackgroundWorker whose DoWork picks a method by the selected action,
' and come back through WorkerCompleted, which shows either the formatted XML or an error message.
Imports System.Windows
Imports System.Windows.Controls
Imports DocuPro.Common.Events.Args
Imports CalroDor.ViewModel
Imports DocuProNotificationClient

''' <summary>
''' Owns the dialogs, notification objects and worker that the handlers below share. The dialog
''' fields hold only the most recently opened dialog of each kind.
''' </summary>
Class MainWindow
    ''' <summary>
    ''' Stays Nothing until MainWindow_Loaded fills it; every handler that reads settings
    ''' dereferences it without a check.
    ''' </summary>
    Private _localInformation As  Settings.LocalInformation = Nothing
    Private _submissionDialog As  SubmissionInformationDialog
    Private _eRequestSubmissionDialog As  ERequestSubmissionInformationDialog
    Private _taxWiseSubmissionDialog As  TaxWiseSubmissionInformationDialog
    Private _clientDialog As  ClientInformationDialog
    Private _documentAPIDialog As  DocumentAPIInformationDialog
    ''' <summary>
    ''' Created anew on each connect; it is not cleared on disconnect, so a non-Nothing value only
    ''' means a connect happened at some point.
    ''' </summary>
    Private _notificationServiceManager As  NotificationConnectionManager
    Private _alertProvider As  AlertProvider
    ''' <summary>
    ''' Tray icon used for alert balloons; created on connect and disposed when the window closes.
    ''' </summary>
    Private _myNotification As System.Windows.Forms.NotifyIcon
    Private _documentAPIPluginValidator As DocumentAPIPortal.DocumentWebAPIAuthenticationValidator
    Private _documentAPIBackgroundWorker As System.ComponentModel.BackgroundWorker
    Private WithEvents _alertPlayer As New System.Windows.Media.MediaPlayer

    ''' <summary>
    ''' Each click builds a new dialog over the current TaxWise settings and wires its change event
    ''' to the TaxWise panel. Show is non-blocking, so several dialogs can be open at once and the
    ''' field keeps only the last.
    ''' </summary>
    Private Sub TaxWiseSubmissionDialogButton_Click(sender As Object, e As RoutedEventArgs) Handles TaxWiseSubmissionDialogButton.Click
        _taxWiseSubmissionDialog = New TaxWiseSubmissionInformationDialog(_localInformation.TaxWiseSubmissionInformation)
        AddHandler  _taxWiseSubmissionDialog.OnSubmissionInformationChanged, AddressOf TaxWiseControl.SetSubmissionInfo
        _taxWiseSubmissionDialog.Owner = Me
        _taxWiseSubmissionDialog.Show()
    End Sub
    ''' <summary>
    ''' Same pattern as the TaxWise button, feeding changes to the eRequests panel.
    ''' </summary>
    Private Sub ERequestSubmissionDialogButton_Click(sender As Object, e As RoutedEventArgs) Handles ERequestSubmissionDialogButton.Click
        _eRequestSubmissionDialog = New ERequestSubmissionInformationDialog(_localInformation.ERequestSubmissionInformation)
        AddHandler  _eRequestSubmissionDialog.OnSubmissionInformationChanged, AddressOf eRequestsControl.SetSubmissionInfo
        _eRequestSubmissionDialog.Owner = Me
        _eRequestSubmissionDialog.Show()
    End Sub
    ''' <summary>
    ''' Same pattern, feeding the eRecording panel; the Alt key shortcut in MainWindow_KeyDown also
    ''' lands here.
    ''' </summary>
    Private Sub SubmissionDialogButton_Click(sender As Object, e As RoutedEventArgs) Handles SubmissionDialogButton.Click
        _submissionDialog = New SubmissionInformationDialog(_localInformation.SubmissionInformation)
        AddHandler  _submissionDialog.OnSubmissionInformationChanged, AddressOf eRecordingControl.SetSubmissionInfo
        _submissionDialog.Owner = Me
        _submissionDialog.Show()
    End Sub

    ''' <summary>
    ''' Unlike the other dialogs, changes here go to a window handler that persists them rather than
    ''' to a panel.
    ''' </summary>
    Private Sub DocumentAPIButton_Click(sender As Object, e As RoutedEventArgs) Handles DocumentAPIButton.Click
        _documentAPIDialog = New DocumentAPIInformationDialog(_localInformation.DocumentAPIInformation)
        AddHandler _documentAPIDialog.OnDocumentAPIInformationChanged, AddressOf _HandleDocumentAPIInformationUpdated
        _documentAPIDialog.Owner = Me
        _documentAPIDialog.Show()
    End Sub

    ''' <summary>
    ''' Copies every edited document API value into the user settings and saves them so they survive
    ''' a restart. The request methods below read credentials and addresses from _localInformation,
    ''' not from My.Settings.
    ''' </summary>
    Private Sub _HandleDocumentAPIInformationUpdated(sender As Object, e As Domain.DocumentAPIEventArgs(Of Settings.DocumentAPIInformation))
        Dim info = e.Value
        My.Settings.DocumentAPIUser = info.Username
        My.Settings.DocumentAPIPassword = info.Password
        My.Settings.DocumentAPIServerAddress = info.DocuProServerAddress
        My.Settings.DocumentAPIPort = info.DocumentAPIPort
        My.Settings.DocumentAPIMaxRecords = info.MaxRecords
        My.Settings.DocumentWebAPIUri = info.DocumentWebAPIUri
        My.Settings.Save()
    End Sub
    Private Sub ClientDialogButton_Click(sender As Object, e As RoutedEventArgs) Handles ClientDialogButton.Click
        _clientDialog = New ClientInformationDialog(_localInformation.ClientInformation)
        AddHandler  _clientDialog.OnClientInformationChanged, AddressOf ClientNotificationControl.SetClientInformation
        _clientDialog.Owner = Me
        _clientDialog.Show()
    End Sub

    ''' <summary>
    ''' WPF reports Alt presses as Key.System with the real key in SystemKey, so checking SystemKey
    ''' is what catches either Alt key and opens the eRecording submission dialog.
    ''' </summary>
    Private Sub MainWindow_KeyDown(sender As Object, e As Input.KeyEventArgs) Handles Me.KeyDown
        Select Case e.SystemKey
            Case Input.Key.RightAlt, Input.Key.LeftAlt
                SubmissionDialogButton_Click(Me, New RoutedEventArgs)
        End Select
    End Sub
    ''' <summary>
    ''' Setup order matters: _localInformation must be loaded before the panels receive their
    ''' settings objects, and the worker must exist before any request button is pressed.
    ''' </summary>
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Dim viewModel As MainWindowViewModel = CType(DataContext, MainWindowViewModel)
        ' Enables the request button from the start; ButtonProcessDocumentAPIRequest_Click turns
        ' it off and WorkerCompleted turns it back on.
        viewModel.AllowProcessDocumentAPIRequest = True
        ' Index 0 picks the DocuPro server route in _GetDocumentWebAPISubmissionInfo; any other
        ' index uses the web API URI.
        ComboBoxDocumentAPISource.SelectedIndex = 0
        Dim informationFactory = New Settings.InformationFactory
        _localInformation = informationFactory.GetInformation
        modMain.CurrentUser = New cUser With {.UserID = 1, .UserName = "demouser"}
        eRecordingControl.SubmissionInfo = _localInformation.SubmissionInformation
        eRequestsControl.SubmissionInfo = _localInformation.ERequestSubmissionInformation
        TaxWiseControl.SubmissionInfo = _localInformation.TaxWiseSubmissionInformation
        ' The file pickers hand selected file text straight to the panels through these delegates.
        FileSelectionControl.FileContentsSelected = New Action(Of String)(AddressOf eRecordingControl.SetSelectedFileContents)
        ERequestFileSelectionControl.FileContentsSelected = New Action(Of String)(AddressOf eRequestsControl.SetSelectedFileContents)
        ClientNotificationControl.ClientInformation = _localInformation.ClientInformation
        ' The sound file path is built from the application start folder, so the media folder must
        ' be deployed beside the executable.
        _alertPlayer.Open(New Uri("file://" & System.Windows.Forms.Application.StartupPath & "\Resources\media\Arrival.mp3"))
        _documentAPIBackgroundWorker = New System.ComponentModel.BackgroundWorker()
        ' No ProgressChanged handler is attached, so progress is never shown from the worker; the
        ' UI only gets the busy flag.
        _documentAPIBackgroundWorker.WorkerReportsProgress = True
        AddHandler _documentAPIBackgroundWorker.DoWork, AddressOf _documentAPIBackgroundWorker_DoWork
        AddHandler _documentAPIBackgroundWorker.RunWorkerCompleted, AddressOf _documentAPIBackgroundWorker_WorkerCompleted
    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this on the thread that started it, the UI thread, so controls and
    ''' the view model can be touched directly. Any exception from DoWork or the methods it calls
    ''' arrives as e.Error and only its message is shown.
    ''' </summary>
    Private Sub _documentAPIBackgroundWorker_WorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs)
        Dim viewModel As MainWindowViewModel = CType(DataContext, MainWindowViewModel)
        If e.Error IsNot Nothing Then
            TextBlockDocumentApiResults.Text = e.Error.Message
        Else
            ' A result left as Nothing, such as an action that matches no case in DoWork, leaves
            ' the results box empty.
            TextBlockDocumentApiResults.Text = CStr(e.Result)
        End If
        viewModel.ShowDocumentAPIProgress = False
        viewModel.AllowProcessDocumentAPIRequest = True
    End Sub

    ''' <summary>
    ''' The checkbox decides between connecting and disconnecting. Each connect creates a new
    ''' connection manager, a new alert provider and a new tray icon in place of the last one.
    ''' </summary>
    Private Sub btnRefreshServerConnection_Click(sender As Object, e As RoutedEventArgs) Handles btnRefreshServerConnection.Click
        ' Reads the notification checkbox state from the view model bound as DataContext.
        Dim viewModel As MainWindowViewModel = CType(DataContext, MainWindowViewModel)
        If viewModel.EnableClientNotification Then
            _RegisterWithDocuProServerNotification()
            ' Disposing the old icon removes it from the tray before the new one takes its place;
            ' the new icon gets its image on its first toast.
            _myNotification?.Dispose()
            _myNotification = New Forms.NotifyIcon
        Else
            _DisconnectFromNotification()
        End If
    End Sub


    ''' <summary>
    ''' Sends only once a connect has created a manager; otherwise the click does nothing.
    ''' </summary>
    Private Sub btnSendNotify_Click(sender As Object, e As RoutedEventArgs) Handles btnSendNotify.Click
        If _notificationServiceManager IsNot Nothing Then
            Dim notify = DocuProNotificationModule.MessageFactory.GetContainer(DocuProNotificationModule.NotifyType.Info)
            notify.Type = DocuProNotificationModule.NotifyType.Info
            notify.Message = txtNotificationMessage.Text
            _notificationServiceManager.Notify(notify)
        End If
    End Sub

    ''' <summary>
    ''' Resolves the configured server name and port into an endpoint before opening the modal
    ''' eRecord notification sender.
    ''' </summary>
    Private Sub btnSendErecord_Click(sender As Object, e As RoutedEventArgs) Handles btnSendErecord.Click
        Dim configuration = _localInformation.ClientInformation
        Dim port As Integer = configuration.DocuProServerPort
        Dim address As String = configuration.DocuProServerAddress
        Dim resolvedAddress = Utilities.Networking.IPNetworking.ResolveTCPServer(address, port)
        Dim sendNotificationWindow = New SendNotificationWindow
        sendNotificationWindow.Load(resolvedAddress)
        sendNotificationWindow.ShowDialog()
    End Sub

    ''' <summary>
    ''' Same as btnSendErecord_Click but opens the eRequest notification sender.
    ''' </summary>
    Private Sub btnSendErequest_Click(sender As Object, e As RoutedEventArgs) Handles btnSendErequest.Click
        Dim configuration = _localInformation.ClientInformation
        Dim port As Integer = configuration.DocuProServerPort
        Dim address As String = configuration.DocuProServerAddress
        Dim resolvedAddress = Utilities.Networking.IPNetworking.ResolveTCPServer(address, port)
        Dim sendNotificationWindow = New SendERequestNotificationWindow
        sendNotificationWindow.Load(resolvedAddress)
        sendNotificationWindow.ShowDialog()
    End Sub

    Private Sub ButtonCopyToClipboard_Click(sender As Object, e As RoutedEventArgs) Handles ButtonCopyToClipboard.Click
        Windows.Forms.Clipboard.SetText(TextBlockDocumentApiResults.Text)
    End Sub

    ''' <summary>
    ''' The IsBusy guard matters because RunWorkerAsync throws when the worker is already running; a
    ''' second click during a request is simply ignored.
    ''' </summary>
    Private Sub ButtonProcessDocumentAPIRequest_Click(sender As Object, e As RoutedEventArgs) Handles ButtonProcessDocumentAPIRequest.Click
        If _documentAPIBackgroundWorker.IsBusy Then
            Return
        End If
        TextBlockDocumentApiResults.Text = String.Empty
        Dim viewModel As MainWindowViewModel = CType(DataContext, MainWindowViewModel)
        viewModel.ShowDocumentAPIProgress = True
        ' Disables the button and shows progress until WorkerCompleted runs.
        viewModel.AllowProcessDocumentAPIRequest = False
        Dim args As New DocumentAPIBackgroundWorkerEventArgs()
        Dim selectedListBoxItem As ListBoxItem = ListBoxDocumentAPIMethod.SelectedItem

        ' All control values are copied into args here because DoWork runs off the UI thread and
        ' must not read controls.
        args.DocumentNumber = TextBoxDocumentNumber.Text
        args.IncludeImages = CheckboxIncludeImages.IsChecked.Value
        ' The combo index becomes the source switch used by _GetDocumentWebAPISubmissionInfo.
        args.Source = ComboBoxDocumentAPISource.SelectedIndex
        args.BeginDate = DatePickerRecordedFrom.SelectedDate
        args.EndDate = DatePickerRecordedTo.SelectedDate
        args.FileNumber = TextBoxFileNumber.Text
        args.InstrumentCode = TextBoxInstrumentCode.Text
        ' The selected list item's Tag carries the action number that DoWork matches against
        ' DocumentAPIMethods.
        args.ActionItem = CInt(selectedListBoxItem.Tag)
        ' Non-numeric text leaves DocumentId without a value, so DoWork answers with the "Please
        ' enter the Document ID" prompt. IsNumeric also accepts fractions, and CInt rounds to
        ' even, so "12.5" becomes 12. Values beyond the Integer range pass IsNumeric but make CInt
        ' throw OverflowException, and they too leave DocumentId without a value.
        If IsNumeric(TextBoxDocumentId.Text) Then
            Try
                args.DocumentId = CInt(TextBoxDocumentId.Text)
            Catch ex As OverflowException
            End Try
        End If
        _documentAPIBackgroundWorker.RunWorkerAsync(args)
    End Sub


    ''' <summary>
    ''' Detaches the worker handlers that Loaded attached.
    ''' </summary>
    Private Sub MainWindow_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        RemoveHandler _documentAPIBackgroundWorker.DoWork, AddressOf _documentAPIBackgroundWorker_DoWork
        RemoveHandler _documentAPIBackgroundWorker.RunWorkerCompleted, AddressOf _documentAPIBackgroundWorker_WorkerCompleted
    End Sub

    ''' <summary>
    ''' Empty toasts are skipped. The icon is loaded from the Resources folder on the tray icon's
    ''' first toast.
    ''' </summary>
    Private Sub _ShowMessage(message As String)
        If String.IsNullOrEmpty(message) Then
            Return
        End If
        If _myNotification.Icon Is Nothing Then _myNotification.Icon = New Drawing.Icon(System.Windows.Forms.Application.StartupPath & "\Resources\favicon.ico")
        ' A tray icon must be visible for its balloon to appear.
        _myNotification.Visible = True
        ' The timeout argument is in milliseconds.
        _myNotification.ShowBalloonTip(50000, "Document Pro Alert", message, System.Windows.Forms.ToolTipIcon.Info)
    End Sub

    ''' <summary>
    ''' Returns without playing when the alert's sound setting is off.
    ''' </summary>
    Private Sub _PlayAlertSound(alert As AlertProvider)
        If alert.ShouldPlaySound = False Then
            Return
        End If
        ' Rewinding first makes each alert play from the start, even if the clip already played to
        ' its end.
        _alertPlayer.Position = TimeSpan.Zero
        _alertPlayer.Play()
    End Sub

    ''' <summary>
    ''' Connects to the configured server and builds a new alert provider from the client's toast
    ''' and sound choices. The provider listens on the shared modMain.DocuProNotifier and raises
    ''' separate sound and toast events, which the two lambdas forward to _PlayAlertSound and
    ''' _ShowMessage.
    ''' </summary>
    Private Sub _RegisterWithDocuProServerNotification()
        Dim configuration = _localInformation.ClientInformation
        Dim port As Integer = configuration.DocuProServerPort
        Dim address As String = configuration.DocuProServerAddress
        _notificationServiceManager = New NotificationConnectionManager
        ' The port is passed as text because RegisterClient takes it as a string.
        _notificationServiceManager.RegisterClient(address, CStr(port))
        _alertProvider = New AlertProvider(configuration.ToastForERecording, configuration.SoundForERecording, True)
        _alertProvider.AttachEvent(modMain.DocuProNotifier)
        AddHandler _alertProvider.SoundMessageReceived, Sub(s As Object, arg As DocuProNotificationClient.DocuProEventArgs(Of AlertProvider))
                                                            _PlayAlertSound(arg.Value)
                                                        End Sub

        AddHandler _alertProvider.ToastMessageReceived, Sub(s As Object, arg As DocuProNotificationClient.DocuProEventArgs(Of AlertProvider))
                                                            _ShowMessage(arg.Value.Toast)
                                                        End Sub

    End Sub

    ''' <summary>
    ''' Does nothing if no connect has happened; the manager field is kept after unregistering.
    ''' </summary>
    Private Sub _DisconnectFromNotification()
        If _notificationServiceManager Is Nothing Then
            Return
        End If
        _notificationServiceManager.Unregister()
    End Sub

    ''' <summary>
    ''' Unregisters and disposes the tray icon so it does not stay in the tray after the window
    ''' closes.
    ''' </summary>
    Private Sub Window_Closing(sender As Object, e As ComponentModel.CancelEventArgs)
        _DisconnectFromNotification()
        _myNotification?.Dispose()
    End Sub

    ''' <summary>
    ''' Whitespace-only values count as missing. The check reads _localInformation, so it sees the
    ''' settings loaded at startup together with whatever the dialog changed in that object.
    ''' </summary>
    Private Function _VerifyUsernameAndPasswordEntered() As Boolean
        Return Not String.IsNullOrWhiteSpace(_localInformation.DocumentAPIInformation.Username) _
            AndAlso Not String.IsNullOrWhiteSpace(_localInformation.DocumentAPIInformation.Password)
    End Function

    ''' <summary>
    ''' Runs on the worker thread. DoWork has already checked DocumentId.HasValue, so .Value is safe
    ''' here. Validate runs before the proxy is built, and any exception from it, from the proxy, or
    ''' from XElement.Parse on a non-XML reply ends up in e.Error.
    ''' </summary>
    Private Sub _ProcessDocumentAPIGetDocumentMethod(eventArgs As ComponentModel.DoWorkEventArgs)
        Dim args As DocumentAPIBackgroundWorkerEventArgs = CType(eventArgs.Argument, DocumentAPIBackgroundWorkerEventArgs)
        _documentAPIPluginValidator = New DocumentAPIPortal.DocumentWebAPIAuthenticationValidator
        _documentAPIPluginValidator.Validate(_localInformation.DocumentAPIInformation.Username, _localInformation.DocumentAPIInformation.Password)
        Dim submissionInfo = _GetDocumentWebAPISubmissionInfo(args.Source)

        Dim proxy = New Domain.DocumentWebAPIProxy(submissionInfo)
        Dim results = proxy.GetDocument(args.DocumentId.Value, args.IncludeImages)
        ' Parsing and re-serializing turns the raw reply into indented XML for the results box.
        eventArgs.Result = XElement.Parse(results).ToString
    End Sub

    ''' <summary>
    ''' Fills only one group of fields: source 0 sets server address and port, while any other
    ''' value, including -1 when nothing is selected, sets only the web API URI.
    ''' </summary>
    Private Function _GetDocumentWebAPISubmissionInfo(documentAPISource As Integer) As DocuPro.Common.DocumentAPI.DocumentPluginSubmissionInfo
        Dim returnValue = New DocuPro.Common.DocumentAPI.DocumentPluginSubmissionInfo
        If documentAPISource = 0 Then
            returnValue.DocuProServerAddress = _localInformation.DocumentAPIInformation.DocuProServerAddress
            returnValue.DocuProServerPort = _localInformation.DocumentAPIInformation.DocumentAPIPort
        Else
            returnValue.DocumentWebAPIAddress = _localInformation.DocumentAPIInformation.DocumentWebAPIUri
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Dispatches on the action from the list item's Tag after the credential check. Each action
    ''' checks only the input it needs; GetDocuments is passed through because its own method checks
    ''' for criteria.
    ''' </summary>
    Private Sub _documentAPIBackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Dim args As DocumentAPIBackgroundWorkerEventArgs = CType(e.Argument, DocumentAPIBackgroundWorkerEventArgs)
        Dim userPassValid As Boolean = _VerifyUsernameAndPasswordEntered()
        If userPassValid Then

            Select Case args.ActionItem
                Case DocuPro.Common.Enums.DocumentAPIMethods.GetDocument
                    If args.DocumentId.HasValue Then
                        _ProcessDocumentAPIGetDocumentMethod(e)
                    Else
                        ' Reached when the Document ID text was empty, non-numeric or outside the
                        ' Integer range.
                        e.Result = "Please enter the Document ID"
                    End If

                Case DocuPro.Common.Enums.DocumentAPIMethods.GetDocumentExternalId
                    If Not String.IsNullOrWhiteSpace(args.DocumentNumber) Then
                        _ProcessDocumentAPIGetDocumentsByExternalIdMethod(e)
                    Else
                        e.Result = "Please enter the Document Number"
                    End If

                Case DocuPro.Common.Enums.DocumentAPIMethods.GetDocuments
                    _ProcessDocumentAPIGetDocumentsMethod(e)

                ' Same Document ID precheck as GetDocument.
                Case DocuPro.Common.Enums.DocumentAPIMethods.GetDocumentAttachment
                    If args.DocumentId.HasValue Then
                        _ProcessDocumentAPIGetAttachmentMethod(e)
                    Else
                        e.Result = "Please enter the Document ID"
                    End If
            End Select
        Else
            ' Without credentials no request is attempted and this message is the result.
            e.Result = "Please enter username and password"
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the GetDocument method, but the attachment call takes no images flag.
    ''' </summary>
    Private Sub _ProcessDocumentAPIGetAttachmentMethod(eventArgs As ComponentModel.DoWorkEventArgs)
        Dim args As DocumentAPIBackgroundWorkerEventArgs = CType(eventArgs.Argument, DocumentAPIBackgroundWorkerEventArgs)
        _documentAPIPluginValidator = New DocumentAPIPortal.DocumentWebAPIAuthenticationValidator
        _documentAPIPluginValidator.Validate(_localInformation.DocumentAPIInformation.Username, _localInformation.DocumentAPIInformation.Password)

        Dim submissionInfo = _GetDocumentWebAPISubmissionInfo(args.Source)
        Dim proxy = New Domain.DocumentWebAPIProxy(submissionInfo)
        Dim results = proxy.GetDocumentAttachment(args.DocumentId.Value)
        eventArgs.Result = XElement.Parse(results).ToString
    End Sub

    ''' <summary>
    ''' Builds a query from whichever fields are filled and sends it only if at least one criterion
    ''' was added. For example, only a file number filled gives one FILENUMBER filter and a request,
    ''' while all fields blank gives the "Please enter criteria." reply.
    ''' </summary>
    Private Sub _ProcessDocumentAPIGetDocumentsMethod(eventArgs As ComponentModel.DoWorkEventArgs)
        Dim args As DocumentAPIBackgroundWorkerEventArgs = CType(eventArgs.Argument, DocumentAPIBackgroundWorkerEventArgs)
        Dim filters As New DocuPro.Common.DocumentAPI.TylerDocumentQuery
        Dim beginDate As DateTime? = args.BeginDate
        Dim endDate As DateTime? = args.EndDate
        Dim filterApplied As Boolean = False
        ' The date range is added only when both dates are picked; a single date is ignored.
        If beginDate.HasValue AndAlso endDate.HasValue Then
            ' Nullable ToString yields the dates as culture-formatted date and time text.
            filters.AddRangeFilter("RECORDINGDATE", beginDate.ToString, endDate.ToString)
            filterApplied = True
        End If

        If Not String.IsNullOrWhiteSpace(args.InstrumentCode) Then
            filters.AddFilter("INSTRUMENT", args.InstrumentCode)
            filterApplied = True
        End If

        If Not String.IsNullOrWhiteSpace(args.FileNumber) Then
            filters.AddFilter("FILENUMBER", args.FileNumber)
            filterApplied = True
        End If

        If Not String.IsNullOrWhiteSpace(args.DocumentNumber) Then
            filters.AddFilter("DOCNUMBER", args.DocumentNumber)
            filterApplied = True
        End If

        ' A non-numeric MaxRecords leaves the query's own limit in place, and it does not count as
        ' a criterion.
        If IsNumeric(_localInformation.DocumentAPIInformation.MaxRecords) Then
            filters.MaxRecords = _localInformation.DocumentAPIInformation.MaxRecords
        End If

        ' Credentials are validated only when a request will actually be sent.
        If filterApplied Then
            _documentAPIPluginValidator = New DocumentAPIPortal.DocumentWebAPIAuthenticationValidator
            _documentAPIPluginValidator.Validate(_localInformation.DocumentAPIInformation.Username, _localInformation.DocumentAPIInformation.Password)
            Dim submissionInfo = _GetDocumentWebAPISubmissionInfo(args.Source)
            Dim proxy = New Domain.DocumentWebAPIProxy(submissionInfo)
            Dim results = proxy.GetDocuments(filters.ToString)
            eventArgs.Result = XElement.Parse(results).ToString
        Else
            eventArgs.Result = "Please enter criteria."
            Return
        End If

    End Sub

    ''' <summary>
    ''' The Document Number text is the external ID; DoWork has already rejected it when blank.
    ''' </summary>
    Private Sub _ProcessDocumentAPIGetDocumentsByExternalIdMethod(eventArgs As ComponentModel.DoWorkEventArgs)
        Dim args As DocumentAPIBackgroundWorkerEventArgs = CType(eventArgs.Argument, DocumentAPIBackgroundWorkerEventArgs)
        _documentAPIPluginValidator = New DocumentAPIPortal.DocumentWebAPIAuthenticationValidator
        _documentAPIPluginValidator.Validate(_localInformation.DocumentAPIInformation.Username, _localInformation.DocumentAPIInformation.Password)
        Dim submissionInfo = _GetDocumentWebAPISubmissionInfo(args.Source)
        Dim proxy = New Domain.DocumentWebAPIProxy(submissionInfo)
        Dim results = proxy.GetDocumentsByExternalId(args.DocumentNumber, args.IncludeImages)
        eventArgs.Result = XElement.Parse(results).ToString
    End Sub
End Class
