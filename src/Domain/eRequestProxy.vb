' Client-side gateway for eRequest form operations that follows the same per-call connection
' pattern as the eRecording proxy. The constructor fixes an endpoint address and a binding
' configuration name. Each public method then opens a new connection from the eRequest
' ConnectionFactory, makes one call and disconnects. Form lists, form fields, option sets,
' connection tests and submissions all return the raw string produced by the connector.
Imports CalroDor.Settings

Namespace Domain
    Public Class eRequestProxy
#Region "Fields"

        ''' <summary>
        ''' Net.tcp configuration used for LocalPlugin and for any source other than BasicService.
        ''' </summary>
        Private ReadOnly _configName As String = "NetTcpBinding_IERequestService"
        Private ReadOnly _basicServiceConfigName As String = "BasicHttpBinding_IERequestBasic"
        Private ReadOnly _address As String = String.Empty
        Private _source As DocuPro_eRequest_Portal.Domain.SourceType

#End Region

#Region "Methods"

        ''' <summary>
        ''' As in every method here, the Finally block disconnects even when the remote call throws,
        ''' and the exception then propagates to the caller; a failure while creating the connection
        ''' skips the disconnect.
        ''' </summary>
        Public Function GetForms() As String
            Dim returnValue As String = String.Empty
            Dim connection As DocuPro_eRequest_Portal.AConnector = DocuPro_eRequest_Portal.ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.GetERequestForms()
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' The form identifier is passed straight through with no range check.
        ''' </summary>
        Public Function GetFormFields(ByVal formId As Integer) As String
            Dim returnValue As String = String.Empty
            Dim connection As DocuPro_eRequest_Portal.AConnector = DocuPro_eRequest_Portal.ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.GetFormFields(formId)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        Public Function GetFieldValueOptions(ByVal optionSetId As Integer) As String
            Dim returnValue As String = String.Empty
            Dim connection As DocuPro_eRequest_Portal.AConnector = DocuPro_eRequest_Portal.ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.GetFieldValueOptions(optionSetId)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        Public Function TestConnection() As String
            Dim returnValue As String = String.Empty
            Dim connection As DocuPro_eRequest_Portal.AConnector = DocuPro_eRequest_Portal.ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.TestConnection()
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' The request XML is forwarded unchanged; no parsing or validation happens here.
        ''' </summary>
        Public Function SubmitERequest(ByVal eRequestXml As String) As String
            Dim returnValue As String = String.Empty
            Dim connection As DocuPro_eRequest_Portal.AConnector = DocuPro_eRequest_Portal.ConnectionFactory.Connection(_configName, _address, _source)
            Try
                returnValue = connection.SubmitERequest(eRequestXml)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

#End Region

#Region "Constructors"

        ''' <summary>
        ''' The source is compared against the eRecording SourceType members. Only LocalPlugin and
        ''' BasicService set an address; any other source leaves the address empty and the net.tcp
        ''' configuration name in place. The plugin address is checked before the source, so it is
        ''' required even for BasicService.
        ''' </summary>
        Public Sub New(ByVal submissionInfo As ERequestSubmissionInformation, ByVal source As DocuPro_eRecording_Portal.Domain.SourceType)
            If submissionInfo Is Nothing Then Throw New NullReferenceException("Submission Information is null or can not be found.")
            If String.IsNullOrEmpty(submissionInfo.ERequestPluginAddress) Then Throw New ArgumentNullException("DocuPro Server Address in the Submission Information object is null.")

            _source = source
            If source = DocuPro_eRecording_Portal.Domain.SourceType.LocalPlugin Then
                If String.IsNullOrEmpty(submissionInfo.ERequestPluginAddress) Then Throw New ArgumentNullException("Plugin address in the Submission Information object is null.")
                If String.IsNullOrEmpty(submissionInfo.ERequestPluginPort) Then Throw New ArgumentNullException("Plugin Port Number in the Submission Information object is null.")

                _address = String.Format("net.tcp://{0}:{1}", submissionInfo.ERequestPluginAddress, submissionInfo.ERequestPluginPort)
            ElseIf source = DocuPro_eRecording_Portal.Domain.SourceType.BasicService Then
                If String.IsNullOrEmpty(submissionInfo.ERequestBasicServiceURL) Then Throw New ArgumentNullException("eRequest Basic Service URL in the Submission Information object is null.")

                _address = submissionInfo.ERequestBasicServiceURL
                _configName = _basicServiceConfigName
            End If
        End Sub

#End Region

    End Class
End Namespace
