Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Newtonsoft.Json
Imports VCOM2005
Imports Xunit

Public Class BridgeTests

    <Fact>
    Public Sub ServerModeCarriesBytesBothWaysAndASecondClientReplacesTheFirst()
        ' The terminals exist before StartBridge opens "COM31:", and Using disposes in reverse
        ' order, so the bridge's window closes before socat is killed.
        Using pty As New Pty("COM31"), window = StartBridge(Bridge(1, "COM31", "", 9311, COM2TCP.EnumServerMode.Server))
            Dim row = window.Row
            Dim first = Connect(9311)
            ' Connect returns once the listener accepts, but Trangthai turns 1 only when the
            ' bridge itself has taken the client.
            Assert.True(WaitUntil(Function() row.Trangthai = 1))
            pty.Send("from com")
            Assert.Equal("from com", ReceiveText(first, 8))
            Send(first, "from tcp")
            Assert.Equal("from tcp", pty.Receive(8))
            Assert.True(WaitUntil(Function() row.RecieveCOM = 8 AndAlso row.RecieveTCP = 8))

            ' The second client connects and sends while the window is busy, so its bytes come before
            ' the handler that reports it connected has shown it and logged it in.
            Dim second As TcpClient = Nothing, firstRead = -1
            ' Invoke holds the window's thread until the lambda returns, so nothing the bridge
            ' queues for the window can run in between.
            window.Invoke(Sub(busy)
                              second = Connect(9311)
                              Send(second, "at once")
                              ' A read of 0 is the end of the stream, meaning the bridge has
                              ' closed the first client; a read that timed out would throw
                              ' instead.
                              firstRead = first.GetStream().Read(New Byte(0) {}, 0, 1)
                          End Sub)
            Assert.Equal(0, firstRead)
            Assert.Equal("at once", pty.Receive(7))
            pty.Send("to second")
            Assert.Equal("to second", ReceiveText(second, 9))
        End Using
    End Sub

    <Fact>
    Public Sub AServerBridgeOnAPortInUseSaysSo()
        ' Holds 9317 on every address so the bridge cannot bind it, and keeps it held until after
        ' the window has closed.
        Dim other As New TcpListener(IPAddress.Any, 9317)
        other.Start()
        Using pty As New Pty("COM37"), window = StartBridge(Bridge(1, "COM37", "", 9317, COM2TCP.EnumServerMode.Server))
            ' StartBridge returns normally, and the failed bind shows only as this text in the
            ' row's status box.
            Assert.Equal("Khong mo cong TCP", Find(Of TextBox)(window.Row, "txtStatus").Text)
        End Using
        other.Stop()
    End Sub

    <Fact>
    Public Sub ClientModeCarriesBytesBothWaysAndConnectsAgainAfterADrop()
        Dim listener As New TcpListener(IPAddress.Loopback, 9312)
        listener.Start()
        Using pty As New Pty("COM32"), window = StartBridge(Bridge(1, "COM32", "127.0.0.1", 9312, COM2TCP.EnumServerMode.Client))
            Dim row = window.Row
            ' Blocks until the bridge, in Client mode, dials this listener; the accepted client
            ' needs its own timeout because Connect did not make it.
            Dim remote = listener.AcceptTcpClient()
            remote.ReceiveTimeout = 5000
            Assert.True(WaitUntil(Function() row.Trangthai = 1))
            Send(remote, "from tcp")
            Assert.Equal("from tcp", pty.Receive(8))
            pty.Send("from com")
            Assert.Equal("from com", ReceiveText(remote, 8))

            remote.Close()
            ' Once the drop is shown, the listener takes the new connection and greets at once while
            ' the window is busy, so the greeting comes before the connection is shown.
            Assert.True(WaitUntil(Function() Find(Of TextBox)(row, "txtStatus").Text = "-"))
            ' The accept starts before the window is blocked, so the bridge must dial again
            ' without the window thread. If it does not within 15 s, nothing is sent and Receive
            ' returns Nothing, so the test fails rather than hangs.
            Dim again = listener.AcceptTcpClientAsync()
            window.Invoke(Sub(busy) If again.Wait(15000) Then Send(again.Result, "greet"))
            Assert.Equal("greet", pty.Receive(5))
            pty.Send("again")
            again.Result.ReceiveTimeout = 5000
            Assert.Equal("again", ReceiveText(again.Result, 5))
        End Using
        listener.Stop()
    End Sub

    <Fact>
    Public Sub LoginJsonIsAcceptedOnlyWithTheBridgesUserAndPassword()
        Using pty As New Pty("COM33"), window = StartBridge(Bridge(1, "COM33", "", 9313, COM2TCP.EnumServerMode.Server, "cp1321", "ann", "secret"))
            Dim row = window.Row
            Dim intruder = Connect(9313)
            Send(intruder, New clsSessionLoginData With {.user = "ann", .password = "wrong"}.GetJson())
            Threading.Thread.Sleep(500)
            ' Sent after the rejected login, and the pauses give the bridge time to forward it, so
            ' an empty port shows it was withheld.
            Send(intruder, "not for the port")
            Threading.Thread.Sleep(1000)
            Assert.Equal("", pty.Received)
            Assert.Equal(0, row.Trangthai)

            ' A fresh connection with the right password is the first to move Trangthai from 0.
            Dim owner = Connect(9313)
            Send(owner, New clsSessionLoginData With {.user = "ann", .password = "secret"}.GetJson())
            Assert.True(WaitUntil(Function() row.Trangthai = 1))
            Send(owner, "for the port")
            Assert.Equal("for the port", pty.Receive(12))
        End Using
    End Sub

    <Fact>
    Public Sub EncryptedModeSendsASessionTakesAnRsaLoginAndEncryptsTheDataBothWays()
        ' keys(0) holds the full private key, and keys(1) holds only the public part.
        Dim keys = NewKeyFiles()
        Using pty As New Pty("COM34"), window = StartBridge(Bridge(1, "COM34", "", 9314, COM2TCP.EnumServerMode.Server, "cp1507", "ann", "secret", keys(0), keys(1)))
            Dim row = window.Row
            Dim tcp = Connect(9314)
            ' The bridge speaks first: 22 bytes fit {"session":"…"} with an 8-character session,
            ' which is 12 + 8 + 2 characters.
            Dim session = JsonConvert.DeserializeObject(Of clsSession)(ReceiveText(tcp, 22)).session
            Dim login = New clsSessionClient(session, "ann", "secret").GetJson()
            Send(tcp, Vars.Encrypt_Full(Key(keys(1)), Encoding.UTF8.GetBytes(login)))
            Assert.True(WaitUntil(Function() row.Trangthai = 1))

            ' Five plain bytes are less than one block; the port must get none of them, only the
            ' sealed text sent after the pause.
            Send(tcp, "short")
            Threading.Thread.Sleep(300)
            Send(tcp, Vars.Encrypt_Full(Key(keys(1)), Encoding.UTF8.GetBytes("sealed")))
            Assert.Equal("sealed", pty.Receive(6))
            Assert.Equal("", pty.Received)

            pty.Send("from com")
            ' A 1024-bit key makes 128-byte blocks, so 8 bytes from the port arrive as one block.
            Dim block = Receive(tcp, 128)
            Assert.Equal("from com", Encoding.UTF8.GetString(Vars.Decrypt(Key(keys(0)), block)))
        End Using
    End Sub

    <Fact>
    Public Sub RsaSplitsLongDataIntoBlocksAndDropsAPartialBlock()
        Dim keys = NewKeyFiles()
        Dim data = Encoding.UTF8.GetBytes(New String("x"c, 300))
        Dim sealed = Vars.Encrypt_Full(Key(keys(1)), data)
        Assert.Equal(3 * 128, sealed.Length)
        Assert.Equal(data, Vars.Decrypt(Key(keys(0)), sealed))
        ' 200 bytes is one block and 72 bytes over, and Decrypt then gives Nothing for all of it,
        ' not the first block's text.
        Assert.Null(Vars.Decrypt(Key(keys(0)), sealed.Take(200).ToArray()))
    End Sub

    <Fact>
    Public Sub EncryptedClientAnswersTheSessionWithAnRsaLogin()
        Dim keys = NewKeyFiles()
        Dim listener As New TcpListener(IPAddress.Loopback, 9315)
        listener.Start()
        Using pty As New Pty("COM35"), window = StartBridge(Bridge(1, "COM35", "127.0.0.1", 9315, COM2TCP.EnumServerMode.Client, "cp1507", "ann", "secret", keys(0), keys(1)))
            ' Here the test sends the session, and the bridge answers with one 128-byte encrypted
            ' login holding that session, the user and the password.
            Dim remote = listener.AcceptTcpClient()
            remote.ReceiveTimeout = 5000
            Send(remote, "{""session"":""0A1B2C3D""}")
            Dim login = JsonConvert.DeserializeObject(Of clsSessionClient)(Encoding.UTF8.GetString(Vars.Decrypt(Key(keys(0)), Receive(remote, 128))))
            Assert.Equal({"0A1B2C3D", "ann", "secret"}, {login.session, login.user, login.password})

            Send(remote, Vars.Encrypt_Full(Key(keys(1)), Encoding.UTF8.GetBytes("sealed")))
            Assert.Equal("sealed", pty.Receive(6))
        End Using
        listener.Stop()
    End Sub

    <Fact>
    Public Sub StartListenStartsEveryBridgeWithoutRows()
        ' There is no window here: startListen reads this config, starts each bridge without rows
        ' and reports how many it started.
        WriteConfig(Bridge(1, "COM36", "", 9316, COM2TCP.EnumServerMode.Server))
        Using pty As New Pty("COM36")
            Assert.Equal("1 Bridge Started.", New frmMain().startListen())
            Dim tcp = Connect(9316)
            Threading.Thread.Sleep(500)
            pty.Send("started")
            Assert.Equal("started", ReceiveText(tcp, 7))
            ' These bridges run until the process ends; their connection is dropped now, not at the
            ' runner's exit, and the bridge sees that within 200 ms.
            tcp.Close()
            ' 500 ms outlasts that 200 ms, so the drop is seen while the terminals still exist.
            Threading.Thread.Sleep(500)
        End Using
    End Sub

End Class
