Namespace eRecordingDevService
    
    ''' <summary>
    ''' Its ConfigurationName, eRecordingDevService.IERecording, is what a client endpoint's
    ''' contract attribute must name. Every Action uses the tempuri.org namespace and the contract
    ''' name IERecording, so messages from this proxy do not match the IERecordingAlternate
    ''' operations. No operation carries username or password parameters, so nothing in the message
    ''' body identifies the caller.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="eRecordingDevService.IERecording")>  _
    Public Interface IERecording
        
        ''' <summary>
        ''' The element name priaPackage differs from the legacy PRIA_Package, so renaming this
        ''' parameter breaks the match with the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/SubmitPackage", ReplyAction:="http://tempuri.org/IERecording/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal priaPackage As String) As String
        
        ''' <summary>
        ''' Same Action as SubmitPackage. This is the Task form of the same operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/SubmitPackage", ReplyAction:="http://tempuri.org/IERecording/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal priaPackage As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' The package identifier is sent as packageNumber, not packageId as in the other
        ''' contracts.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/GetStatus", ReplyAction:="http://tempuri.org/IERecording/GetStatusResponse")>  _
        Function GetStatus(ByVal packageNumber As String) As String
        
        ''' <summary>
        ''' This Task form shares GetStatus's Action, so both map to one wire operation. The
        ''' argument element is packageNumber here too.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/GetStatus", ReplyAction:="http://tempuri.org/IERecording/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' The packageNumber string is sent as it is, and the reply string is returned unparsed.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecording/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageNumber As String) As String
        
        ''' <summary>
        ''' This is the awaitable form of RetrieveRecordedPackage. Faults appear when the Task is
        ''' awaited.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/RetrieveRecordedPackage", ReplyAction:="http://tempuri.org/IERecording/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' It has the same single argument as RetrieveRecordedPackage. Its separate Action routes
        ''' it to a different service operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecording/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageNumber As String) As String
        
        ''' <summary>
        ''' This is the Task form of RetrieveRejectedPackage, paired with it through the identical
        ''' Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/RetrieveRejectedPackage", ReplyAction:="http://tempuri.org/IERecording/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Has no parameters.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecording/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes() As String
        
        ''' <summary>
        ''' This is the Task form of GetDocumentTypes and sends an empty request body.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IERecording/GetDocumentTypes", ReplyAction:="http://tempuri.org/IERecording/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String)
    End Interface
    
    ''' <summary>
    ''' Forwarding proxy. Once its channel faults it must be aborted and replaced, not reused.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingClient
        Inherits System.ServiceModel.ClientBase(Of eRecordingDevService.IERecording)
        Implements eRecordingDevService.IERecording
        
        ''' <summary>
        ''' Throws when the configuration has no endpoint, or more than one, for
        ''' eRecordingDevService.IERecording.
        ''' </summary>
        Public Sub New()
            ' The endpoint is looked up by the contract's ConfigurationName, and the channel opens
            ' on the first call rather than here.
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            ' It selects the endpoint by its name attribute. A name with no matching configuration
            ' entry makes construction throw.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Only the address is overridden, and the binding is still taken from configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' The string must be a valid absolute URI, because it is turned into an
            ' EndpointAddress during construction.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' It accepts a ready EndpointAddress, which can carry an identity or headers as well
            ' as the URI.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Independent of configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Configuration behaviors are not applied, so security or credentials must come from
            ' the binding and the ClientCredentials set on this instance.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Function SubmitPackage(ByVal priaPackage As String) As String Implements eRecordingDevService.IERecording.SubmitPackage
            ' The package string is forwarded without inspection. A fault reply is raised as an
            ' exception instead of being returned.
            Return MyBase.Channel.SubmitPackage(priaPackage)
        End Function
        
        Public Function SubmitPackageAsync(ByVal priaPackage As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingDevService.IERecording.SubmitPackageAsync
            ' The channel's Task is returned unawaited, so errors surface to whoever awaits it.
            Return MyBase.Channel.SubmitPackageAsync(priaPackage)
        End Function
        
        Public Function GetStatus(ByVal packageNumber As String) As String Implements eRecordingDevService.IERecording.GetStatus
            ' This is a blocking call that waits until a reply arrives or the binding's send
            ' timeout expires.
            Return MyBase.Channel.GetStatus(packageNumber)
        End Function
        
        Public Function GetStatusAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingDevService.IERecording.GetStatusAsync
            ' It hands back the channel's Task unchanged, so the caller's await decides where
            ' continuations run.
            Return MyBase.Channel.GetStatusAsync(packageNumber)
        End Function
        
        Public Function RetrieveRecordedPackage(ByVal packageNumber As String) As String Implements eRecordingDevService.IERecording.RetrieveRecordedPackage
            ' Only packageNumber is sent, and the result string is returned as the service
            ' produced it.
            Return MyBase.Channel.RetrieveRecordedPackage(packageNumber)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingDevService.IERecording.RetrieveRecordedPackageAsync
            ' It forwards to the channel's asynchronous form of the same operation.
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageNumber)
        End Function
        
        Public Function RetrieveRejectedPackage(ByVal packageNumber As String) As String Implements eRecordingDevService.IERecording.RetrieveRejectedPackage
            ' This has the same shape as RetrieveRecordedPackage. The Action alone makes the
            ' service treat it as a different request.
            Return MyBase.Channel.RetrieveRejectedPackage(packageNumber)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingDevService.IERecording.RetrieveRejectedPackageAsync
            ' Faults and timeouts are stored in the returned Task.
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageNumber)
        End Function
        
        Public Function GetDocumentTypes() As String Implements eRecordingDevService.IERecording.GetDocumentTypes
            ' The call is made with no arguments, so every call sends the same request.
            Return MyBase.Channel.GetDocumentTypes()
        End Function
        
        Public Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String) Implements eRecordingDevService.IERecording.GetDocumentTypesAsync
            ' This is the awaitable version of GetDocumentTypes on the same channel.
            Return MyBase.Channel.GetDocumentTypesAsync()
        End Function
    End Class
End Namespace
