' Holds view models that each wrap one settings object, plus a main-window model with bindable
' flags and a title. Each of the four settings view models keeps its settings instance and exposes
' it read-only. When Closing is called, it checks the instance's IsChanged flag. If the flag is
' set, it calls StoreInformation on a new InformationFactory and then raises its own event
' carrying that same instance. The main-window model keeps three Boolean flags that call Notify
' with the property name when set, and it builds its title from the application version on every
' read.
Imports CalroDor.Domain
Imports CalroDor.Settings

Namespace ViewModel

    Public Class DocumentAPIInformationViewModel
        Inherits Domain.AChangeable
        ''' <summary>
        ''' The initializer creates a default instance first, and the one-argument constructor then
        ''' replaces it, which ReadOnly allows inside a constructor. The parameterless constructor
        ''' keeps the default instance.
        ''' </summary>
        Private ReadOnly _documentAPIInformation As New Settings.DocumentAPIInformation
        Public Event DocumentAPIInformationChanged As EventHandler(Of Domain.DocumentAPIEventArgs(Of Settings.DocumentAPIInformation))

        Public ReadOnly Property DocumentAPIInformation As Settings.DocumentAPIInformation
            Get
                Return _documentAPIInformation
            End Get
        End Property

        ''' <summary>
        ''' The given object is stored as is; passing Nothing makes Closing fail when it reads
        ''' IsChanged.
        ''' </summary>
        Public Sub New(submissionInformation As Settings.DocumentAPIInformation)
            _documentAPIInformation = submissionInformation
        End Sub

        Public Sub New()

        End Sub

        Public Sub Closing()
            ' Unchanged settings skip both the store and the event. StoreInformation receives no
            ' reference to this object, and the event is raised only after it returns, so an
            ' exception from it leaves handlers unnotified.
            If DocumentAPIInformation.IsChanged Then
                Dim factory As New Settings.InformationFactory()
                factory.StoreInformation()
                RaiseEvent DocumentAPIInformationChanged(Me, New Domain.DocumentAPIEventArgs(Of Settings.DocumentAPIInformation)(_documentAPIInformation))
            End If
        End Sub

    End Class

    Public Class TaxWiseSubmissionViewModel
        Inherits Domain.AChangeable
        ''' <summary>
        ''' Same pattern as the document API model: a default instance unless the constructor
        ''' supplies one. This event uses ERecordingEventArgs rather than DocumentAPIEventArgs.
        ''' </summary>
        Private _submissionInfo As New Settings.TaxWiseSubmissionInformation
        Public Event SubmissionInformationChanged As EventHandler(Of Domain.ERecordingEventArgs(Of Settings.TaxWiseSubmissionInformation))

        Public ReadOnly Property SubmissionInformation As Settings.TaxWiseSubmissionInformation
            Get
                Return _submissionInfo
            End Get
        End Property

        Public Sub New(submissionInformation As Settings.TaxWiseSubmissionInformation)
            _submissionInfo = submissionInformation
        End Sub

        Public Sub New()

        End Sub

        Public Sub Closing()
            ' The store runs before the event, so handlers of SubmissionInformationChanged see the
            ' object after StoreInformation has completed.
            If SubmissionInformation.IsChanged Then
                Dim factory As New Settings.InformationFactory()
                factory.StoreInformation()
                RaiseEvent SubmissionInformationChanged(Me, New Domain.ERecordingEventArgs(Of Settings.TaxWiseSubmissionInformation)(_submissionInfo))
            End If
        End Sub

    End Class

    Public Class ERequestSubmissionViewModel
        Inherits Domain.AChangeable
        ''' <summary>
        ''' Same default-instance and replacement behaviour as the TaxWise model, only with
        ''' ERequestSubmissionInformation as the wrapped type.
        ''' </summary>
        Private _submissionInfo As New Settings.ERequestSubmissionInformation
        Public Event SubmissionInformationChanged As EventHandler(Of Domain.ERecordingEventArgs(Of Settings.ERequestSubmissionInformation))

        Public ReadOnly Property SubmissionInformation As Settings.ERequestSubmissionInformation
            Get
                Return _submissionInfo
            End Get
        End Property

        Public Sub New(submissionInformation As Settings.ERequestSubmissionInformation)
            _submissionInfo = submissionInformation
        End Sub

        Public Sub New()

        End Sub

        Public Sub Closing()
            If SubmissionInformation.IsChanged Then
                Dim factory As New Settings.InformationFactory()
                factory.StoreInformation()
                RaiseEvent SubmissionInformationChanged(Me, New Domain.ERecordingEventArgs(Of Settings.ERequestSubmissionInformation)(_submissionInfo))
            End If
        End Sub

    End Class

    Public Class ClientViewModel
        Inherits Domain.AChangeable
        ''' <summary>
        ''' Unlike the other three models, this field has no initializer, so the parameterless
        ''' constructor leaves it Nothing. Closing therefore needs an instance supplied through the
        ''' one-argument constructor.
        ''' </summary>
        Private _clientInformation As Settings.ClientInformation
        Public Event ClientInformationChanged As EventHandler(Of Domain.ERecordingEventArgs(Of Settings.ClientInformation))

        Public ReadOnly Property ClientInformation As Settings.ClientInformation
            Get
                Return _clientInformation
            End Get
        End Property

        Public Sub New(clientInformation As Settings.ClientInformation)
            _clientInformation = clientInformation
        End Sub

        Public Sub New()

        End Sub

        Public Sub Closing()
            If ClientInformation.IsChanged Then
                Dim factory As New Settings.InformationFactory()
                factory.StoreInformation()
                RaiseEvent ClientInformationChanged(Me, New Domain.ERecordingEventArgs(Of Settings.ClientInformation)(_clientInformation))
            End If
        End Sub

    End Class

    Public Class MainWindowViewModel
        Inherits Domain.AChangeable
        ''' <summary>
        ''' Starts True, so client notifications are on until set otherwise; the other two flags
        ''' start False.
        ''' </summary>
        Private _enableClientNotifications As Boolean = True
        Private _showDocumentAPIProgress As Boolean
        Private _allowProcessDocumentAPIRequest As Boolean

        Public Property EnableClientNotification As Boolean
            Get
                Return _enableClientNotifications
            End Get
            Set(value As Boolean)
                ' There is no equality check here, so every assignment, even of the same value,
                ' calls Notify. The two setters below return early on an unchanged value.
                _enableClientNotifications = value
                Notify("EnableClientNotification")
            End Set
        End Property

        Public Property ShowDocumentAPIProgress As Boolean
            Get
                Return _showDocumentAPIProgress
            End Get
            Set(value As Boolean)
                ' Skipping equal values keeps Notify from running for repeated assignments of the
                ' same state.
                If _showDocumentAPIProgress = value Then Exit Property
                _showDocumentAPIProgress = value
                Notify("ShowDocumentAPIProgress")
            End Set
        End Property

        Public Property AllowProcessDocumentAPIRequest As Boolean
            Get
                Return _allowProcessDocumentAPIRequest
            End Get
            Set(value As Boolean)
                If _allowProcessDocumentAPIRequest = value Then Exit Property
                _allowProcessDocumentAPIRequest = value
                Notify("AllowProcessDocumentAPIRequest")
            End Set
        End Property

        Public ReadOnly Property Title As String
            Get
                Dim majorVersion As Integer = My.Application.Info.Version.Major
                Dim minorVersion As Integer = My.Application.Info.Version.Minor
                Dim buildNumber As Integer = My.Application.Info.Version.Build
                Dim revision As Integer = My.Application.Info.Version.Revision

                Return $"Communicator v{majorVersion}.{minorVersion}.{buildNumber}.{revision}"
            End Get
        End Property

    End Class
End Namespace
