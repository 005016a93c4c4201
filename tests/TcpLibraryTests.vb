Imports System.Collections.Concurrent
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports aiTcpAsync
Imports Xunit

Public Class TcpLibraryTests

    ''' <summary>A server on the port whose accepted clients are listed as DeviceStatus reports them.</summary>
    Private Function Listen(ByVal port As Integer, ByVal onlyClient As Boolean, ByVal status As ConcurrentQueue(Of Tuple(Of String, Boolean))) As aiTCPServer
        ' Each test passes its own port, so a listener left open by one test cannot receive
        ' another test's connections.
        Dim server As New aiTCPServer With {.TCPPort = port, .IsOnlyClient = onlyClient}
        ' Every DeviceStatus event appends the sender's clientId together with its up/down flag.
        ' The queue therefore keeps the order in which connects and disconnects were reported.
        AddHandler server.DeviceStatus, Sub(c, up) status.Enqueue(Tuple.Create(CType(c, aiTcpClient).clientId, up))
        server.ServerListen()
        Return server
    End Function

    Private Function Up(ByVal status As ConcurrentQueue(Of Tuple(Of String, Boolean)), ByVal count As Integer) As String()
        ' Only entries whose flag is True count, so the clientIds come back in the order their
        ' connections were reported. Down events are left out.
        WaitUntil(Function() status.Where(Function(s) s.Item2).Count() >= count)
        Return status.Where(Function(s) s.Item2).Select(Function(s) s.Item1).ToArray()
    End Function

    <Fact>
    Public Sub AClientConnectsAndBytesGoEachWayInOrder()
        Dim status As New ConcurrentQueue(Of Tuple(Of String, Boolean))
        Dim server = Listen(9401, False, status)
        Dim atServer As New ConcurrentQueue(Of String), atClient As New ConcurrentQueue(Of String)
        AddHandler server.DataReceivedByte, Sub(c, data) atServer.Enqueue(Encoding.UTF8.GetString(data))
        Dim client As New aiTcpClient With {.RemoteIP = "127.0.0.1", .RemotePort = 9401}
        Dim clientUp As Boolean = False
        AddHandler client.DeviceStatus, Sub(c, s) clientUp = s
        AddHandler client.DataReceived, Sub(c, data) atClient.Enqueue(Encoding.UTF8.GetString(data))
        Thread.Sleep(300)
        client.ConnectTCP()
        ' Single() fails the test if the server reported any other number of up events than one.
        Dim id = Up(status, 1).Single()
        Assert.True(WaitUntil(Function() clientUp AndAlso client.connectStatus))

        ' Each pass sends one digit in each direction, so five characters are expected on each
        ' side.
        For i = 1 To 5
            client.SendData(i.ToString())
            server.SendDataByte(id, Encoding.UTF8.GetBytes(i.ToString()))
        Next
        ' The waits and checks use only the concatenated text, so it makes no difference how many
        ' receive events the five sends arrive in. Only their total and their order are checked.
        Assert.True(WaitUntil(Function() String.Concat(atServer).Length = 5 AndAlso String.Concat(atClient).Length = 5))
        Assert.Equal("12345", String.Concat(atServer))
        Assert.Equal("12345", String.Concat(atClient))
        client.closeConnect()
        server.Dispose()
    End Sub

    <Fact>
    Public Sub SendDataByteReachesOnlyTheClientWithThatIdAndCloseClientDropsIt()
        Dim status As New ConcurrentQueue(Of Tuple(Of String, Boolean))
        Dim server = Listen(9402, False, status)
        Dim first = Connect(9402)
        ' Waiting for the first up event before the second connect fixes the order, so ids(0) is
        ' the first socket and ids(1) is the second.
        Up(status, 1)
        Dim second = Connect(9402)
        Dim ids = Up(status, 2)

        Assert.True(server.SendDataByte(ids(1), Encoding.UTF8.GetBytes("two")))
        Assert.Equal("two", ReceiveText(second, 3))
        Assert.False(server.SendDataByte("no such id", Encoding.UTF8.GetBytes("x")))
        ' The pause lets any misrouted bytes arrive before checking that the first client received
        ' nothing.
        Thread.Sleep(300)
        Assert.Equal(0, first.Available)

        server.CloseClient(ids(0))
        Assert.True(WaitUntil(Function() status.Contains(Tuple.Create(ids(0), False))))
        ' A NetworkStream Read that returns 0 means the server closed this connection.
        Assert.Equal(0, first.GetStream().Read(New Byte(0) {}, 0, 1))
        Assert.False(server.SendDataByte(ids(0), Encoding.UTF8.GetBytes("x")))
        ' Closing the client side is reported as a down event too, just as a server-side
        ' CloseClient is.
        second.Close()
        Assert.True(WaitUntil(Function() status.Contains(Tuple.Create(ids(1), False))))
        server.stopListen()
    End Sub

    <Fact>
    Public Sub WithIsOnlyClientASecondClientClosesTheFirst()
        Dim status As New ConcurrentQueue(Of Tuple(Of String, Boolean))
        Dim server = Listen(9403, True, status)
        Dim first = Connect(9403)
        Up(status, 1)
        Dim second = Connect(9403)
        Dim ids = Up(status, 2)
        ' With IsOnlyClient set, the second client's arrival has already closed the first
        ' connection. The read returns 0.
        Assert.Equal(0, first.GetStream().Read(New Byte(0) {}, 0, 1))
        ' An empty id still delivers the bytes, and they reach the one remaining client.
        Assert.True(server.SendDataByte("", Encoding.UTF8.GetBytes("only")))
        Assert.Equal("only", ReceiveText(second, 4))
        second.Close()
        Assert.True(WaitUntil(Function() status.Contains(Tuple.Create(ids(1), False))))
        server.stopListen()
    End Sub

    <Fact>
    Public Sub ConnectTcpRetriesUntilAServerListens()
        Dim client As New aiTcpClient With {.RemoteIP = "127.0.0.1", .RemotePort = 9404}
        ' ConnectTCP does not throw when nothing is listening, and connectStatus stays False.
        client.ConnectTCP()
        Thread.Sleep(1000)
        Assert.False(client.connectStatus)

        Dim status As New ConcurrentQueue(Of Tuple(Of String, Boolean))
        Dim server = Listen(9404, False, status)
        Assert.True(WaitUntil(Function() client.connectStatus, 15))
        Assert.Single(Up(status, 1))
        client.closeConnect()
        server.stopListen()
    End Sub

    <Fact>
    Public Sub ServerListenAgainKeepsListeningAndAPortInUseThrows()
        Dim status As New ConcurrentQueue(Of Tuple(Of String, Boolean))
        Dim server = Listen(9406, False, status)
        Thread.Sleep(300)
        ' A second ServerListen on a running server still accepts exactly one connection below.
        server.ServerListen()
        Connect(9406)
        Assert.Single(Up(status, 1))
        ' The first server still holds the port, so a new server listening on it throws.
        Assert.Throws(Of SocketException)(Sub() Call New aiTCPServer With {.TCPPort = 9406}.ServerListen())
        server.Dispose()
    End Sub

    <Fact>
    Public Sub StopListenStopsAccepting()
        Dim server = Listen(9405, False, New ConcurrentQueue(Of Tuple(Of String, Boolean)))
        Connect(9405).Close()
        server.stopListen()
        Thread.Sleep(300)
        ' The TcpClient constructor connects at once, so a refused connection surfaces as a
        ' SocketException.
        Assert.Throws(Of SocketException)(Sub() Call New TcpClient("127.0.0.1", 9405).Close())
    End Sub

End Class
