Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' Starts the stand-in DocuPro server on a free port of 127.0.0.1 for the tests of one collection.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    Public ReadOnly Port As Integer
    Private ReadOnly _server As DocuProServer.StandInServer

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        _server = New DocuProServer.StandInServer(Port)
        _server.Start()
    End Sub

    Public ReadOnly Property BaseUrl As String
        Get
            Return $"http://127.0.0.1:{Port}/"
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Stop()
    End Sub
End Class

<CollectionDefinition("Server")>
Public Class ServerCollection
    Implements ICollectionFixture(Of ServerFixture)
End Class
