Namespace eRecordingAlternateDevService
    
    ''' <summary>
    ''' Marks the contract that a client endpoint's contract attribute must name exactly. No
    ''' Namespace is given, so the default tempuri.org namespace applies, and each Action below is
    ''' that namespace, then the contract name IERecordingAlternate, then the operation name. Every
    ''' operation takes username and password as ordinary string parameters and returns one string,
    ''' so credentials travel inside the message body next to the data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="eRecordingAlternateDevService.IERecordingAlternate")>  _
    Public Interface IERecordingAlternate
        
        ''' <summary>
        ''' The tempuri.org Action must match the service's. Sending it to the legacy alternate
        ''' endpoint, which expects its own namespace, fails dispatch.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/SubmitPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' Shares the Action of SubmitPackage. WCF pairs this Task form with the synchronous
        ''' operation, so the server sees one operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/SubmitPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Credentials are per-call parameters here as in every operation. The element names
        ''' packageId, username and password must match the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/GetStatus", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetStatusResponse")>  _
        Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' This is the Task form of GetStatus. It shares both the Action and the reply Action, so
        ''' WCF maps the two methods to one wire operation. The caller only chooses whether to block
        ''' or to await.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/GetStatus", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' It takes the same packageId, username and password parameters as GetStatus. The reply
        ''' string is handed back by the proxy without being parsed or checked.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' This is the awaitable form of RetrieveRecordedPackage. A fault or timeout shows up when
        ''' the returned Task is awaited, not when this method is called.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' It has the same parameters as RetrieveRecordedPackage but its own Action. The service
        ''' routes by Action, so identical arguments reach a different operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' This is the Task form of RetrieveRejectedPackage, paired with it through the same Action
        ''' and reply Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecordingAlternate/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Only credentials are sent. The result is a single string whose format is decided by the
        ''' service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' This is the Task form of GetDocumentTypes. Like the blocking form, it sends only the two
        ''' credential strings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecordingAlternate/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecordingAlternate/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
    End Interface
    
    ''' <summary>
    ''' Proxy that forwards every call to the ClientBase channel. After a fault the channel cannot
    ''' be reused, so the instance must be aborted and replaced.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingAlternateClient
        Inherits System.ServiceModel.ClientBase(Of eRecordingAlternateDevService.IERecordingAlternate)
        Implements eRecordingAlternateDevService.IERecordingAlternate
        
        ''' <summary>
        ''' Requires exactly one configured endpoint named for
        ''' eRecordingAlternateDevService.IERecordingAlternate. Otherwise construction throws.
        ''' </summary>
        Public Sub New()
            ' The endpoint is resolved from configuration by the contract's ConfigurationName. The
            ' channel is not opened here; ClientBase opens it on the first operation call.
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            ' The endpoint is found by its name attribute rather than by contract, so several
            ' endpoints for this contract can coexist in configuration. A name that matches none
            ' makes construction throw.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The binding comes from the named endpoint, and only the address is replaced.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' The string is turned into an EndpointAddress, so it must parse as an absolute URI.
            ' Otherwise construction fails before any call is made.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' It takes a prebuilt EndpointAddress, which can carry an identity or headers that a
            ' plain URI string cannot.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' No configuration is read.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Binding and address are supplied whole, so endpoint behaviors from configuration are
            ' not applied. Any security has to be set on the binding object passed in.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Blocks until the reply or a timeout. Errors arrive as exceptions rather than as the
        ''' return value.
        ''' </summary>
        Public Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String Implements eRecordingAlternateDevService.IERecordingAlternate.SubmitPackage
            ' The Channel property creates the underlying channel on first access. This line only
            ' forwards the three arguments and returns the reply as received.
            Return MyBase.Channel.SubmitPackage(PRIA_Package, username, password)
        End Function
        
        Public Function SubmitPackageAsync(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingAlternateDevService.IERecordingAlternate.SubmitPackageAsync
            ' The Task is returned without being awaited, so exceptions reach whoever awaits it.
            ' No thread is held while the reply is pending.
            Return MyBase.Channel.SubmitPackageAsync(PRIA_Package, username, password)
        End Function
        
        Public Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements eRecordingAlternateDevService.IERecordingAlternate.GetStatus
            ' The identifier and credentials are passed through without any check here, so null or
            ' empty values are sent as they are and judged by the service.
            Return MyBase.Channel.GetStatus(packageId, username, password)
        End Function
        
        Public Function GetStatusAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingAlternateDevService.IERecordingAlternate.GetStatusAsync
            ' It returns the channel's Task unchanged. Cancelling is not possible through this
            ' signature, so only the binding's send timeout ends a stalled call.
            Return MyBase.Channel.GetStatusAsync(packageId, username, password)
        End Function
        
        Public Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements eRecordingAlternateDevService.IERecordingAlternate.RetrieveRecordedPackage
            ' This is a blocking call. If the service replies with a fault, it is raised here as
            ' an exception and no string is returned.
            Return MyBase.Channel.RetrieveRecordedPackage(packageId, username, password)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingAlternateDevService.IERecordingAlternate.RetrieveRecordedPackageAsync
            ' It forwards the call to the channel's Task form of the same operation, so it shares
            ' the blocking form's Action and message shape.
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageId, username, password)
        End Function
        
        Public Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements eRecordingAlternateDevService.IERecordingAlternate.RetrieveRejectedPackage
            ' The parameters and behavior are the same as RetrieveRecordedPackage. Only the Action
            ' differs, and that Action alone selects the service operation.
            Return MyBase.Channel.RetrieveRejectedPackage(packageId, username, password)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingAlternateDevService.IERecordingAlternate.RetrieveRejectedPackageAsync
            ' Any fault or timeout is stored in the returned Task rather than thrown on this line.
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageId, username, password)
        End Function
        
        Public Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String Implements eRecordingAlternateDevService.IERecordingAlternate.GetDocumentTypes
            ' There is no identifier argument, so the same credentials always produce the same
            ' request message.
            Return MyBase.Channel.GetDocumentTypes(username, password)
        End Function
        
        Public Function GetDocumentTypesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingAlternateDevService.IERecordingAlternate.GetDocumentTypesAsync
            ' This is the Task counterpart of GetDocumentTypes, and it ends up on the same
            ' channel.
            Return MyBase.Channel.GetDocumentTypesAsync(username, password)
        End Function
    End Class
End Namespace
