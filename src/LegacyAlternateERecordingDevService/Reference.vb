' Calls a remote SOAP service over WCF to submit recording packages as strings, query their
' status, fetch recorded or rejected results by package id and list document types.
' IERecordingAlternate declares the operations, and ERecordingAlternateClient implements it by
' handing each call to the channel that its ClientBase parent builds, either from configuration or
' from an explicit binding and address. Every operation also takes a username and password as
' plain message parameters, so each call carries its own credentials and none relies on an earlier
' call. Each operation comes in a blocking form and a Task-returning form that send the same
' message.
Namespace LegacyAlternateERecordingDevService
    
    ''' <summary>
    ''' The namespace and ConfigurationName here set two things: the SOAP action prefix, and the
    ''' contract name that an endpoint entry in the application's configuration must name. Changing
    ''' either breaks matching with the service or with that configuration.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="https://services.recorder.example", ConfigurationName:="LegacyAlternateERecordingDevService.IERecordingAlternate")>  _
    Public Interface IERecordingAlternate
        
        ''' <summary>
        ''' The package travels as one string and the reply comes back as one string, so any
        ''' structure inside either is built and parsed by the caller.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecordingAlternate/SubmitPackage", ReplyAction:="https://services.recorder.example/IERecordingAlternate/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String
        
        ''' <summary>
        ''' Shares its Action and ReplyAction with SubmitPackage, so the service receives the same
        ''' message. Only the client side differs: it returns a Task that completes when the reply
        ''' arrives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecordingAlternate/SubmitPackage", ReplyAction:="https://services.recorder.example/IERecordingAlternate/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Identifies the package by the packageId string alone, and no client-side state ties it
        ''' to an earlier submission.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecordingAlternate/GetStatus", ReplyAction:="https://services.recorder.example/IERecordingAlternate/GetStatusResponse")>  _
        Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecordingAlternate/GetStatus", ReplyAction:="https://services.recorder.example/IERecordingAlternate/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Recorded and rejected retrieval are separate operations with separate actions, so the
        ''' caller chooses which outcome to fetch for a given packageId.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecordingAlternate/RetrieveRecordedPackage", ReplyAction:="https://services.recorder.example/IERecordingAlternate/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecordingAlternate/RetrieveRecordedPackage", ReplyAction:="https://services.recorder.example/IERecordingAlternate/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecordingAlternate/RetrieveRejectedPackage", ReplyAction:="https://services.recorder.example/IERecordingAlternate/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecordingAlternate/RetrieveRejectedPackage", ReplyAction:="https://services.recorder.example/IERecordingAlternate/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' This is the only operation with no package argument, so it takes just the two credential
        ''' strings.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecordingAlternate/GetDocumentTypes", ReplyAction:="https://services.recorder.example/IERecordingAlternate/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecordingAlternate/GetDocumentTypes", ReplyAction:="https://services.recorder.example/IERecordingAlternate/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String)
    End Interface
    
    ''' <summary>
    ''' Inherits channel creation, opening and closing from ClientBase, and DebuggerStepThrough
    ''' makes the debugger step over these one-line forwarding methods. Once the underlying channel
    ''' faults, the instance cannot be reused and a new client has to be created.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingAlternateClient
        Inherits System.ServiceModel.ClientBase(Of LegacyAlternateERecordingDevService.IERecordingAlternate)
        Implements LegacyAlternateERecordingDevService.IERecordingAlternate
        
        ''' <summary>
        ''' Uses the sole endpoint in configuration whose contract is the ConfigurationName above,
        ''' and construction fails if there is none or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Picks a configured endpoint by its name, which is needed when several endpoints share
        ''' this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Takes the binding and behaviours from the named endpoint but sends to remoteAddress
        ''' instead of the configured address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string form, except that an EndpointAddress can also carry identity and
        ''' headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration at all, because the caller supplies both the binding and the
        ''' address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Each method forwards straight to MyBase.Channel, which is created on first use. A SOAP
        ''' fault or transport error surfaces here as an exception rather than as a returned string.
        ''' </summary>
        Public Function SubmitPackage(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As String Implements LegacyAlternateERecordingDevService.IERecordingAlternate.SubmitPackage
            Return MyBase.Channel.SubmitPackage(PRIA_Package, username, password)
        End Function
        
        ''' <summary>
        ''' Returns the channel's Task without awaiting it, so any failure is seen when the caller
        ''' awaits the task.
        ''' </summary>
        Public Function SubmitPackageAsync(ByVal PRIA_Package As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements LegacyAlternateERecordingDevService.IERecordingAlternate.SubmitPackageAsync
            Return MyBase.Channel.SubmitPackageAsync(PRIA_Package, username, password)
        End Function
        
        Public Function GetStatus(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements LegacyAlternateERecordingDevService.IERecordingAlternate.GetStatus
            Return MyBase.Channel.GetStatus(packageId, username, password)
        End Function
        
        Public Function GetStatusAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements LegacyAlternateERecordingDevService.IERecordingAlternate.GetStatusAsync
            Return MyBase.Channel.GetStatusAsync(packageId, username, password)
        End Function
        
        Public Function RetrieveRecordedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements LegacyAlternateERecordingDevService.IERecordingAlternate.RetrieveRecordedPackage
            Return MyBase.Channel.RetrieveRecordedPackage(packageId, username, password)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements LegacyAlternateERecordingDevService.IERecordingAlternate.RetrieveRecordedPackageAsync
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageId, username, password)
        End Function
        
        ''' <summary>
        ''' Blocks until the rejected-package reply arrives or the binding's timeout ends the call.
        ''' </summary>
        Public Function RetrieveRejectedPackage(ByVal packageId As String, ByVal username As String, ByVal password As String) As String Implements LegacyAlternateERecordingDevService.IERecordingAlternate.RetrieveRejectedPackage
            Return MyBase.Channel.RetrieveRejectedPackage(packageId, username, password)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageId As String, ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements LegacyAlternateERecordingDevService.IERecordingAlternate.RetrieveRejectedPackageAsync
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageId, username, password)
        End Function
        
        ''' <summary>
        ''' Passes only the two credential arguments, matching the contract's two-parameter
        ''' signature.
        ''' </summary>
        Public Function GetDocumentTypes(ByVal username As String, ByVal password As String) As String Implements LegacyAlternateERecordingDevService.IERecordingAlternate.GetDocumentTypes
            Return MyBase.Channel.GetDocumentTypes(username, password)
        End Function
        
        ''' <summary>
        ''' Like the other asynchronous forms, it does no work of its own beyond starting the
        ''' channel call and handing back its task.
        ''' </summary>
        Public Function GetDocumentTypesAsync(ByVal username As String, ByVal password As String) As System.Threading.Tasks.Task(Of String) Implements LegacyAlternateERecordingDevService.IERecordingAlternate.GetDocumentTypesAsync
            Return MyBase.Channel.GetDocumentTypesAsync(username, password)
        End Function
    End Class
End Namespace
