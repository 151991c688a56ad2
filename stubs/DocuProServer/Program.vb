' A plain stand-in for the DocuPro server (county-records document server),
' written for testing the program. It is not the real server.
' The namespace DocuProServer comes from the project's RootNamespace.

Module Program
    Sub Main(args As String())
        Dim port = If(args.Length > 0, Integer.Parse(args(0)), 8733)
        Dim server As New StandInServer(port)
        server.Start()
        Console.WriteLine($"DocuPro stand-in server listening on http://127.0.0.1:{port}/")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
