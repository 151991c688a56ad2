' A client proxy for the document service, with four operations: search documents, fetch a
' document, fetch documents by external id, and fetch an attachment. Each operation has two
' overloads. One takes the request wrapper type and passes it straight to the channel. The other
' builds that wrapper from plain arguments, calls the wrapper overload through the IDocumentAPI
' interface, and returns only the string result. Username and password travel in every request
' body rather than being held by the client.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.ServiceModel

Namespace DocumentApiServiceDev
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these members instead of into them.
    ''' </summary>
    <DebuggerStepThroughAttribute(),
     GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Public Class DocumentAPIClient
        Inherits ClientBase(Of IDocumentAPI)
        Implements IDocumentAPI

        ''' <summary>
        ''' Uses the endpoint set up for IDocumentAPI in the application configuration. ClientBase
        ''' throws if that endpoint cannot be resolved.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' remoteAddress replaces the address of the named configuration endpoint, and its binding
        ''' settings are kept.
        ''' </summary>
        Public Sub New(endpointConfigurationName As String, remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(endpointConfigurationName As String, remoteAddress As EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Sets both binding and address in code, so no configuration entry is needed.
        ''' </summary>
        Public Sub New(binding As Channels.Binding, remoteAddress As EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' EditorBrowsable Advanced hides this wrapper overload from default IntelliSense, which
        ''' steers callers to the plain-argument overload below.
        ''' </summary>
        <EditorBrowsableAttribute(EditorBrowsableState.Advanced)>
        Public Function GetDocuments(request As GetDocumentsRequest) As GetDocumentsResponse Implements IDocumentAPI.GetDocuments
            Return MyBase.Channel.GetDocuments(request)
        End Function

        ''' <summary>
        ''' Callers pass the search request as an XML string, and the reply comes back as a string
        ''' that is not parsed here.
        ''' </summary>
        Public Function GetDocuments(xmlSearchRequest As String, username As String, password As String) As String
            Dim inValue As GetDocumentsRequest = New GetDocumentsRequest()
            inValue.Body = New GetDocumentsRequestBody()
            inValue.Body.xmlSearchRequest = xmlSearchRequest
            inValue.Body.username = username
            inValue.Body.password = password
            ' Casting Me to IDocumentAPI picks the wrapper overload above rather than this one, so
            ' the call reaches the channel.
            Dim retVal As GetDocumentsResponse = CType(Me, IDocumentAPI).GetDocuments(inValue)
            Return retVal.Body.GetDocumentsResult
        End Function

        <EditorBrowsableAttribute(EditorBrowsableState.Advanced)>
        Public Function GetDocument(request As GetDocumentRequest) As GetDocumentResponse Implements IDocumentAPI.GetDocument
            Return MyBase.Channel.GetDocument(request)
        End Function

        ''' <summary>
        ''' returnImage is passed to the service as is; this method does not look at it.
        ''' </summary>
        Public Function GetDocument(internalId As Integer, username As String, password As String, returnImage As Boolean) As String
            Dim inValue As GetDocumentRequest = New GetDocumentRequest()
            inValue.Body = New GetDocumentRequestBody()
            inValue.Body.internalId = internalId
            inValue.Body.username = username
            inValue.Body.password = password
            inValue.Body.returnImage = returnImage
            Dim retVal As GetDocumentResponse = CType(Me, IDocumentAPI).GetDocument(inValue)
            Return retVal.Body.GetDocumentResult
        End Function

        <EditorBrowsableAttribute(EditorBrowsableState.Advanced)>
        Public Function GetDocumentsByExternalId(request As GetDocumentsByExternalIdRequest) As GetDocumentsByExternalIdResponse Implements IDocumentAPI.GetDocumentsByExternalId
            Return MyBase.Channel.GetDocumentsByExternalId(request)
        End Function

        ''' <summary>
        ''' Uses the plural field returnImages, unlike GetDocument's returnImage.
        ''' </summary>
        Public Function GetDocumentsByExternalId(externalId As String, username As String, password As String, returnImages As Boolean) As String
            Dim inValue As GetDocumentsByExternalIdRequest = New GetDocumentsByExternalIdRequest()
            inValue.Body = New GetDocumentsByExternalIdRequestBody()
            inValue.Body.externalId = externalId
            inValue.Body.username = username
            inValue.Body.password = password
            inValue.Body.returnImages = returnImages
            Dim retVal As GetDocumentsByExternalIdResponse = CType(Me, IDocumentAPI).GetDocumentsByExternalId(inValue)
            Return retVal.Body.GetDocumentsByExternalIdResult
        End Function

        <EditorBrowsableAttribute(EditorBrowsableState.Advanced)>
        Public Function GetDocumentAttachment(request As GetDocumentAttachmentRequest) As GetDocumentAttachmentResponse Implements IDocumentAPI.GetDocumentAttachment
            Return MyBase.Channel.GetDocumentAttachment(request)
        End Function

        ''' <summary>
        ''' Takes no image flag, unlike the two fetch methods above.
        ''' </summary>
        Public Function GetDocumentAttachment(internalId As Integer, username As String, password As String) As String
            Dim inValue As GetDocumentAttachmentRequest = New GetDocumentAttachmentRequest()
            inValue.Body = New GetDocumentAttachmentRequestBody()
            inValue.Body.internalId = internalId
            inValue.Body.username = username
            inValue.Body.password = password

            Dim retVal As GetDocumentAttachmentResponse = CType(Me, IDocumentAPI).GetDocumentAttachment(inValue)
            Return retVal.Body.GetDocumentAttachmentResult
        End Function
    End Class
End Namespace
