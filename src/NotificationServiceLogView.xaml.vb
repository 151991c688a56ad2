' Stores client information for the log view, set either through the property or by the event
' handler below.
Imports CalroDor.Domain
Imports CalroDor.Settings

Public Class NotificationServiceLogView

    Private _clientInformation As Settings.ClientInformation

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Public Properties"

    Public Property ClientInformation As Settings.ClientInformation
        Get
            Return _clientInformation
        End Get
        Set(ByVal value As Settings.ClientInformation)
            _clientInformation = value
        End Set
    End Property

    ''' <summary>
    ''' Has the event-handler shape so it can be attached with AddHandler; sender is ignored and
    ''' e.Value replaces the stored information.
    ''' </summary>
    Public Sub SetClientInformation(ByVal sender As Object, ByVal e As Domain.ERecordingEventArgs(Of Settings.ClientInformation))
        _clientInformation = e.Value

    End Sub

#End Region

End Class
