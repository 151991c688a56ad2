' Calls a remote SOAP service over WCF to submit recording packages as strings, check their
' status, fetch recorded or rejected results by package id and list document types. IERecording
' declares the operations, and ERecordingClient forwards each one to the channel that its
' ClientBase parent builds. Unlike the alternate contract alongside it, no operation takes a
' username or password, so the calls carry only package data. Each operation comes in a blocking
' form and a Task form that send the same message.
Namespace LegacyERecordingService
    
    ''' <summary>
    ''' Actions are prefixed with IERecording, so they differ from the alternate contract's actions
    ''' even where operation names match, and the two clients cannot stand in for each other against
    ''' one endpoint.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="https://services.recorder.example", ConfigurationName:="LegacyERecordingService.IERecording")>  _
    Public Interface IERecording
        
        ''' <summary>
        ''' The whole package is sent as a single string, and the reply is a single string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecording/SubmitPackage", ReplyAction:="https://services.recorder.example/IERecording/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal PRIA_Package As String) As String
        
        ''' <summary>
        ''' Uses the same Action and ReplyAction as SubmitPackage, so only the client API differs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecording/SubmitPackage", ReplyAction:="https://services.recorder.example/IERecording/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal PRIA_Package As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecording/GetStatus", ReplyAction:="https://services.recorder.example/IERecording/GetStatusResponse")>  _
        Function GetStatus(ByVal packageId As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecording/GetStatus", ReplyAction:="https://services.recorder.example/IERecording/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' Recorded and rejected results come from separate operations keyed by the same packageId.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecording/RetrieveRecordedPackage", ReplyAction:="https://services.recorder.example/IERecording/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageId As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecording/RetrieveRecordedPackage", ReplyAction:="https://services.recorder.example/IERecording/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecording/RetrieveRejectedPackage", ReplyAction:="https://services.recorder.example/IERecording/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageId As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecording/RetrieveRejectedPackage", ReplyAction:="https://services.recorder.example/IERecording/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' This is the only parameterless operation, and its reply is returned as one string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecording/GetDocumentTypes", ReplyAction:="https://services.recorder.example/IERecording/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.recorder.example/IERecording/GetDocumentTypes", ReplyAction:="https://services.recorder.example/IERecording/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String)
    End Interface
    
    ''' <summary>
    ''' ClientBase owns the channel's lifetime: call Close when done, or Abort after a fault, since
    ''' a faulted channel cannot be used again.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingClient
        Inherits System.ServiceModel.ClientBase(Of LegacyERecordingService.IERecording)
        Implements LegacyERecordingService.IERecording
        
        ''' <summary>
        ''' Needs exactly one endpoint in configuration with the contract
        ''' LegacyERecordingService.IERecording, otherwise construction fails.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a configured endpoint by name when more than one uses this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the named endpoint's binding but replaces its address with the given URI string.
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
        ''' Builds the client from code alone, without reading configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Forwards to MyBase.Channel, opening it on first use, and service faults and transport
        ''' errors arrive as exceptions.
        ''' </summary>
        Public Function SubmitPackage(ByVal PRIA_Package As String) As String Implements LegacyERecordingService.IERecording.SubmitPackage
            Return MyBase.Channel.SubmitPackage(PRIA_Package)
        End Function
        
        Public Function SubmitPackageAsync(ByVal PRIA_Package As String) As System.Threading.Tasks.Task(Of String) Implements LegacyERecordingService.IERecording.SubmitPackageAsync
            Return MyBase.Channel.SubmitPackageAsync(PRIA_Package)
        End Function
        
        ''' <summary>
        ''' Blocks until the status reply arrives or the binding's timeout ends the call.
        ''' </summary>
        Public Function GetStatus(ByVal packageId As String) As String Implements LegacyERecordingService.IERecording.GetStatus
            Return MyBase.Channel.GetStatus(packageId)
        End Function
        
        Public Function GetStatusAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String) Implements LegacyERecordingService.IERecording.GetStatusAsync
            Return MyBase.Channel.GetStatusAsync(packageId)
        End Function
        
        Public Function RetrieveRecordedPackage(ByVal packageId As String) As String Implements LegacyERecordingService.IERecording.RetrieveRecordedPackage
            Return MyBase.Channel.RetrieveRecordedPackage(packageId)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String) Implements LegacyERecordingService.IERecording.RetrieveRecordedPackageAsync
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageId)
        End Function
        
        ''' <summary>
        ''' Blocks until the rejected-package reply arrives or the binding's timeout ends the call.
        ''' </summary>
        Public Function RetrieveRejectedPackage(ByVal packageId As String) As String Implements LegacyERecordingService.IERecording.RetrieveRejectedPackage
            Return MyBase.Channel.RetrieveRejectedPackage(packageId)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageId As String) As System.Threading.Tasks.Task(Of String) Implements LegacyERecordingService.IERecording.RetrieveRejectedPackageAsync
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageId)
        End Function
        
        ''' <summary>
        ''' Calls the channel with no arguments, matching the contract.
        ''' </summary>
        Public Function GetDocumentTypes() As String Implements LegacyERecordingService.IERecording.GetDocumentTypes
            Return MyBase.Channel.GetDocumentTypes()
        End Function
        
        ''' <summary>
        ''' Returns the channel's task directly, so errors are observed when it is awaited.
        ''' </summary>
        Public Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String) Implements LegacyERecordingService.IERecording.GetDocumentTypesAsync
            Return MyBase.Channel.GetDocumentTypesAsync()
        End Function
    End Class
End Namespace
