' Wraps calls to an eRecording vendor service and uses one connector per call. The constructor
' picks an endpoint address and a binding configuration name from the submission settings
' according to the chosen source. Each public method asks ConnectionFactory for a connector with
' those values, makes one call, and disconnects in a Finally block, so the connection closes even
' when the call throws. Results are passed back as strings unchanged.
Imports ERecordingModule.eRecording
Imports ERecordingModule
Imports DocuPro_eRecording_Portal

Public Class eRecordingProxy
    ''' <summary>
    ''' Default configuration name, used for LocalPlugin and for any source value the constructor
    ''' does not match; the constructor replaces it for the three service sources.
    ''' </summary>
    Private ReadOnly _configName As String = "NetTcpBinding_IERecordingService"
    Private ReadOnly _alternateServiceConfigName As String = "BasicHttpBinding_IERecordingAlternate"
    Private ReadOnly _serviceConfigName As String = "WSHttpBinding_IERecording"
    Private ReadOnly _basicServiceConfigName As String = "BasicHttpBinding_IERecordingBasic"
    ''' <summary>
    ''' Stays empty unless the constructor matches one of the four sources.
    ''' </summary>
    Private ReadOnly _address As String = String.Empty
    Private _source As DocuPro_eRecording_Portal.Domain.SourceType

    ''' <summary>
    ''' Sends a PRIA package to a vendor using the eRecordingModule dll
    ''' </summary>
    ''' <param name="PRIA_Package"></param>
    ''' <returns></returns>
    Public Function SubmitPackage(ByVal PRIA_Package As String) As String
        ' A fresh connector per call means no connection state is kept between calls on the same
        ' proxy.
        Dim connector As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
        Try
            Return connector.TransferPackage(PRIA_Package)
        Finally
            ' Runs after the return value is computed and also when TransferPackage throws, so no
            ' connector is left open.
            connector.Disconnect()
        End Try
    End Function

    Public Function GetDocumentTypes() As String
        Dim connector As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
        Try
            Return connector.GetDocumentTypes()
        Finally
            connector.Disconnect()
        End Try
    End Function


    Public Function GetDocumentTypesWithFees() As String
        Dim connector As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
        Try
            Return connector.GetDocumentTypesWithFees()
        Finally
            connector.Disconnect()
        End Try
    End Function
    ''' <summary>
    ''' Returns the connector's answer as a string rather than a Boolean, so callers must interpret
    ''' it.
    ''' </summary>
    Public Function CanConnect() As String
        Dim connector As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
        Try
            Return connector.CanConnect()
        Finally
            connector.Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' packageId is passed through unchecked, so an empty or Nothing id reaches the connector as
    ''' is.
    ''' </summary>
    Public Function GetStatus(ByVal packageId As String) As String
        Dim connector As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
        Try
            Return connector.GetStatus(packageId)
        Finally
            connector.Disconnect()
        End Try
    End Function

    Public Function RetrieveRecordedPackage(ByVal packageId As String) As String
        Dim connector As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
        Try
            Return connector.RetrieveRecordedPackage(packageId)
        Finally
            connector.Disconnect()
        End Try
    End Function

    Public Function RetrieveRejectedPackage(ByVal packageId As String) As String
        Dim connector As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
        Try
            Return connector.RetrieveRejectedPackage(packageId)
        Finally
            connector.Disconnect()
        End Try
    End Function

    ''' <summary>
    ''' Validates the settings and fixes the endpoint once; the fields are not changed afterwards,
    ''' so a proxy always talks to the same endpoint.
    ''' </summary>
    Public Sub New(ByVal submissionInfo As Settings.SubmissionInformation, ByVal source As DocuPro_eRecording_Portal.Domain.SourceType)
        If submissionInfo Is Nothing Then
            Throw New NullReferenceException("Submission Information is null or can not be found.")
        End If

        ' Every source, not only LocalPlugin, needs ERecordingPluginAddress to be set, or
        ' construction fails.
        If String.IsNullOrEmpty(submissionInfo.ERecordingPluginAddress) Then
            Throw New ArgumentNullException("BrateNo Server Address in the Submission Information object is null.")
        Else
            _source = source

            If source = DocuPro_eRecording_Portal.Domain.SourceType.LocalPlugin Then
                If String.IsNullOrEmpty(submissionInfo.ERecordingPluginAddress) Then Throw New ArgumentNullException("Plugin address in the Submission Information object is null.")
                If String.IsNullOrEmpty(submissionInfo.ERecordingPluginPort) Then Throw New ArgumentNullException("Plugin Port Number in the Submission Information object is null.")
                _address = String.Format("net.tcp://{0}:{1}", submissionInfo.ERecordingPluginAddress, submissionInfo.ERecordingPluginPort)
            ElseIf source = DocuPro_eRecording_Portal.Domain.SourceType.Service Then
                If String.IsNullOrEmpty(submissionInfo.ERecordingServiceURL) Then Throw New ArgumentNullException("eRecording Service URL in the Submission Information object is null.")
                ' Service sources take the URL as given, with no scheme or port added.
                _address = submissionInfo.ERecordingServiceURL
                _configName = _serviceConfigName
            ElseIf source = DocuPro_eRecording_Portal.Domain.SourceType.BasicService Then
                If String.IsNullOrEmpty(submissionInfo.ERecordingBasicServiceURL) Then Throw New ArgumentNullException("eRecording Basic Service URL in the Submission Information object is null.")
                _address = submissionInfo.ERecordingBasicServiceURL
                _configName = _basicServiceConfigName
            ElseIf source = DocuPro_eRecording_Portal.Domain.SourceType.AlternateService Then
                If String.IsNullOrEmpty(submissionInfo.ERecordingAlternateServiceURL) Then Throw New ArgumentNullException("Alternate eRecording Service URL in the Submission Information object is null.")
                _address = submissionInfo.ERecordingAlternateServiceURL
                _configName = _alternateServiceConfigName
            End If

        End If
    End Sub

End Class

''' <summary>
''' Generic event argument that carries one value of any type, read back through Value.
''' </summary>
Public Class ERecordingEventArgs(Of T)
    Inherits EventArgs

    Private _objectValue As T = Nothing

    Public ReadOnly Property Value() As T
        Get
            Return _objectValue
        End Get
    End Property

    Public Sub New(ByVal value As T)
        _objectValue = value
    End Sub
End Class
