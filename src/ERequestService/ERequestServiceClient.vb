' A client proxy for the e-request service, covering four operations: list forms, get a form's
' fields, get a lookup's value options, and test the connection. Every method passes its arguments
' straight to the ClientBase channel, with no request wrapper. Each operation comes as a blocking
' call and a Task-based Async twin. Credentials go with every call, so the client holds no login
' state between calls.
Imports System.CodeDom.Compiler
Imports System.ServiceModel

Namespace ERequestService

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
    Public Class ERequestServiceClient
        Inherits System.ServiceModel.ClientBase(Of IERequestService)
        Implements IERequestService

        ''' <summary>
        ''' Needs a single IERequestService endpoint in the application configuration; ClientBase
        ''' throws otherwise.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        Public Sub New(endpointConfigurationName As String, remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(endpointConfigurationName As String, remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Takes binding and address from the caller, so no configuration is read.
        ''' </summary>
        Public Sub New(binding As System.ServiceModel.Channels.Binding, remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Returns the service's reply string unchanged, without parsing it.
        ''' </summary>
        Public Function GetERequestForms(userName As String, password As String) As String Implements IERequestService.GetERequestForms
            Return MyBase.Channel.GetERequestForms(userName, password)
        End Function

        ''' <summary>
        ''' Returns the channel's Task without awaiting it, so a service fault appears when the
        ''' caller awaits.
        ''' </summary>
        Public Function GetERequestFormsAsync(userName As String, password As String) As System.Threading.Tasks.Task(Of String) Implements IERequestService.GetERequestFormsAsync
            Return MyBase.Channel.GetERequestFormsAsync(userName, password)
        End Function

        ''' <summary>
        ''' eRequestFormId picks the form whose fields are returned.
        ''' </summary>
        Public Function GetFormFields(eRequestFormId As Integer, userName As String, password As String) As String Implements IERequestService.GetFormFields
            Return MyBase.Channel.GetFormFields(eRequestFormId, userName, password)
        End Function

        Public Function GetFormFieldsAsync(eRequestFormId As Integer, userName As String, password As String) As System.Threading.Tasks.Task(Of String) Implements IERequestService.GetFormFieldsAsync
            Return MyBase.Channel.GetFormFieldsAsync(eRequestFormId, userName, password)
        End Function

        Public Function GetFieldValueOptions(lookupId As Integer, userName As String, password As String) As String Implements IERequestService.GetFieldValueOptions
            Return MyBase.Channel.GetFieldValueOptions(lookupId, userName, password)
        End Function

        Public Function GetFieldValueOptionsAsync(lookupId As Integer, userName As String, password As String) As System.Threading.Tasks.Task(Of String) Implements IERequestService.GetFieldValueOptionsAsync
            Return MyBase.Channel.GetFieldValueOptionsAsync(lookupId, userName, password)
        End Function

        ''' <summary>
        ''' Returns the service's Boolean; a transport failure surfaces as an exception, not as
        ''' False.
        ''' </summary>
        Public Function TestConnection(userName As String, password As String) As Boolean Implements IERequestService.TestConnection
            Return MyBase.Channel.TestConnection(userName, password)
        End Function

        Public Function TestConnectionAsync(userName As String, password As String) As System.Threading.Tasks.Task(Of Boolean) Implements IERequestService.TestConnectionAsync
            Return MyBase.Channel.TestConnectionAsync(userName, password)
        End Function
    End Class
End Namespace
