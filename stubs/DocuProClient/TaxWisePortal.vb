' Stand-in for the maker's TaxWise portal library, which cannot be had here: it sends each call to
' the stand-in DocuPro server over HTTP.
Namespace DocuPro_TaxWise_Portal.Domain
    Public Enum SourceType
        Service
        LocalPlugin
        BasicService
        AlternateService
    End Enum

    Public Class ConnectionFactory
        Public Shared Function Connection(configName As String, address As String, source As SourceType) As AConnector
            Return New AConnector(BaseAddress(address))
        End Function
    End Class

    Public Class AConnector
        Private ReadOnly _base As String

        Friend Sub New(baseAddress As String)
            _base = baseAddress
        End Sub

        Public Function GetMatchingTitles(titleNumber As String, ownerName As String, issueDate As String, vin As String, salesTaxNumber As String, typeCode As String,
                                          makeCode As String, modelCode As String, bodyTypeCode As String, year As String) As String
            Return Post(_base, "TaxWise", "GetMatchingTitles", Nothing, "titleNumber", titleNumber, "ownerName", ownerName, "issueDate", issueDate,
                        "vin", vin, "salesTaxNumber", salesTaxNumber, "typeCode", typeCode, "makeCode", makeCode, "modelCode", modelCode,
                        "bodyTypeCode", bodyTypeCode, "year", year)
        End Function

        Public Function GetTitle(titleNumber As String) As String
            Return Post(_base, "TaxWise", "GetTitle", Nothing, "titleNumber", titleNumber)
        End Function

        Public Function GetTitles(titleNumbers As String()) As String
            Return Post(_base, "TaxWise", "GetTitles", Nothing, titleNumbers.SelectMany(Function(number) {"titleNumber", number}).ToArray())
        End Function

        Public Function UpdateSalesTaxNumber(titleNumber As String, salesTaxNumber As String) As String
            Return Post(_base, "TaxWise", "UpdateSalesTaxNumber", Nothing, "titleNumber", titleNumber, "salesTaxNumber", salesTaxNumber)
        End Function

        Public Function CanConnect() As String
            Return Post(_base, "TaxWise", "CanConnect", Nothing)
        End Function

        Public Sub Disconnect()
        End Sub
    End Class
End Namespace

Namespace DocuPro_TaxWise_Portal.Authentication
    Public Class UserAuthenticationValidator
        Public Sub Validate(user As String, password As String)
            RequireCredentials(user, password)
        End Sub
    End Class
End Namespace
