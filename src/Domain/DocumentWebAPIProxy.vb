Imports CalroDor.Settings
Imports DocuPro.Common.DocumentAPI
Imports DocuPro.Common.QMS

Namespace Domain
    ''' <summary>
    ''' Each call opens its own connection from DocumentAPIServiceConnectionFactory, makes one call,
    ''' then disconnects.
    ''' </summary>
    Public Class DocumentWebAPIProxy
#Region "Constants"

        ''' <summary>
        ''' Binding configuration name that the constructor puts into _configName when the
        ''' submission info carries a non-blank Web API address, so the factory is asked for that
        ''' binding instead of the net.tcp default.
        ''' </summary>
        Private Const WEB_CONFIG_NAME As String = "WSBinding_DocumentWebAPI"

#End Region

#Region "Properties"

        ''' <summary>
        ''' Default net.tcp config, replaced by WEB_CONFIG_NAME when a Web API address is supplied.
        ''' </summary>
        Private ReadOnly _configName As String = "NetTcpBinding_DocumentWebAPIService"
        ''' <summary>
        ''' Endpoint address that every call passes to the connection factory together with
        ''' _configName. Because the field is ReadOnly, only the constructor sets it, to either the
        ''' Web API address as given or a net.tcp URI built from the server address and port.
        ''' </summary>
        Private ReadOnly _address As String = String.Empty

#End Region

#Region "Functions"

        Public Function GetDocument(internalId As Integer, returnImage As Boolean) As String
            ' The empty default is returned only after the service call succeeds, so the caller
            ' gets either the connector's string or an exception, never this placeholder.
            Dim returnValue As String = String.Empty
            ' The connector is obtained before Try, so if the factory throws there is nothing to
            ' disconnect and the exception propagates. Once obtained, it is used for exactly one
            ' call and is not reused by later calls.
            Dim connection As DocumentAPIPortal.Domain.DocumentAPIServiceConnector = DocumentAPIPortal.Domain.DocumentAPIServiceConnectionFactory.Connection(_configName, _address)
            Try
                returnValue = connection.GetDocument(internalId, returnImage)
            Finally
                ' Finally runs whether the service call returns or throws, so every connector this
                ' method obtained is disconnected before control leaves it.
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' The external id and image flag are forwarded unchanged, and the result comes back as one
        ''' string that the proxy does not parse.
        ''' </summary>
        Public Function GetDocumentsByExternalId(externalId As String, returnImages As Boolean) As String
            Dim returnValue As String = String.Empty
            Dim connection As DocumentAPIPortal.Domain.DocumentAPIServiceConnector = DocumentAPIPortal.Domain.DocumentAPIServiceConnectionFactory.Connection(_configName, _address)
            Try
                returnValue = connection.GetDocumentsByExternalId(externalId, returnImages)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' The search request is passed through as plain text: the proxy neither validates nor
        ''' parses the XML, so a malformed request is left to the connector or service.
        ''' </summary>
        Public Function GetDocuments(xmlSearchRequest As String) As String
            Dim returnValue As String = String.Empty
            Dim connection As DocumentAPIPortal.Domain.DocumentAPIServiceConnector = DocumentAPIPortal.Domain.DocumentAPIServiceConnectionFactory.Connection(_configName, _address)
            Try
                returnValue = connection.GetDocuments(xmlSearchRequest)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Follows the same one-connection, one-call, always-disconnect pattern as the other
        ''' methods, forwarding only the internal id.
        ''' </summary>
        Public Function GetDocumentAttachment(internalId As Integer) As String
            Dim returnValue As String = String.Empty
            Dim connection As DocumentAPIPortal.Domain.DocumentAPIServiceConnector = DocumentAPIPortal.Domain.DocumentAPIServiceConnectionFactory.Connection(_configName, _address)
            Try
                returnValue = connection.GetDocumentAttachment(internalId)
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Takes no input, but still opens and closes a separate connection, so repeated calls each
        ''' pay the connection setup cost.
        ''' </summary>
        Public Function GetDocumentTypes() As String
            Dim returnValue As String = String.Empty
            Dim connection As DocumentAPIPortal.Domain.DocumentAPIServiceConnector = DocumentAPIPortal.Domain.DocumentAPIServiceConnectionFactory.Connection(_configName, _address)
            Try
                returnValue = connection.GetDocumentTypes()
            Finally
                connection.Disconnect()
            End Try
            Return returnValue
        End Function

#End Region

#Region "Constructors"

        Public Sub New(ByVal submissionInfo As DocumentPluginSubmissionInfo)
            ' An explicit NullReferenceException is thrown here rather than ArgumentNullException,
            ' so a caller that catches ArgumentException does not catch this case.
            If submissionInfo Is Nothing Then Throw New NullReferenceException("Submission Information is null or can not be found.")
            ' At least one of the two addresses is required. The server address is checked with
            ' IsNullOrEmpty and the Web API address with IsNullOrWhiteSpace, so a Web API address
            ' of only spaces counts as missing.
            If String.IsNullOrEmpty(submissionInfo.DocuProServerAddress) AndAlso String.IsNullOrWhiteSpace(submissionInfo.DocumentWebAPIAddress) Then _
                Throw New ArgumentNullException("DocuPro Server Address AND the Document Web API URI in the Submission Information object are null.")

            ' When both addresses are set, the Web API address wins and the server address and
            ' port are ignored.
            If Not String.IsNullOrWhiteSpace(submissionInfo.DocumentWebAPIAddress) Then
                If String.IsNullOrEmpty(submissionInfo.DocumentWebAPIAddress) Then Throw New ArgumentNullException("Document Web API URI in the Submission Information object is null.")

                _address = submissionInfo.DocumentWebAPIAddress
                _configName = WEB_CONFIG_NAME
            Else
                ' The port is required only on the net.tcp path.
                If String.IsNullOrEmpty(submissionInfo.DocuProServerPort) Then Throw New ArgumentNullException("DocuPro Server Port Number in the Submission Information object is null.")

                _address = String.Format("net.tcp://{0}:{1}", submissionInfo.DocuProServerAddress, submissionInfo.DocuProServerPort)
            End If

        End Sub

#End Region

    End Class
End Namespace
