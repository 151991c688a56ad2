' Stand-in for the maker's DocuPro client libraries, which cannot be had here: the part that the
' portal, Document API and notification stand-ins share to reach the stand-in DocuPro server.
Imports System.Net
Imports System.Text

''' <summary>
''' Posts one call to the server as &lt;base&gt;/&lt;Area&gt;/&lt;Operation&gt;, with the simple
''' arguments in the query string and a text argument as the body, and returns the reply text.
''' </summary>
Friend Module DocuProHttp

    ''' <summary>
    ''' Reads net.tcp://host:port as http://host:port/; an http(s) URL is used as given.
    ''' </summary>
    Friend Function BaseAddress(address As String) As String
        If String.IsNullOrWhiteSpace(address) Then Throw New ArgumentNullException("address", "No server address was given.")
        Dim uri As New Uri(address)
        If uri.Scheme = "net.tcp" Then uri = New UriBuilder("http", uri.Host, uri.Port).Uri
        Return uri.AbsoluteUri.TrimEnd("/"c) & "/"
    End Function

    Friend Sub RequireCredentials(user As String, password As String)
        If String.IsNullOrWhiteSpace(user) OrElse String.IsNullOrWhiteSpace(password) Then
            Throw New ArgumentException("A username and a password are required.")
        End If
    End Sub

    ''' <summary>
    ''' A reply other than success throws with the server's message.
    ''' </summary>
    ''' <param name="arguments">Name and value pairs for the query string.</param>
    Friend Function Post(baseAddress As String, area As String, operation As String, body As String, ParamArray arguments As String()) As String
        Dim query As New StringBuilder
        For i = 0 To arguments.Length - 2 Step 2
            query.Append(If(query.Length = 0, "?", "&")).Append(arguments(i)).Append("=").Append(Uri.EscapeDataString(If(arguments(i + 1), "")))
        Next
        Using client As New WebClient With {.Encoding = Encoding.UTF8}
            Try
                Return client.UploadString($"{baseAddress}{area}/{operation}{query}", If(body, ""))
            Catch ex As WebException When ex.Response IsNot Nothing
                Using reader As New IO.StreamReader(ex.Response.GetResponseStream(), Encoding.UTF8)
                    Throw New InvalidOperationException(reader.ReadToEnd(), ex)
                End Using
            End Try
        End Using
    End Function

End Module
