' Stand-in for the maker's eRequest portal library, which cannot be had here: it sends each call
' to the stand-in DocuPro server over HTTP.
Namespace DocuPro_eRequest_Portal.Domain
    Public Enum SourceType
        Service
        LocalPlugin
        BasicService
        AlternateService
    End Enum
End Namespace

Namespace DocuPro_eRequest_Portal.Authentication
    Public Class UserAuthenticationValidator
        Public Sub Validate(user As String, password As String)
            RequireCredentials(user, password)
        End Sub
    End Class
End Namespace

Namespace DocuPro_eRequest_Portal
    Public Class ConnectionFactory
        Public Shared Function Connection(configName As String, address As String, source As Domain.SourceType) As AConnector
            Return New AConnector(BaseAddress(address))
        End Function
    End Class

    Public Class AConnector
        Private ReadOnly _base As String

        Friend Sub New(baseAddress As String)
            _base = baseAddress
        End Sub

        Public Function GetERequestForms() As String
            Return Post(_base, "eRequest", "GetERequestForms", Nothing)
        End Function

        Public Function GetFormFields(formId As Integer) As String
            Return Post(_base, "eRequest", "GetFormFields", Nothing, "formId", formId.ToString())
        End Function

        Public Function GetFieldValueOptions(optionSetId As Integer) As String
            Return Post(_base, "eRequest", "GetFieldValueOptions", Nothing, "optionSetId", optionSetId.ToString())
        End Function

        Public Function TestConnection() As String
            Return Post(_base, "eRequest", "TestConnection", Nothing)
        End Function

        Public Function SubmitERequest(eRequestXml As String) As String
            Return Post(_base, "eRequest", "SubmitERequest", eRequestXml)
        End Function

        Public Sub Disconnect()
        End Sub
    End Class
End Namespace
