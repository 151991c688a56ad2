' Stand-in for the maker's eRecording portal library, which cannot be had here: it sends each call
' to the stand-in DocuPro server over HTTP.
Namespace DocuPro_eRecording_Portal.Domain
    ''' <summary>
    ''' The route a request takes; the eRequest and TaxWise portals keep the same values.
    ''' </summary>
    Public Enum SourceType
        Service
        LocalPlugin
        BasicService
        AlternateService
    End Enum
End Namespace

Namespace DocuPro_eRecording_Portal.Authentication
    Public Class UserAuthenticationValidator
        Public Sub Validate(user As String, password As String)
            RequireCredentials(user, password)
        End Sub
    End Class
End Namespace

Namespace DocuPro_eRecording_Portal
    Public Class ConnectionFactory
        ''' <summary>
        ''' The configuration name and source pick a WCF binding in the real library; over HTTP only
        ''' the address counts.
        ''' </summary>
        Public Shared Function Connection(configName As String, address As String, source As Domain.SourceType) As AConnector
            Return New AConnector(BaseAddress(address))
        End Function
    End Class

    Public Class AConnector
        Private ReadOnly _base As String

        Friend Sub New(baseAddress As String)
            _base = baseAddress
        End Sub

        Public Function TransferPackage(package As String) As String
            Return Post(_base, "eRecording", "SubmitPackage", package)
        End Function

        Public Function GetDocumentTypes() As String
            Return Post(_base, "eRecording", "GetDocumentTypes", Nothing)
        End Function

        Public Function GetDocumentTypesWithFees() As String
            Return Post(_base, "eRecording", "GetDocumentTypesWithFees", Nothing)
        End Function

        Public Function CanConnect() As String
            Return Post(_base, "eRecording", "CanConnect", Nothing)
        End Function

        Public Function GetStatus(packageNumber As String) As String
            Return Post(_base, "eRecording", "GetStatus", Nothing, "packageNumber", packageNumber)
        End Function

        Public Function RetrieveRecordedPackage(packageNumber As String) As String
            Return Post(_base, "eRecording", "RetrieveRecordedPackage", Nothing, "packageNumber", packageNumber)
        End Function

        Public Function RetrieveRejectedPackage(packageNumber As String) As String
            Return Post(_base, "eRecording", "RetrieveRejectedPackage", Nothing, "packageNumber", packageNumber)
        End Function

        ''' <summary>
        ''' HTTP holds no connection between calls, so there is nothing to close.
        ''' </summary>
        Public Sub Disconnect()
        End Sub
    End Class
End Namespace
