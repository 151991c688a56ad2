' Stand-in for the maker's Document API portal library, which cannot be had here: it sends each
' call to the stand-in DocuPro server over HTTP.
Namespace DocumentAPIPortal
    Public Class DocumentWebAPIAuthenticationValidator
        Public Sub Validate(user As String, password As String)
            RequireCredentials(user, password)
        End Sub
    End Class
End Namespace

Namespace DocumentAPIPortal.Domain
    Public Class DocumentAPIServiceConnectionFactory
        Public Shared Function Connection(configName As String, address As String) As DocumentAPIServiceConnector
            Return New DocumentAPIServiceConnector(BaseAddress(address))
        End Function
    End Class

    ''' <summary>
    ''' Every reply is XML with one root element.
    ''' </summary>
    Public Class DocumentAPIServiceConnector
        Private ReadOnly _base As String

        Friend Sub New(baseAddress As String)
            _base = baseAddress
        End Sub

        Public Function GetDocument(internalId As Integer, returnImage As Boolean) As String
            Return Post(_base, "DocumentAPI", "GetDocument", Nothing, "id", internalId.ToString(), "withImage", returnImage.ToString())
        End Function

        Public Function GetDocumentsByExternalId(externalId As String, returnImages As Boolean) As String
            Return Post(_base, "DocumentAPI", "GetDocumentsByExternalId", Nothing, "externalId", externalId, "withImages", returnImages.ToString())
        End Function

        Public Function GetDocuments(xmlSearchRequest As String) As String
            Return Post(_base, "DocumentAPI", "GetDocuments", xmlSearchRequest)
        End Function

        Public Function GetDocumentAttachment(internalId As Integer) As String
            Return Post(_base, "DocumentAPI", "GetDocumentAttachment", Nothing, "id", internalId.ToString())
        End Function

        Public Function GetDocumentTypes() As String
            Return Post(_base, "DocumentAPI", "GetDocumentTypes", Nothing)
        End Function

        Public Sub Disconnect()
        End Sub
    End Class
End Namespace
