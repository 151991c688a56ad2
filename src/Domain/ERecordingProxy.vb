' Client-side gateway for eRecording operations. The constructor picks an endpoint address and a
' binding configuration name from the submission information and the chosen source. Every public
' call then opens its own connection through ConnectionFactory with those values, forwards one
' request and disconnects. No connection is held between calls, so the object keeps only the
' address, configuration name and source, all fixed after construction. Results come back as
' strings exactly as the connector returns them.
Imports CalroDor.Settings
Imports DocuPro_eRecording_Portal.Domain
Imports DocuPro_eRecording_Portal

Namespace Domain
    Public Class eRecordingProxy
#Region "Fields"

        ''' <summary>
        ''' Default binding configuration, kept for LocalPlugin and for any source the constructor
        ''' does not match; the constructor replaces it with one of the three names below for the
        ''' other handled sources.
        ''' </summary>
        Private ReadOnly _configName As String = "NetTcpBinding_IERecordingService"
        Private ReadOnly _alternateServiceConfigName As String = "BasicHttpBinding_IERecordingAlternate"
        Private ReadOnly _serviceConfigName As String = "WSHttpBinding_IERecording"
        Private ReadOnly _basicServiceConfigName As String = "BasicHttpBinding_IERecordingBasic"

        ''' <summary>
        ''' Stays empty unless the constructor matches one of the four handled sources.
        ''' </summary>
        Private ReadOnly _address As String = String.Empty
        Private _source As SourceType

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Each method follows the same pattern: it creates a connection, makes one call inside
        ''' Try, and disconnects in Finally so the connection is closed even when the call throws;
        ''' the exception still reaches the caller. If creating the connection itself throws, the
        ''' Try is never entered and nothing is disconnected.
        ''' </summary>
        Public Function SubmitPackage(ByVal PRIA_Package As String) As String
            Dim returnValue As String = String.Empty
            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.TransferPackage(PRIA_Package)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        Public Function GetDocumentTypes() As String
            Dim returnValue As String = String.Empty

            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.GetDocumentTypes()
            Finally
                connection.Disconnect()
            End Try

            Return returnValue
        End Function

        Public Function GetDocumentTypesWithFees() As String
            Dim returnValue As String = String.Empty

            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.GetDocumentTypesWithFees()
            Finally
                connection.Disconnect()
            End Try

            Return returnValue
        End Function

        ''' <summary>
        ''' Returns whatever string the connector reports; this proxy does not interpret it.
        ''' </summary>
        Public Function CanConnect() As String
            Dim returnValue As String = String.Empty
            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.CanConnect()
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        Public Function GetStatus(ByVal packageId As String) As String
            Dim returnValue As String = String.Empty
            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.GetStatus(packageId)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        Public Function RetrieveRecordedPackage(ByVal packageId As String) As String
            Dim returnValue As String = String.Empty
            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.RetrieveRecordedPackage(packageId)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function
        Public Function RetrieveRejectedPackage(ByVal packageId As String) As String
            Dim returnValue As String = String.Empty
            Dim connection As AConnector = ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.RetrieveRejectedPackage(packageId)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Validation order matters: a missing object is rejected first, then a missing plugin
        ''' address, and both happen before the source is examined, so the plugin address is
        ''' required for every source. A source outside the four handled ones passes validation and
        ''' keeps the default configuration with an empty address.
        ''' </summary>
        Public Sub New(ByVal submissionInfo As SubmissionInformation, ByVal source As SourceType)
            If submissionInfo Is Nothing Then Throw New NullReferenceException("Submission Information is null or can not be found.")
            If String.IsNullOrEmpty(submissionInfo.ERecordingPluginAddress) Then Throw New ArgumentNullException("DocuPro Server Address in the Submission Information object is null.")

            _source = source
            If source = SourceType.LocalPlugin Then

                If String.IsNullOrEmpty(submissionInfo.ERecordingPluginAddress) Then Throw New ArgumentNullException("Plugin address in the Submission Information object is null.")
                If String.IsNullOrEmpty(submissionInfo.ERecordingPluginPort) Then Throw New ArgumentNullException("Plugin Port Number in the Submission Information object is null.")

                _address = String.Format("net.tcp://{0}:{1}", submissionInfo.ERecordingPluginAddress, submissionInfo.ERecordingPluginPort)
            ElseIf source = SourceType.Service Then

                If String.IsNullOrEmpty(submissionInfo.ERecordingServiceURL) Then Throw New ArgumentNullException("eRecording Service URL in the Submission Information object is null.")

                _address = submissionInfo.ERecordingServiceURL
                ' ReadOnly fields may still be assigned inside the constructor, which is how the
                ' configuration name is switched per source.
                _configName = _serviceConfigName
            ElseIf source = SourceType.BasicService Then

                If String.IsNullOrEmpty(submissionInfo.ERecordingBasicServiceURL) Then Throw New ArgumentNullException("eRecording Basic Service URL in the Submission Information object is null.")

                _address = submissionInfo.ERecordingBasicServiceURL
                _configName = _basicServiceConfigName
            ElseIf source = SourceType.AlternateService Then

                If String.IsNullOrEmpty(submissionInfo.ERecordingAlternateServiceURL) Then Throw New ArgumentNullException("Alternate eRecording Service URL in the Submission Information object is null.")

                _address = submissionInfo.ERecordingAlternateServiceURL
                _configName = _alternateServiceConfigName
            End If
        End Sub

#End Region

    End Class
End Namespace
