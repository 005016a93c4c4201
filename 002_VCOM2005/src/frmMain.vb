' Hosts the configuration window that loads serial-to-TCP bridges from an XML file, runs them, and
' manages HTTP URL reservations through netsh. On load it refuses to run while the UCMServer
' service is running. It then reads the bridge count from the config, builds one COM2TCP control
' per bridge, opens each bridge's COM port and starts its network side according to its mode.
' startListen does the same work without any UI. The CMS array and numberOfBridge are shared
' state: adding, deleting and closing all walk indices 0 to numberOfBridge - 1, and add and delete
' write the count back to the XML.
Imports System.Security.Principal
Imports System.ServiceProcess
Imports VCOM2005.COM2TCP
Imports System.Management
Imports VCOM2005.Process_XML
Imports Newtonsoft.Json.JsonConvert
Imports App

Public Class frmMain

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Count of live bridges. Every ReDim of CMS uses this as its upper bound, so the array holds
    ''' one slot more than there are bridges.
    ''' </summary>
    Private numberOfBridge As Integer = 0

    ''' <summary>
    ''' Starts as the bare config file name. startListen and _Load prefix the application directory,
    ''' after which the field holds the full path that cmdAdd and cmdDeleteBridge reopen.
    ''' </summary>
    Private _File As String = FILE_CONFIG
    Private CMS() As COM2TCP
    Private Sub _FormClose(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' The bridges are only torn down while the UCMServer service is running. Otherwise a
        ' message is shown and the bridges stay open.
        If Not ServicesStatus() Then
            MsgBox("Dịch vụ phải ở trạng thái chạy!", MsgBoxStyle.Information, "VComConfig")
            Exit Sub
        End If
        Try
            ' Each bridge control is disposed before End stops the process, and any exception here
            ' is swallowed.
            For i As Integer = 0 To numberOfBridge - 1
                CMS(i).Dispose()
            Next
            Me.Dispose()
            End
        Catch ex As Exception

        End Try
    End Sub

    Public Function startListen() As String
        _File = My.Application.Info.DirectoryPath & _DOUBLE_SLASH & _File

        Dim ps As New Process_XML(_File)
        Dim numOfB As String = ""
        numOfB = ps.XmlNodeValue(_CONFIG, _NUMBER_OF_BRIDGE, "")
        ' A missing bridge count closes the form, but execution continues with numberOfBridge
        ' unchanged. With no earlier value the loop runs zero times and the result is "0 Bridge
        ' Started.".
        If numOfB = "" Then
            Me.Close()
        Else
            Try
                ' A non-numeric count is ignored, and numberOfBridge keeps its previous value.
                numberOfBridge = Integer.Parse(numOfB)
            Catch

            End Try
        End If


        ' The upper bound equals the count. For example, 3 bridges give indices 0 to 3, of which 0
        ' to 2 are filled.
        ReDim Preserve CMS(numberOfBridge)
        For i As Integer = 0 To numberOfBridge - 1
            'load from file
            CMS(i) = New COM2TCP()

            ' Bridge IDs and XML keys are 1-based, while array indices are 0-based.
            CMS(i).BridgeID = i + 1
            CMS(i).LoadXML(ps, i + 1)
            ' Runs headless with flagDisplay off, unlike the rows built in _Load.
            CMS(i).flagDisplay = False
            ' The COM side is opened first, and the network side then depends on ServerMode. Any
            ' other mode gets only the COM connection.
            CMS(i).ConnectCOM()
            If CMS(i).ServerMode = EnumServerMode.Server Then
                CMS(i).ServerListen()
            ElseIf CMS(i).ServerMode = EnumServerMode.Client Then
                CMS(i).ConnectTCP()
            ElseIf CMS(i).ServerMode = EnumServerMode.Cloud Then
                CMS(i).ConnectToCloud()
            End If
        Next
        Return numberOfBridge.ToString & " Bridge Started."

    End Function

    Private Sub _Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load

        ' Runs the bridges in-process, so it exits when the UCMServer service is already running.
        If ServicesStatus() Then
            MsgBox("Dịch vụ phải ở trạng thái dừng! (Stop Service before running this program)", MsgBoxStyle.Information, "VComConfig")
            Application.Exit()
            Exit Sub
        End If

        _File = My.Application.Info.DirectoryPath & _DOUBLE_SLASH & _File

        Dim ps As New Process_XML(_File)
        Dim numOfB As String = ""
        numOfB = ps.XmlNodeValue(_CONFIG, _NUMBER_OF_BRIDGE, "")
        If numOfB = "" Then
            MsgBox("No configuration!", MsgBoxStyle.Critical, "VComConfig")
            Me.Close()
        Else
            Try
                numberOfBridge = Integer.Parse(numOfB)
            Catch
            End Try
        End If

        'kiem tra quyen user ---------------------------------------------
        Dim currentwin As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim prin As New WindowsPrincipal(currentwin)
        ' Only administrators get the COM and URL lists and the editing buttons. Others see
        ' lbShowInfo and disabled bridge rows, though the bridges still connect.
        Dim bAdmin As Boolean = prin.IsInRole(WindowsBuiltInRole.Administrator)
        If bAdmin Then   'Co quyen admin
            LoadComPorts()
            LoadPortTree()
        End If
        txtPortTCP.Visible = False
        cmdAddport.Enabled = bAdmin
        cmdDeletePort.Enabled = bAdmin
        cmdAdd.Enabled = bAdmin
        cmdDeleteBridge.Enabled = bAdmin
        lbShowInfo.Visible = Not bAdmin
        '-----------------------------------------------
        ReDim Preserve CMS(numberOfBridge)

        For i As Integer = 0 To numberOfBridge - 1
            'load from file------------------------------
            CMS(i) = New COM2TCP()

            CMS(i).BridgeID = i + 1
            CMS(i).LoadXML(ps, i + 1)
            ' Fixed size, so each bridge stacks as one row in Pannel.
            CMS(i).Width = 840
            CMS(i).Height = 36
            Pannel.Controls.Add(CMS(i))
            CMS(i).Enabled = bAdmin
            CMS(i).ConnectCOM()
            If CMS(i).ServerMode = EnumServerMode.Server Then
                CMS(i).ServerListen()
            ElseIf CMS(i).ServerMode = EnumServerMode.Client Then
                CMS(i).ConnectTCP()
            ElseIf CMS(i).ServerMode = EnumServerMode.Cloud Then
                CMS(i).ConnectToCloud()
            End If

        Next

    End Sub
    '--------------------------------------------------------------------------------------------------------
    Public Function ServicesStatus()
        Try
            ' Returns True only when the UCMServer service exists and reports Running. Any
            ' exception, such as the service not being installed, falls through to False.
            Using sc = New ServiceController("UCMServer")
                Dim t As ServiceControllerStatus = sc.Status
                Select Case t
                    Case ServiceControllerStatus.Running
                        Return True
                End Select
            End Using

        Catch ex As Exception

        End Try
        Return False
    End Function
    '--------------------------------------------------------------------------------------------------------
    Private Sub LoadPortTree()
        Try
            ' Rebuilds the tree from the netsh listing of reserved HTTP URLs.
            Dim stmCmd As String = "netsh.exe http show urlacl"
            Dim lines As List(Of String) = ComCommands.DosCommand(Me, stmCmd)
            PortTreeView.Nodes.Clear()
            Dim selected As TreeNode
            Dim indexOfPort As Integer

            selected = New TreeNode
            indexOfPort = 0
            If lines.Count > 0 Then

                For i As Integer = 0 To lines.Count - 1
                    Dim parts() As String = lines(i).Trim.Split(" "c)
                    ' A line whose first token begins with "Port" starts a new top-level node with
                    ' that prefix cut off. For example, a token "Port8080" gives the node "Port
                    ' 8080".
                    If parts(0).Substring(0, 4) = "Port" Then
                        parts(0) = parts(0).Substring(4, parts(0).Length - 4)
                        PortTreeView.Nodes.Add("Port " & parts(0) & "")

                    End If
                    ' Every line, including one that just created a port node, then adds the text
                    ' before the first comma of its second token as a child of the newest
                    ' top-level node. Any exception, such as a line with fewer tokens, ends the
                    ' parse and keeps the nodes added so far.
                    indexOfPort = PortTreeView.Nodes.Count
                    selected = PortTreeView.Nodes(indexOfPort - 1)

                    parts = parts(1).Split(","c)
                    selected.Nodes.Add(parts(0))
                Next

            End If
        Catch
        End Try
    End Sub
    '-----------------------------------------------------------------
    Private Sub PortTreeView_CellContentClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellEventArgs)

    End Sub
    '-----------------------------------------------------------------
    Private Sub NotifyIcon1_MouseDoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        ' Restores the window from the tray and hides the icon again; cmdSystray does the reverse.
        Me.Show()

        WindowState = FormWindowState.Normal
        NotifyIcon1.Visible = False
    End Sub
    '-----------------------------------------------------------------
    Private Sub cmdSystray_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSystray.Click
        WindowState = FormWindowState.Minimized
        NotifyIcon1.Visible = True
        Me.Hide()
    End Sub
    '-----------------------------------------------------------------
    Private Sub cmdAddport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddport.Click
        Dim link As String = ""
        ' Both the combo text and the hidden text box must be long enough before anything is
        ' bound. Otherwise the closing prompt is shown.
        If cboComport.Text.Length > 3 And txtPortTCP.Text.Length > 6 Then
            ' If either text matches a WMI serial port DeviceID, the add stops.
            If DoesComPortExist(cboComport.Text) Or DoesComPortExist(txtPortTCP.Text) Then

                MsgBox("Có cổng đã linh kiện!", MsgBoxStyle.Information, "VComConfig")
                Exit Sub
            End If
            link = "netsh.exe http add urlacl url=http://+:" & cboComport.Text & "/MYUSERNAME user=""Everyone""" & txtPortTCP.Text & ""
            ComCommands.DosCommand(Me, link)
            ' Both lists are reloaded so the new reservation appears and the combo is refilled.
            LoadPortTree()
            LoadComPorts()
            Exit Sub

        End If

        MsgBox("Chọn cổng để bind!", MsgBoxStyle.Information, "VComConfig")
    End Sub
    Public Function DoesComPortExist(ByVal comPortName As String) As Boolean
        Dim exists As Boolean = False
        ' Upper-cases the name and escapes backslashes and single quotes so it fits inside the
        ' quoted WQL literal.
        Dim query As String = String.Format("SELECT * FROM Win32_SerialPort Where DeviceID = '{0}'", comPortName.ToUpper.Replace("\", "\\").Replace("'", "\'"))

        Using searcher As ManagementObjectSearcher = New ManagementObjectSearcher(query)
            ' Any matching serial port object counts as existing.
            If (searcher.Get.Count > 0) Then
                exists = True
            End If
        End Using

        Return exists
    End Function
    '----------------------------------------------------------------------------
    Private Sub LoadComPorts()
        Try
            Dim Values() As String
            Values = System.IO.Ports.SerialPort.GetPortNames
            Dim numx As Integer = 0
            Dim _port As String = ""
            Dim i As Integer = 0
            Dim existed As Boolean = False
            cboComport.Items.Clear()
            ' With no serial ports present, the combo simply offers COM1 to COM10.
            If Values.Length = 0 Then
                Dim j As Integer
                For j = 1 To 10
                    _port = "COM" & j.ToString
                    cboComport.Items.Add(_port)
                Next

            Else
                ' Otherwise it offers the first ten COM names that are not present, because the
                ' inner loop ends with existed True only when no entry of Values matched. For
                ' example, with COM1 and COM3 present it lists COM2 and COM4 to COM12.
                While (numx < 10)
                    i = i + 1
                    existed = False

                    _port = "COM" & i.ToString
                    For j = 0 To Values.Length - 1
                        If _port = Values(j) Then
                            existed = False
                            Exit For
                        End If
                        existed = True
                    Next
                    If existed Then
                        cboComport.Items.Add(_port)
                        numx = numx + 1
                    End If

                End While

            End If

        Catch
        End Try
    End Sub
    '-----------------------------------------------------------------
    Private Sub cboComport_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboComport.SelectedIndexChanged
        ' Keeps the hidden text box filled with the chosen name followed by a comma.
        txtPortTCP.Text = cboComport.Text & ","

    End Sub
    '-----------------------------------------------------------------
    Private Sub cmdDeletePort_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeletePort.Click
        Dim delCommand As String = ""

        Dim intValue As Integer = 0
        Dim stValue As String = ""
        If PortTreeView.Nodes.Count > 0 Then

            Try
                ' SelectedNode is Nothing when no node is chosen, so reading its Text throws, and
                ' the catch shows the prompt.
                stValue = PortTreeView.SelectedNode.Text
            Catch
                MsgBox("Chọn gián để huỷ bind. (Select Bind)", MsgBoxStyle.Information, "VComConfig")
                Exit Sub
            End Try
            ' A port node of the tree reads "Port " and the port number, as LoadPortTree adds it.
            If stValue.Length >= 6 Then
                If stValue.Substring(0, 5) = "Port " Then
                    ' The number after "Port " becomes the port in the URL whose reservation is
                    ' deleted. Child nodes and other texts of six or more characters fall through
                    ' with no action.
                    intValue = Integer.Parse(stValue.Substring(5))
                    If intValue >= 0 Then
                        delCommand = "netsh.exe http delete urlacl url=http://+:" & intValue.ToString
                        ComCommands.DosCommand(Me, delCommand)
                        LoadPortTree()
                        LoadComPorts()
                        Exit Sub
                    End If
                End If
            Else
                MsgBox("Chọn gián để huỷ bind. (Select Bind)", MsgBoxStyle.Information, "VComConfig")
                Exit Sub

            End If

        Else

            MsgBox("Chọn gián để huỷ bind. (Select Bind)", MsgBoxStyle.Information, "VComConfig")
        End If
    End Sub


    '----------------------------------------------------------------------------------
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        ' Appends a bridge with default settings; unlike the bridges loaded at startup, it is not
        ' connected here. For example, with 2 bridges the count becomes 3, the array bound becomes
        ' 3, and the new row sits at index 2 with BridgeID 3.
        numberOfBridge = numberOfBridge + 1
        ReDim Preserve CMS(numberOfBridge)
        CMS(numberOfBridge - 1) = New COM2TCP()
        CMS(numberOfBridge - 1).BridgeID = numberOfBridge
        CMS(numberOfBridge - 1).ComPort = "COM1"
        CMS(numberOfBridge - 1).IPorName = "127.0.0.1"
        CMS(numberOfBridge - 1).TCPPort = 8080
        CMS(numberOfBridge - 1).Reconnect = 3
        CMS(numberOfBridge - 1).ServerMode = EnumServerMode.Client
        CMS(numberOfBridge - 1).Width = 840
        CMS(numberOfBridge - 1).Height = 36

        Pannel.Controls.Add(CMS(numberOfBridge - 1))

        ' After the control saves itself, the count and the same defaults are also written to the
        ' XML nodes keyed by _BRIDGE plus the new number.
        CMS(numberOfBridge - 1).LuuXML()
        CMS(numberOfBridge - 1).EditAble = True
        Dim ps As New Process_XML(_File)

        ps.WriteNode(_CONFIG, _NUMBER_OF_BRIDGE, numberOfBridge.ToString())

        Dim sdt As String = _BRIDGE & numberOfBridge.ToString

        ps.WriteNode(_COM_PORT, sdt, "COM1")
        ps.WriteNode(_IP_PORT_NAME, sdt, "127.0.0.1")
        ps.WriteNode(_TCP_PORT, sdt, "8080")
        ps.WriteNode(_RECONNECT, sdt, "3")
        ps.WriteNode(_KEY, sdt, "E")
        ps.WriteNode(_FIRSTLINE, sdt, "E")
        ps.WriteNode(_CLIENT_MODE, sdt, "")
    End Sub
    '-------------------------------------------------------------
    Private Sub cmdDeleteBridge_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDeleteBridge.Click
        If numberOfBridge = 0 Then
            MsgBox("Phải kích chuột để lựa chọn kết nối. (Select connection)", MsgBoxStyle.Information, "VComConfig")
            Exit Sub
        End If

        ' Only the highest-numbered bridge is removed, whichever row is selected, and disposed, which
        ' closes its COM port and connections. Its XML nodes are left in place; lowering the stored
        ' count is what stops them being loaded.
        numberOfBridge = numberOfBridge - 1
        ' Because the bound equals the new count, the old last element survives the ReDim and can
        ' be disposed. For example, with 3 bridges the count becomes 2, indices 0 to 2 remain, and
        ' index 2 is disposed.
        ReDim Preserve CMS(numberOfBridge)
        CMS(numberOfBridge).Dispose()
        ' The panel is emptied and refilled with the remaining rows in order.
        Pannel.Controls.Clear()
        For i As Integer = 0 To numberOfBridge - 1
            Pannel.Controls.Add(CMS(i))
        Next
        Dim ps As New Process_XML(_File)

        ps.WriteNode(_CONFIG, _NUMBER_OF_BRIDGE, numberOfBridge.ToString())

    End Sub


End Class
