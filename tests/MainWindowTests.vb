Imports System.IO
Imports VCOM2005
Imports Xunit

''' <summary>
''' Each test writes the config it needs first, because frmMain, frmSetup and COM2TCP all read the
''' one file at ConfigPath, and tests run one at a time.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub MainWindowShowsOneRowPerBridgeOfTheConfig()
        WriteConfig(Bridge(1, "COM7", "127.0.0.1", 9101, COM2TCP.EnumServerMode.Client),
                    Bridge(2, "COM8", "localhost", 9102, COM2TCP.EnumServerMode.Server))
        Using main = Shown(New frmMain())
            Dim r = Rows(main)
            Assert.Equal(2, r.Count)
            ' Rows follow the config's bridge order, and each mode shows as its name.
            Assert.Equal({"COM7", "127.0.0.1", "9101", "Client"}, RowTexts(r(0)))
            Assert.Equal({"COM8", "localhost", "9102", "Server"}, RowTexts(r(1)))
        End Using
    End Sub

    <Fact>
    Public Sub AddBridgeAddsADefaultRowAndDeleteRemovesTheLast()
        WriteConfig(Bridge(1, "COM7", "127.0.0.1", 9101, COM2TCP.EnumServerMode.Client))
        Using main = Shown(New frmMain())
            Find(Of Button)(main, "cmdAdd").PerformClick()
            Assert.Equal(2, Rows(main).Count)
            ' A new bridge gets these defaults and is saved at once. Its node is "cp1239" with its
            ' number 2 appended, giving "cp12392", and cp1272 under it holds the TCP port.
            Assert.Equal({"COM1", "127.0.0.1", "8080", "Client"}, RowTexts(Rows(main)(1)))
            Assert.Equal("2", ConfigValue("Config", "NumberOfBridge"))
            Assert.Equal("8080", ConfigValue("cp1272", "cp12392"))

            ' Delete drops the last row, the one just added, and writes the count in the file back
            ' down to 1.
            Find(Of Button)(main, "cmdDeleteBridge").PerformClick()
            Assert.Equal("COM7", RowTexts(Rows(main).Single())(0))
            Assert.Equal("1", ConfigValue("Config", "NumberOfBridge"))
        End Using
    End Sub

    <Fact>
    Public Sub PortTreeListsEachReservationWithItsUrlAndDeletePortDropsTheSelectedPort()
        WriteConfig()
        IO.File.Delete(Environment.GetEnvironmentVariable("NETSH_URLACL"))
        ' DosCommand splits at the first space, so netsh.exe is the program and the rest are its
        ' arguments; 7070 is reserved without a path.
        App.ComCommands.DosCommand(Nothing, "netsh.exe http add urlacl url=http://+:8080/x/ user=Everyone")
        App.ComCommands.DosCommand(Nothing, "netsh.exe http add urlacl url=http://+:9090/y/ user=Everyone")
        App.ComCommands.DosCommand(Nothing, "netsh.exe http add urlacl url=http://+:7070 user=Everyone")
        Using main = Shown(New frmMain())
            Dim tree = Find(Of TreeView)(main, "PortTreeView")
            ' There is one top node per port, in the order reserved, and each holds its full URL
            ' as a child.
            Assert.Equal({"Port 8080", "Port 9090", "Port 7070"}, tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal("http://+:8080/x/", tree.Nodes(0).Nodes.Cast(Of TreeNode).Single().Text)
            Assert.Equal("http://+:9090/y/", tree.Nodes(1).Nodes.Cast(Of TreeNode).Single().Text)

            tree.SelectedNode = tree.Nodes(2)
            ' Nothing means the delete showed no message box, and only port 7070 leaves the tree.
            Assert.Null(Click(Find(Of Button)(main, "cmdDeletePort")))
            Assert.Equal({"Port 8080", "Port 9090"}, tree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        End Using
    End Sub

    <Fact>
    Public Sub WriteNodeIsReadBackAndAMissingNodeGivesTheDefault()
        WriteConfig()
        Dim xml As New Process_XML(ConfigPath)
        ' The empty config has no Bridge9, so WriteNode makes it; a second Process_XML reads the
        ' file afresh, so the value came from disk.
        xml.WriteNode("Port", "Bridge9", "4001")
        Dim reread As New Process_XML(ConfigPath)
        Assert.Equal("4001", reread.XmlNodeValue("Port", "Bridge9", "x"))
        Assert.Equal("x", reread.XmlNodeValue("Host", "Bridge9", "x"))
    End Sub

    <Fact>
    Public Sub SettingsDialogSavesWhatLoadXmlReadsBack()
        WriteConfig(Bridge(1, "COM7", "127.0.0.1", 9101, COM2TCP.EnumServerMode.Client))
        Using dlg As New frmSetup()
            dlg._BridgeID = 1
            dlg.Show()
            Find(Of TextBox)(dlg, "txtComPort").Text = "COM5"
            Find(Of TextBox)(dlg, "txtIPOrName_DeviceID").Text = "localhost"
            Find(Of TextBox)(dlg, "txtTcpPort_DevicePort").Text = "4002"
            Find(Of ComboBox)(dlg, "cboTCPMode").SelectedIndex = 1
            Find(Of Button)(dlg, "cmdSave").PerformClick()
            Assert.Equal(DialogResult.OK, dlg.DialogResult)

            Dim row As New COM2TCP()
            row.BridgeID = dlg._BridgeID
            row.ComPort = dlg._ComPort
            row.IPorName = dlg._IPorName
            row.TCPPort = dlg._TCPPort
            row.ServerMode = dlg._ServerMode
            ' LuuXML writes the row's values under bridge 1's nodes, and a fresh row reads them
            ' back with LoadXML, which shows that index 1 of the mode list is Server.
            row.LuuXML()

            Dim reread As New COM2TCP()
            reread.LoadXML(New Process_XML(ConfigPath), 1)
            Assert.Equal({"COM5", "localhost", "4002", "Server"}, RowTexts(reread))
        End Using
    End Sub

    <Fact>
    Public Sub SettingsDialogKeepsTheSavedReconnectAndAsksNoHostOfAServer()
        ' A Server bridge with no host and a saved Reconnect of 7.
        Using dlg As New frmSetup() With {._BridgeID = 1, ._ComPort = "COM5", ._TCPPort = 4002, ._Reconnect = 7,
                                            ._ServerMode = COM2TCP.EnumServerMode.Server}
            dlg.Show()
            ' Nothing means Save raised no message box, so an empty host is not asked for in
            ' Server mode.
            Assert.Null(Click(Find(Of Button)(dlg, "cmdSave")))
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
            Assert.Equal(7, dlg._Reconnect)
        End Using
    End Sub

    <Fact>
    Public Sub ServiceCountsAsRunningWhileItsProcessRuns()
        ' A copy of sleep named UCMServer runs as a process of that name, and the
        ' ServiceController here counts that as the service running.
        Dim service = Path.Combine(Path.GetTempPath(), "UCMServer")
        File.Copy("/bin/sleep", service, True)
        Dim main As New frmMain()
        Dim p = Process.Start(New ProcessStartInfo(service, "60") With {.UseShellExecute = False})
        Try
            Assert.True(main.ServicesStatus())
        Finally
            p.Kill()
            p.WaitForExit()
        End Try
        ' After Kill and WaitForExit, no process of that name is left, so the service counts as
        ' stopped.
        Assert.False(main.ServicesStatus())
    End Sub

    ''' <summary>
    ''' Returns the four boxes in a fixed order: COM port, host, TCP port and mode.
    ''' </summary>
    Private Function RowTexts(ByVal row As COM2TCP) As String()
        Return {"txtComPort", "txtIp", "txtTCPPort", "txtServerMode"}.Select(Function(n) Find(Of TextBox)(row, n).Text).ToArray()
    End Function

End Class
