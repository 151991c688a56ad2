' Declares a service contract for submitting a package, checking its status, fetching its recorded
' or rejected result and listing document types, plus a client class that forwards each call to a
' channel. Each operation comes in a blocking form and a Task-returning form that share the same
' Action and ReplyAction, so both map to one operation on the wire. All input and output are plain
' strings, and the status and retrieval calls take a package number as their key. The client adds
' no parsing, validation or error handling, so faults and communication exceptions reach the
' caller unchanged.
Option Strict On
Option Explicit On


Namespace eRecordingServiceDev
    
    ''' <summary>
    ''' ConfigurationName is the contract name that an endpoint in the application configuration
    ''' must use for the named-endpoint constructors to find it. The Namespace value is part of
    ''' every Action below, so changing it breaks matching with the server.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="https://services.zenrator-inc.net", ConfigurationName:="eRecordingServiceDev.IERecording")>  _
    Public Interface IERecording
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.zenrator-inc.net/IERecording/SubmitPackage", ReplyAction:="https://services.zenrator-inc.net/IERecording/SubmitPackageResponse")>  _
        Function SubmitPackage(ByVal priaPackage As String) As String
        
        ''' <summary>
        ''' This reuses SubmitPackage's Action, so both methods map to one operation. If the two
        ''' strings drifted apart, this variant would address a different operation than the
        ''' blocking one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.zenrator-inc.net/IERecording/SubmitPackage", ReplyAction:="https://services.zenrator-inc.net/IERecording/SubmitPackageResponse")>  _
        Function SubmitPackageAsync(ByVal priaPackage As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.zenrator-inc.net/IERecording/GetStatus", ReplyAction:="https://services.zenrator-inc.net/IERecording/GetStatusResponse")>  _
        Function GetStatus(ByVal packageNumber As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.zenrator-inc.net/IERecording/GetStatus", ReplyAction:="https://services.zenrator-inc.net/IERecording/GetStatusResponse")>  _
        Function GetStatusAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.zenrator-inc.net/IERecording/RetrieveRecordedPackage", ReplyAction:="https://services.zenrator-inc.net/IERecording/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackage(ByVal packageNumber As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.zenrator-inc.net/IERecording/RetrieveRecordedPackage", ReplyAction:="https://services.zenrator-inc.net/IERecording/RetrieveRecordedPackageResponse")>  _
        Function RetrieveRecordedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        ''' <summary>
        ''' This has the same shape as RetrieveRecordedPackage: a package number goes in and a
        ''' string comes back. Only the Action chooses which server operation runs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.zenrator-inc.net/IERecording/RetrieveRejectedPackage", ReplyAction:="https://services.zenrator-inc.net/IERecording/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackage(ByVal packageNumber As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.zenrator-inc.net/IERecording/RetrieveRejectedPackage", ReplyAction:="https://services.zenrator-inc.net/IERecording/RetrieveRejectedPackageResponse")>  _
        Function RetrieveRejectedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.zenrator-inc.net/IERecording/GetDocumentTypes", ReplyAction:="https://services.zenrator-inc.net/IERecording/GetDocumentTypesResponse")>  _
        Function GetDocumentTypes() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="https://services.zenrator-inc.net/IERecording/GetDocumentTypes", ReplyAction:="https://services.zenrator-inc.net/IERecording/GetDocumentTypesResponse")>  _
        Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String)
    End Interface
    
    ''' <summary>
    ''' ClientBase owns the channel and its lifetime, so an instance should be closed or aborted
    ''' after use. DebuggerStepThrough keeps the debugger from stepping into these pass-through
    ''' members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class ERecordingClient
        Inherits System.ServiceModel.ClientBase(Of eRecordingServiceDev.IERecording)
        Implements eRecordingServiceDev.IERecording
        
        ''' <summary>
        ''' This takes the endpoint for this contract from the application configuration. ClientBase
        ''' throws if the configuration holds no such endpoint, or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' endpointConfigurationName selects one named endpoint when the configuration defines
        ''' several for this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' remoteAddress replaces the configured address, while the binding and behaviors still
        ''' come from the named endpoint.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Binding and address are given in code here, so no configuration entry is needed.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' The whole package travels as one string argument. Channel is created by ClientBase and
        ''' reused for later calls on this instance.
        ''' </summary>
        Public Function SubmitPackage(ByVal priaPackage As String) As String Implements eRecordingServiceDev.IERecording.SubmitPackage
            Return MyBase.Channel.SubmitPackage(priaPackage)
        End Function
        
        ''' <summary>
        ''' The Task is returned without awaiting, so faults from the call surface when the caller
        ''' awaits it, not here.
        ''' </summary>
        Public Function SubmitPackageAsync(ByVal priaPackage As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingServiceDev.IERecording.SubmitPackageAsync
            Return MyBase.Channel.SubmitPackageAsync(priaPackage)
        End Function
        
        ''' <summary>
        ''' The reply string is passed through as returned, with no interpretation of status values.
        ''' </summary>
        Public Function GetStatus(ByVal packageNumber As String) As String Implements eRecordingServiceDev.IERecording.GetStatus
            Return MyBase.Channel.GetStatus(packageNumber)
        End Function
        
        Public Function GetStatusAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingServiceDev.IERecording.GetStatusAsync
            Return MyBase.Channel.GetStatusAsync(packageNumber)
        End Function
        
        Public Function RetrieveRecordedPackage(ByVal packageNumber As String) As String Implements eRecordingServiceDev.IERecording.RetrieveRecordedPackage
            Return MyBase.Channel.RetrieveRecordedPackage(packageNumber)
        End Function
        
        Public Function RetrieveRecordedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingServiceDev.IERecording.RetrieveRecordedPackageAsync
            Return MyBase.Channel.RetrieveRecordedPackageAsync(packageNumber)
        End Function
        
        ''' <summary>
        ''' This uses the same package-number key as GetStatus and RetrieveRecordedPackage. Any
        ''' distinction between recorded and rejected results is made by the server.
        ''' </summary>
        Public Function RetrieveRejectedPackage(ByVal packageNumber As String) As String Implements eRecordingServiceDev.IERecording.RetrieveRejectedPackage
            Return MyBase.Channel.RetrieveRejectedPackage(packageNumber)
        End Function
        
        Public Function RetrieveRejectedPackageAsync(ByVal packageNumber As String) As System.Threading.Tasks.Task(Of String) Implements eRecordingServiceDev.IERecording.RetrieveRejectedPackageAsync
            Return MyBase.Channel.RetrieveRejectedPackageAsync(packageNumber)
        End Function
        
        ''' <summary>
        ''' This operation takes no input. VB allows the call without parentheses, so this still
        ''' invokes the operation rather than referring to it.
        ''' </summary>
        Public Function GetDocumentTypes() As String Implements eRecordingServiceDev.IERecording.GetDocumentTypes
            Return MyBase.Channel.GetDocumentTypes
        End Function
        
        ''' <summary>
        ''' Like the other async members, this hands back the channel's Task directly.
        ''' </summary>
        Public Function GetDocumentTypesAsync() As System.Threading.Tasks.Task(Of String) Implements eRecordingServiceDev.IERecording.GetDocumentTypesAsync
            Return MyBase.Channel.GetDocumentTypesAsync
        End Function
    End Class
End Namespace
