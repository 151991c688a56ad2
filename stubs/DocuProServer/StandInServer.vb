' A plain stand-in for the DocuPro server (county-records document server),
' written for testing the program. It is not the real server.
' Every call is http://127.0.0.1:<port>/<Area>/<Operation>, or the same with localhost; arguments
' come in the query string, a large text argument as the UTF-8 body. Replies are XML or plain
' text; errors are 400/404/500 with the message as the body. All state is in memory, per instance.

Public Class StandInServer
    Private ReadOnly port As Integer
    Private ReadOnly data As XElement
    Private ReadOnly titles As List(Of XElement)
    Private ReadOnly gate As New Object
    Private ReadOnly packages As New Dictionary(Of Integer, Package)
    Private ReadOnly eRequests As New Dictionary(Of Integer, String)
    Private ReadOnly clients As New Dictionary(Of String, List(Of XElement))
    Private nextPackage As Integer = 1000
    Private nextReceipt As Integer = 5000
    Private listener As Net.HttpListener
    Private loopThread As Threading.Thread

    Private Class Package
        Public Text, Status, Reason As String
    End Class

    Private Class Failure
        Inherits Exception
        Public ReadOnly Code As Integer
        Public Sub New(code As Integer, message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub
    End Class

    ''' <summary>
    ''' data.xml is read from the program's folder (the test run's folder when a test starts it).
    ''' </summary>
    Public Sub New(port As Integer)
        Me.port = port
        data = XElement.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.xml"))
        titles = data.<Titles>.<Title>.Select(Function(t) New XElement(t)).ToList()  ' copies, so updates stay in this instance
    End Sub

    Public Sub Start()
        Dim l As New Net.HttpListener()
        l.Prefixes.Add($"http://127.0.0.1:{port}/")
        l.Prefixes.Add($"http://localhost:{port}/")
        l.Start()
        listener = l
        loopThread = New Threading.Thread(Sub() Listen(l)) With {.IsBackground = True}
        loopThread.Start()
    End Sub

    Public Sub [Stop]()
        Dim l = listener
        If l Is Nothing Then Return
        listener = Nothing  ' ends the loop (Mono keeps IsListening True after Close)
        l.Close()
        loopThread.Join(5000)
    End Sub

    Private Sub Listen(l As Net.HttpListener)
        While Threading.Volatile.Read(listener) Is l
            Try
                Dim context = l.GetContext()
                Threading.ThreadPool.QueueUserWorkItem(Sub(state) Serve(context))
            Catch  ' the listener was stopped, or one connection failed
            End Try
        End While
    End Sub

    Private Sub Serve(context As Net.HttpListenerContext)
        Dim code = 200, reply As String
        Try
            Dim request = context.Request
            Dim body = New IO.StreamReader(request.InputStream, Text.Encoding.UTF8).ReadToEnd()
            SyncLock gate
                Dim result = Dispatch(request.Url.AbsolutePath.Trim("/"c), request.QueryString, body)
                reply = If(TypeOf result Is XElement, CType(result, XElement).ToString(SaveOptions.DisableFormatting), CStr(result))
            End SyncLock
        Catch ex As Failure
            code = ex.Code : reply = ex.Message
        Catch ex As Exception When TypeOf ex Is Xml.XmlException OrElse TypeOf ex Is FormatException
            code = 400 : reply = ex.Message
        Catch ex As Exception
            code = 500 : reply = ex.Message
        End Try
        Try
            Dim bytes = New Text.UTF8Encoding(False).GetBytes(reply)
            With context.Response
                .StatusCode = code
                .ContentType = If(reply.StartsWith("<"), "text/xml", "text/plain") & "; charset=utf-8"
                .ContentLength64 = bytes.Length
                .OutputStream.Write(bytes, 0, bytes.Length)
                .Close()
            End With
        Catch  ' the client went away
        End Try
    End Sub

    Private Function Dispatch(operation As String, q As Specialized.NameValueCollection, body As String) As Object
        Select Case operation
            Case "eRecording/CanConnect", "eRequest/TestConnection", "TaxWise/CanConnect"
                Return "True"

            Case "eRecording/SubmitPackage"
                Dim p As New Package With {.Text = body, .Status = "Recorded"}
                Try
                    XDocument.Parse(body)
                Catch ex As Xml.XmlException
                    p.Status = "Rejected" : p.Reason = ex.Message
                End Try
                Dim n = nextPackage : nextPackage += 1
                packages(n) = p
                Return <Receipt><PackageNumber><%= n %></PackageNumber><Status><%= p.Status %></Status>
                           <%= If(p.Reason Is Nothing, Nothing, <Reason><%= p.Reason %></Reason>) %></Receipt>
            Case "eRecording/GetStatus"
                Dim n = IntArg(q, "packageNumber")
                Return <PackageStatus><PackageNumber><%= n %></PackageNumber><Status><%= FindPackage(n).Status %></Status></PackageStatus>
            Case "eRecording/RetrieveRecordedPackage"
                Dim n = IntArg(q, "packageNumber"), p = FindPackage(n)
                If p.Status <> "Recorded" Then Throw New Failure(404, $"Package {n} was not recorded.")
                Return <RecordedPackage PackageNumber=<%= n %>><%= XElement.Parse(p.Text, LoadOptions.PreserveWhitespace) %></RecordedPackage>
            Case "eRecording/RetrieveRejectedPackage"
                Dim n = IntArg(q, "packageNumber"), p = FindPackage(n)
                If p.Status <> "Rejected" Then Throw New Failure(404, $"Package {n} was not rejected.")
                Return <RejectedPackage PackageNumber=<%= n %>><Reason><%= p.Reason %></Reason><Package><%= p.Text %></Package></RejectedPackage>
            Case "eRecording/GetDocumentTypes", "DocumentAPI/GetDocumentTypes"
                Return DocumentTypes(False)
            Case "eRecording/GetDocumentTypesWithFees"
                Return DocumentTypes(True)

            Case "eRequest/GetERequestForms"
                Return <Forms><%= From f In data.<Forms>.<Form> Select <Form Id=<%= f.@Id %> Name=<%= f.@Name %>/> %></Forms>
            Case "eRequest/GetFormFields"
                Dim id = IntArg(q, "formId")
                Return <Fields FormId=<%= id %>><%= FindById(data.<Forms>.<Form>, id, "Form").<Field> %></Fields>
            Case "eRequest/GetFieldValueOptions"
                Dim id = IntArg(q, "optionSetId")
                Return <Options OptionSetId=<%= id %>><%= FindById(data.<OptionSets>.<OptionSet>, id, "Option set").<Option> %></Options>
            Case "eRequest/SubmitERequest"
                Dim n = nextReceipt : nextReceipt += 1
                eRequests(n) = body
                Return <ERequestReceipt><ReceiptNumber><%= n %></ReceiptNumber></ERequestReceipt>

            Case "TaxWise/GetMatchingTitles"  ' every non-blank criterion must match; parameter names are the attribute names
                Return <Titles><%= titles.Where(Function(t) t.Attributes().All(
                           Function(a) String.IsNullOrWhiteSpace(q(a.Name.LocalName)) OrElse Same(a.Value, q(a.Name.LocalName).Trim()))) %></Titles>
            Case "TaxWise/GetTitle"
                Return FindTitle(Arg(q, "titleNumber"))
            Case "TaxWise/GetTitles"
                Return <Titles><%= From n In If(q.GetValues("titleNumber"), {}), t In titles Where Same(t.@TitleNumber, n) Select t %></Titles>
            Case "TaxWise/UpdateSalesTaxNumber"
                Dim t = FindTitle(Arg(q, "titleNumber"))
                If q("salesTaxNumber") Is Nothing Then Throw New Failure(400, "Missing parameter salesTaxNumber.")
                t.@SalesTaxNumber = q("salesTaxNumber")
                Return t

            Case "DocumentAPI/GetDocument"
                Return DocumentXml(FindById(data.<Documents>.<Document>, IntArg(q, "id"), "Document"), Flag(q("withImage")))
            Case "DocumentAPI/GetDocumentsByExternalId"
                Dim number = Arg(q, "externalId")
                Return <Documents><%= From d In data.<Documents>.<Document> Where Same(d.@DocumentNumber, number)
                                      Select DocumentXml(d, Flag(q("withImages"))) %></Documents>
            Case "DocumentAPI/GetDocuments"
                Return QueryDocuments(XDocument.Parse(body).Root)
            Case "DocumentAPI/GetDocumentAttachment"
                Dim id = IntArg(q, "id")
                Dim a = FindById(data.<Documents>.<Document>, id, "Document").<Attachment>.First()
                Return <Attachment DocumentId=<%= id %> FileName=<%= a.@FileName %>><%= a.Value %></Attachment>

            Case "Notification/Register"
                Dim id = Guid.NewGuid().ToString()
                clients(id) = New List(Of XElement)
                Return id
            Case "Notification/Poll"
                Dim id = Arg(q, "clientId"), queue As List(Of XElement) = Nothing
                If Not clients.TryGetValue(id, queue) Then Throw New Failure(404, $"Client {id} is not registered.")
                Dim reply = <Notifications><%= queue %></Notifications>
                queue.Clear()
                Return reply
            Case "Notification/Notify"
                Dim note = XDocument.Parse(body).Root
                For Each queue In clients.Values
                    queue.Add(New XElement(note))
                Next
                Return <Notified Clients=<%= clients.Count %>/>
            Case "Notification/Unregister"
                clients.Remove(Arg(q, "clientId"))
                Return "True"
        End Select
        Throw New Failure(404, $"Unknown operation {operation}.")
    End Function

    Private Function DocumentTypes(withFees As Boolean) As XElement
        Return <DocumentTypes><%= From t In data.<DocumentTypes>.<DocumentType>
                                  Select <DocumentType Code=<%= t.@Code %> Name=<%= t.@Name %> Fee=<%= If(withFees, t.@Fee, Nothing) %>/> %></DocumentTypes>
    End Function

    ' RECORDINGDATE (a RangeFilter with From/To, or a Filter with Value for one day), INSTRUMENT, FILENUMBER, DOCNUMBER.
    Private Function QueryDocuments(query As XElement) As XElement
        Dim found = data.<Documents>.<Document>.AsEnumerable()
        For Each f In query.Elements()
            Dim name = f.@Name, value = f.@Value
            Select Case If(name, "").ToUpperInvariant()
                Case "RECORDINGDATE"
                    Dim low = DateArg(If(f.@From, value), Date.MinValue), high = DateArg(If(f.@To, value), Date.MaxValue)
                    found = found.Where(Function(d) RecordingDate(d) >= low AndAlso RecordingDate(d) <= high)
                Case "INSTRUMENT" : found = found.Where(Function(d) Same(d.@Instrument, value))
                Case "FILENUMBER" : found = found.Where(Function(d) Same(d.@FileNumber, value))
                Case "DOCNUMBER" : found = found.Where(Function(d) Same(d.@DocumentNumber, value))
                Case Else : Throw New Failure(400, $"Unknown filter {name}.")
            End Select
        Next
        If query.@MaxRecords IsNot Nothing Then found = found.Take(Integer.Parse(query.@MaxRecords))
        Return <Documents><%= found.Select(Function(d) DocumentXml(d, False)) %></Documents>
    End Function

    Private Shared Function DocumentXml(d As XElement, withImage As Boolean) As XElement
        Return New XElement("Document", d.Attributes(), If(withImage, <Image><%= d.<Image>.Value %></Image>, Nothing))
    End Function

    Private Shared Function RecordingDate(d As XElement) As Date
        Return Date.ParseExact(d.@RecordingDate, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function DateArg(text As String, fallback As Date) As Date
        Return If(String.IsNullOrWhiteSpace(text), fallback, Date.Parse(text).Date)
    End Function

    Private Function FindPackage(n As Integer) As Package
        Dim p As Package = Nothing
        If Not packages.TryGetValue(n, p) Then Throw New Failure(404, $"Package {n} was not found.")
        Return p
    End Function

    Private Function FindTitle(number As String) As XElement
        Dim t = titles.FirstOrDefault(Function(x) Same(x.@TitleNumber, number))
        If t Is Nothing Then Throw New Failure(404, $"Title {number} was not found.")
        Return t
    End Function

    Private Shared Function FindById(items As IEnumerable(Of XElement), id As Integer, what As String) As XElement
        Dim item = items.FirstOrDefault(Function(x) CInt(x.@Id) = id)
        If item Is Nothing Then Throw New Failure(404, $"{what} {id} was not found.")
        Return item
    End Function

    Private Shared Function Same(a As String, b As String) As Boolean
        Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Shared Function Flag(value As String) As Boolean
        Return Same(value, "true")
    End Function

    Private Shared Function Arg(q As Specialized.NameValueCollection, name As String) As String
        If String.IsNullOrEmpty(q(name)) Then Throw New Failure(400, $"Missing parameter {name}.")
        Return q(name)
    End Function

    Private Shared Function IntArg(q As Specialized.NameValueCollection, name As String) As Integer
        Dim n As Integer
        If Not Integer.TryParse(Arg(q, name), n) Then Throw New Failure(400, $"Parameter {name} must be a whole number.")
        Return n
    End Function
End Class
