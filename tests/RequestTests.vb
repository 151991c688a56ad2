Imports CalroDor.Domain
Imports DocuPro.Common.DocumentAPI
Imports DocuPro_eRecording_Portal.Domain
Imports Xunit

''' <summary>
''' The request tabs' jobs, through the program's proxies as the tabs create them, against the
''' stand-in server.
''' </summary>
<Collection("Server")>
Public Class RequestTests
    Private ReadOnly _server As ServerFixture

    Public Sub New(server As ServerFixture)
        _server = server
    End Sub

    ''' <summary>
    ''' Builds a LocalPlugin proxy from the fixture's address and port; the port is passed as a
    ''' string, as the settings hold it.
    ''' </summary>
    Private Function eRecording() As Domain.eRecordingProxy
        Return New Domain.eRecordingProxy(New Settings.SubmissionInformation With {.ERecordingPluginAddress = "127.0.0.1", .ERecordingPluginPort = _server.Port.ToString()}, SourceType.LocalPlugin)
    End Function

    <Fact>
    Public Sub SubmittedPackageIsRecordedAndFoundByItsNumber()
        Dim proxy = eRecording()
        ' The receipt carries both the package number and the status; GetStatus and
        ' RetrieveRecordedPackage are then looked up by that number.
        Dim receipt = XElement.Parse(proxy.SubmitPackage("<PRIA_DOCUMENT><Vendor>SIMP</Vendor></PRIA_DOCUMENT>"))
        Dim number = receipt.<PackageNumber>.Value
        Assert.Equal("Recorded", receipt.<Status>.Value)
        Assert.Equal("Recorded", XElement.Parse(proxy.GetStatus(number)).<Status>.Value)
        ' The descendant axis finds Vendor at any depth, so the check holds however the recorded
        ' package wraps the submitted document.
        Assert.Equal("SIMP", XElement.Parse(proxy.RetrieveRecordedPackage(number))...<Vendor>.Value)
    End Sub

    <Fact>
    Public Sub MalformedPackageIsRejectedAndNotRecorded()
        Dim proxy = eRecording()
        ' The root element is never closed, so the package is not well-formed XML.
        Dim receipt = XElement.Parse(proxy.SubmitPackage("<PRIA_DOCUMENT>"))
        Dim number = receipt.<PackageNumber>.Value
        Assert.Equal("Rejected", receipt.<Status>.Value)
        Dim rejected = XElement.Parse(proxy.RetrieveRejectedPackage(number))
        ' The rejected package comes back with the submitted text unchanged and a non-empty
        ' reason.
        Assert.Equal("<PRIA_DOCUMENT>", rejected.<Package>.Value)
        Assert.NotEmpty(rejected.<Reason>.Value)
        ' Asking for a rejected package as recorded throws, and the message names the package
        ' number.
        Dim notRecorded = Assert.Throws(Of InvalidOperationException)(Function() proxy.RetrieveRecordedPackage(number))
        Assert.Contains(number, notRecorded.Message)
    End Sub

    <Fact>
    Public Sub DocumentTypesWithFeesListEachFee()
        Dim types = XElement.Parse(eRecording().GetDocumentTypesWithFees())
        ' Single throws if DEED is missing or listed twice, so exactly one DEED entry is required.
        Assert.Equal("26.00", types.<DocumentType>.Single(Function(t) t.@Code = "DEED").@Fee)
    End Sub

    <Fact>
    Public Sub MissingPluginAddressThrowsTheProxysOwnMessage()
        ' A new SubmissionInformation has no plugin address, so the constructor throws before any
        ' call is made.
        Dim missing = Assert.Throws(Of ArgumentNullException)(Function() New Domain.eRecordingProxy(New Settings.SubmissionInformation, SourceType.LocalPlugin))
        Assert.Contains("DocuPro Server Address in the Submission Information object is null.", missing.Message)
    End Sub

    <Fact>
    Public Sub EachServiceRouteTakesItsOwnUrl()
        ' Only the basic service URL is set, so the Service route must fail and the BasicService
        ' route must work, showing each SourceType reads its own field.
        Dim info As New Settings.SubmissionInformation With {.ERecordingPluginAddress = "127.0.0.1", .ERecordingBasicServiceURL = _server.BaseUrl}
        Dim noServiceUrl = Assert.Throws(Of ArgumentNullException)(Function() New Domain.eRecordingProxy(info, SourceType.Service))
        Assert.Contains("eRecording Service URL in the Submission Information object is null.", noServiceUrl.Message)
        ' CanConnect returns its answer as the string "True", not as a Boolean.
        Assert.Equal("True", New Domain.eRecordingProxy(info, SourceType.BasicService).CanConnect())
    End Sub

    <Fact>
    Public Sub ERequestFormsFieldsAndSubmissionThroughTheBasicService()
        Dim info As New Settings.ERequestSubmissionInformation With {.ERequestPluginAddress = "127.0.0.1", .ERequestBasicServiceURL = _server.BaseUrl}
        Dim proxy As New eRequestProxy(info, SourceType.BasicService)
        ' CInt needs the first form's Id to be numeric; the same Id then ties the fields and the
        ' submission to that form.
        Dim form = XElement.Parse(proxy.GetForms()).<Form>.First()
        Dim fields = XElement.Parse(proxy.GetFormFields(CInt(form.@Id)))
        Assert.Equal(form.@Id, fields.@FormId)
        Assert.NotEmpty(fields.<Field>)
        Dim receipt = XElement.Parse(proxy.SubmitERequest($"<ERequest FormId=""{form.@Id}"" />"))
        Assert.NotEmpty(receipt.<ReceiptNumber>.Value)
    End Sub

    <Fact>
    Public Sub TaxWiseTitlesAreMatchedUpdatedAndListed()
        Dim info As New Settings.TaxWiseSubmissionInformation With {.TaxWisePluginAddress = "127.0.0.1", .TaxWisePluginPort = _server.Port.ToString()}
        Dim proxy As New TaxWiseProxy(info, SourceType.LocalPlugin)
        ' Only the second of the ten search arguments is filled; two of the three titles match it.
        Dim matching = XElement.Parse(proxy.GetMatchingTitles("", "John Smith", "", "", "", "", "", "", "", ""))
        Assert.Equal({"T1001", "T1003"}, matching.<Title>.Select(Function(t) t.@TitleNumber))
        ' This update changes the server's data for every later test in the collection that reads
        ' T1003.
        proxy.UpdateSalesTaxNumber("T1003", "ST-9001")
        Assert.Equal("ST-9001", XElement.Parse(proxy.GetTitle("T1003")).@SalesTaxNumber)
        ' GetTitles takes title numbers joined by a pipe and returns them in that order.
        Assert.Equal({"T1001", "T1002"}, XElement.Parse(proxy.GetTitles("T1001|T1002")).<Title>.Select(Function(t) t.@TitleNumber))
    End Sub

    Private Function documents() As DocumentWebAPIProxy
        Return New DocumentWebAPIProxy(New DocumentPluginSubmissionInfo With {.DocuProServerAddress = "127.0.0.1", .DocuProServerPort = _server.Port.ToString()})
    End Function

    <Fact>
    Public Sub DocumentComesWithItsImageOnlyWhenAsked()
        Assert.NotEmpty(XElement.Parse(documents().GetDocument(1, True)).<Image>.Value)
        ' This proxy reaches the server through the Web API URL rather than the address and port,
        ' and with False the Image element is absent, not merely empty.
        Dim webAPI As New DocumentWebAPIProxy(New DocumentPluginSubmissionInfo With {.DocumentWebAPIAddress = _server.BaseUrl})
        Dim withoutImage = XElement.Parse(webAPI.GetDocument(1, False))
        Assert.Equal("1", withoutImage.@Id)
        Assert.Empty(withoutImage.<Image>)
    End Sub

    <Fact>
    Public Sub DocumentsAreFoundByExternalIdAndByQuery()
        Dim byExternalId = XElement.Parse(documents().GetDocumentsByExternalId("2023-000102", False))
        Assert.Equal({"2"}, byExternalId.<Document>.Select(Function(d) d.@Id))
        Dim query As New TylerDocumentQuery
        Dim fromDate As Date? = New Date(2023, 1, 1)
        Dim toDate As Date? = New Date(2023, 3, 31)
        ' The nullable dates are turned into text with the current culture's format before they go
        ' into the range filter.
        query.AddRangeFilter("RECORDINGDATE", fromDate.ToString, toDate.ToString)
        query.AddFilter("INSTRUMENT", "DEED")
        Assert.Equal({"1", "3"}, XElement.Parse(documents().GetDocuments(query.ToString)).<Document>.Select(Function(d) d.@Id))
    End Sub

    <Fact>
    Public Sub AttachmentIsReturnedAndAnUnknownIdGivesTheServersError()
        Assert.Equal("deed-103.txt", XElement.Parse(documents().GetDocumentAttachment(3)).@FileName)
        ' The server's message for an unknown id reaches the caller unchanged in an
        ' InvalidOperationException.
        Dim unknown = Assert.Throws(Of InvalidOperationException)(Function() documents().GetDocument(99, False))
        Assert.Equal("Document 99 was not found.", unknown.Message)
    End Sub
End Class
