' Stand-in for the maker's common DocuPro library, which cannot be had here: the Document API's
' submission info, its search query and its method numbers.
Imports System.Xml.Linq

Namespace DocuPro.Common.DocumentAPI
    ''' <summary>
    ''' Either the server address and port or the Web API address is filled in.
    ''' </summary>
    Public Class DocumentPluginSubmissionInfo
        Public Property DocuProServerAddress As String
        Public Property DocuProServerPort As String
        Public Property DocumentWebAPIAddress As String
    End Class

    ''' <summary>
    ''' ToString gives the XML query that the server reads:
    ''' &lt;DocumentQuery MaxRecords="n"&gt; with a Filter or RangeFilter element per criterion.
    ''' </summary>
    Public Class TylerDocumentQuery
        Private ReadOnly _filters As New List(Of XElement)

        Public Property MaxRecords As Integer = 500

        Public Sub AddFilter(name As String, value As String)
            _filters.Add(New XElement("Filter", New XAttribute("Name", name), New XAttribute("Value", value)))
        End Sub

        Public Sub AddRangeFilter(name As String, fromValue As String, toValue As String)
            _filters.Add(New XElement("RangeFilter", New XAttribute("Name", name), New XAttribute("From", fromValue), New XAttribute("To", toValue)))
        End Sub

        Public Overrides Function ToString() As String
            Return New XElement("DocumentQuery", New XAttribute("MaxRecords", MaxRecords), _filters).ToString()
        End Function
    End Class
End Namespace

Namespace DocuPro.Common.Enums
    ''' <summary>
    ''' The Document API tab's list items carry these numbers as their Tag.
    ''' </summary>
    Public Enum DocumentAPIMethods
        GetDocument = 1
        GetDocumentExternalId = 2
        GetDocuments = 3
        GetDocumentAttachment = 4
    End Enum
End Namespace
