Imports aiTcpAsync
Imports System.IO.Ports
Imports System.Security.Cryptography
Imports System.IO
Imports System.Threading
Imports System.Collections.Concurrent
Imports Newtonsoft.Json
Imports App

Public Class COM2TCP
    ''' <summary>
    ''' Runs InitializeComponent first because property setters such as ComPort and TCPPort write
    ''' into designer text boxes. It then sets the bridge defaults: an empty port and address, TCP
    ''' port 0, a Reconnect value of 10, zeroed byte counters and EditAble off.
    ''' </summary>
    Public Sub New()

        ' Cho phép Windows Forms Designer hoạt động.
        InitializeComponent()

        ' Thêm mã khởi tạo vào sau lệnh gọi InitializeComponent().
        ' Khởi tạo giá trị
        BridgeID = 0
        intid = 0
        intStatus = 0
        strComPort = ""
        strIP = ""
        intTCPPort = 0
        ' Within this class the Reconnect value is only stored, handed to frmSetup and written by
        ' LuuXML.
        Reconnect = 10
        RecieveTCP = 0
        RecieveCOM = 0
        dateConnect = DateAndTime.Now()
        EditAble = False

    End Sub


#Region "Khai bao thuoc tinh"

    ''' <summary>
    ''' Opens srl at 8 data bits, 115200 baud and no parity, with PortName set to strComPort plus a
    ''' colon. For example, "COM3" becomes "COM3:". A threshold of 1 lets DataReceived fire as soon
    ''' as one byte arrives. It returns True only when it opens the port on this call. An already
    ''' open port leaves the result False and does not touch blCloseCOMPort. A failed open sets
    ''' blCloseCOMPort, which makes ConnectTCP, ConnectToCloud and ServerListen return at once.
    ''' </summary>
    Public Function ConnectCOM() As Boolean
        ConnectCOM = False
        Try
            With srl
                .DataBits = 8
                .BaudRate = 115200
                .Parity = IO.Ports.Parity.None
                .PortName = strComPort & ":"
                .ReceivedBytesThreshold = 1
                If .IsOpen = False Then
                    .Open()
                    blCloseCOMPort = False
                    Return True
                Else
                    Exit Function
                End If
            End With
        Catch ex As Exception
            blCloseCOMPort = True
            SetText("Khong mo cong COM", Me.txtStatus)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' SetText and Timer1_Tick touch the form only while this is True. SocketUCClose clears it so
    ''' late callbacks from socket and serial threads stop writing to disposed controls.
    ''' </summary>
    Private _FlagDisplay As Boolean = True
    Public Property flagDisplay As Boolean
        Get
            Return _FlagDisplay
        End Get
        Set(value As Boolean)
            _FlagDisplay = value
        End Set
    End Property

    Public Property DeviceSerial As String

    ''' <summary>
    ''' DeviceId is another name for IPorName, so setting it also pushes the value into txtIp
    ''' through SetText.
    ''' </summary>
    Public Property DeviceId As String
        Get
            Return IPorName
        End Get
        Set(value As String)
            IPorName = value
        End Set
    End Property

    Public ReadOnly Property DeviceUser As String
        Get
            Return OS_DeviceUser
        End Get
    End Property

    Public ReadOnly Property DevicePassword As String
        Get
            Return OS_DevicePassword
        End Get
    End Property

    ''' <summary>
    ''' Exposes TCPPort as text. CInt in the setter throws on text that is not a number, an empty
    ''' string included.
    ''' </summary>
    Public Property DevicePort As String
        Get
            Return CStr(TCPPort)
        End Get
        Set(value As String)
            TCPPort = CInt(value)
        End Set
    End Property

    Public Property Trangthai As Integer
        Get
            Return intStatus
        End Get
        Set(value As Integer)
            intStatus = value
        End Set
    End Property

    ''' <summary>
    ''' The setter mirrors the value into txtComPort only while flagDisplay is True. LuuXML later
    ''' reads that text box back, so the field and the box agree only after this setter or
    ''' PicPort_DoubleClick has run.
    ''' </summary>
    Public Property ComPort As String
        Get
            Return strComPort
        End Get
        Set(value As String)
            strComPort = value
            SetText(value, Me.txtComPort)
        End Set
    End Property

    Public Property IPorName As String
        Get
            Return strIP
        End Get
        Set(value As String)
            strIP = value
            SetText(value, Me.txtIp)
        End Set
    End Property

    ''' <summary>
    ''' ServerListen passes this value to aiServer. Client mode reads the backing field intTCPPort
    ''' directly.
    ''' </summary>
    Public Property TCPPort As Integer
        Get
            Return intTCPPort
        End Get
        Set(value As Integer)
            intTCPPort = value
            SetText(CStr(value), Me.txtTCPPort)
        End Set
    End Property

    Public Property Reconnect As Integer
        Get
            Return intReconnected
        End Get
        Set(value As Integer)
            intReconnected = value
        End Set
    End Property

    ''' <summary>
    ''' Each byte counter below resets once it passes 1,000,000. The next frame then sets the count
    ''' to that frame's length instead of adding to it.
    ''' </summary>
    Public Property RecieveTCP As Long

    Public Property RecieveCOM As Long

    Public Property BridgeID As Integer

    Public Property EditAble As Boolean

    ''' <summary>
    ''' The mode decides which of aiServer, aiClient or aiCloud _ChornCOM sends serial data to. It
    ''' also decides which inbound handlers act on data from the cloud connection.
    ''' </summary>
    Public Property ServerMode As EnumServerMode
        Get
            Return enum_ServerMode
        End Get
        Set(value As EnumServerMode)
            enum_ServerMode = value
            SetText(value.ToString, Me.txtServerMode)
        End Set
    End Property
#End Region

#Region "Khai bao bien cuc bo"
    ''' <summary>
    ''' All three connection objects exist at once, each with its own event handlers. ServerMode
    ''' decides which one carries the traffic.
    ''' </summary>
    Private WithEvents aiServer As New aiTCPServer
    Private WithEvents aiClient As New aiTcpClient ' kiem tra ket noi
    Private WithEvents aiCloud As New aiTcpClient
    Private intid As Integer = 0
    Private intStatus As Integer = 0

    Private strComPort As String = ""
    Private strIP As String = ""
    Private intTCPPort As Integer = 0
    Private dateConnect As Date = Now
    Private findNetwork As Boolean = False
    ''' <summary>
    ''' Set by a failed ConnectCOM. While it is True, no network side is started, so a bridge never
    ''' runs without its serial port.
    ''' </summary>
    Private blCloseCOMPort As Boolean = False
    Private intReconnected As Integer
    ''' <summary>
    ''' LuuXML resolves this file name against the application directory.
    ''' </summary>
    Private strModule_Setup As String = FILE_CONFIG

    Private enum_ServerMode As EnumServerMode = EnumServerMode.Client
    ''' <summary>
    ''' Only EncryptData encrypts every forwarded frame. SendEcryptInfomation and EncryptData also
    ''' trigger key loading, through the "&gt;=" test in RSA_Load_File, so that test depends on the
    ''' enum order.
    ''' </summary>
    Private OS_SecureSocketMode As Vars.Secure_Socket_Mode = Vars.Secure_Socket_Mode.Notuse
    Private OS_DeviceUser As String = ""
    Private OS_DevicePassword As String = ""
    Private OS_PrivateKeyFile As String = ""
    Private OS_PublicKeyFile As String = ""
    Private OS_RSA_PrivateKey As RSACryptoServiceProvider = Nothing
    Private OS_RSA_PublicKey As RSACryptoServiceProvider = Nothing

    ''' <summary>
    ''' The Byte base type lets LuuXML store the mode as 0, 1 or 2 and LoadXML read it back with
    ''' Byte.TryParse.
    ''' </summary>
    Public Enum EnumServerMode As Byte
        Client = 0
        Server = 1
        Cloud = 2
    End Enum

    Public Delegate Sub SetTextCallback(ByVal text As String, ByVal control As System.Windows.Forms.Control)

#End Region


#Region "Cac ham chay"

    ''' <summary>
    ''' Client-mode start. The connection result arrives later through aiClient_DeviceStatus, and
    ''' the handshake runs through aiClient_DataReceivedByte.
    ''' </summary>
    Public Sub ConnectTCP()
        If blCloseCOMPort Then
            Exit Sub
        End If
        aiClient.RemoteIP = strIP
        aiClient.RemotePort = intTCPPort
        aiClient.ConnectTCP()
    End Sub

    ''' <summary>
    ''' Kết nối với server trên cloud, sau đó cloud mới chuyển tiếp gói tin
    ''' </summary>
    Public Sub ConnectToCloud()
        If blCloseCOMPort Then
            Exit Sub
        End If
        ' Builds the cloud login record from the serial, the id, the user and the password, and
        ' serializes it to JSON. The UTF-8 bytes are passed to Vars.Encrypt_Full with a public key
        ' taken from the string table. If that call returns Nothing, no connection is attempted.
        Dim loginData As New clsSessionLoginData
        loginData.session = StringTable.cp(650)
        loginData.serial = DeviceSerial
        loginData.id = IPorName
        loginData.user = DeviceUser
        loginData.password = DevicePassword
        Dim strPublicKey As String = StringTable.cp(661)
        Dim publicKey As New RSACryptoServiceProvider()
        publicKey.FromXmlString(strPublicKey)
        Dim strJson As String = loginData.GetJson
        Dim byteToSend As Byte() = System.Text.Encoding.UTF8.GetBytes(strJson)

        Dim outPut = Vars.Encrypt_Full(publicKey, byteToSend)
        If outPut IsNot Nothing Then
            aiCloud.CloudMode = True
            aiCloud.CloudData = outPut
            aiCloud.RemoteIP = StringTable.cp(1176)
            ' DevicePort is a String, so VB converts it to a number before adding. A DevicePort of
            ' "502" gives remote port 18002.
            aiCloud.RemotePort = Me.DevicePort + 17500

            aiCloud.ConnectTCP()
        End If
    End Sub

    ''' <summary>
    ''' Ket noi bi dong
    ''' </summary>
    Private Sub Disconnected()
        ' In Server mode this shows the same status text that ServerListen shows. The other modes
        ' record the time in dateConnect and show "-".
        If Me.ServerMode = EnumServerMode.Server Then
            SetText(StringTable.cp(1219), Me.txtStatus)
        Else
            dateConnect = Now()
            SetText("-", Me.txtStatus)
        End If

    End Sub

    ''' <summary>
    ''' Socket, serial and task threads call this method. When the control needs marshalling, it
    ''' re-enters itself through Me.Invoke, which blocks the calling thread until the UI thread has
    ''' set the text. Nothing happens at all once flagDisplay is False.
    ''' </summary>
    Private Sub SetText(ByVal text As String, ByVal ctl As System.Windows.Forms.Control)
        If flagDisplay Then
            If ctl.InvokeRequired Then
                Dim d As New SetTextCallback(AddressOf SetText)
                Me.Invoke(d, New Object() {text, ctl})
            Else
                ctl.Text = text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Server-mode start. It sets IsOnlyClient and the port before listening, and any exception
    ''' from listening only changes the status text.
    ''' </summary>
    Public Sub ServerListen()
        If blCloseCOMPort Then
            Exit Sub
        End If
        SetText(StringTable.cp(1219), Me.txtStatus)
        aiServer.IsOnlyClient = True
        aiServer.TCPPort = Me.TCPPort
        Try
            aiServer.ServerListen()
        Catch ex As Exception
            SetText("Khong mo cong TCP", Me.txtStatus)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the serial port's event thread. It reads exactly the bytes buffered at that moment
    ''' into an array of the same size, queues the array and wakes the consumer. Any exception is
    ''' swallowed.
    ''' </summary>
    Private Sub srl_DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs) Handles srl.DataReceived
        Try
            Dim iportA = CType(sender, SerialPort)
            Dim n = iportA.BytesToRead
            Dim b(n - 1) As Byte
            iportA.Read(b, 0, n)
            queCOM.Enqueue(b)
            _NewDataCome()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Guards OpenThread, so at most one _ChornCOM task drains the queue and frames leave in the
    ''' order they were read.
    ''' </summary>
    Private LockCOM As New Object
    ''' <summary>
    ''' Phát sinh khi có dữ liệu từ cổng COM đến, Kích hoạt luồng nếu nó chưa chạy
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _NewDataCome()
        ' Check and set happen together under the lock. When a drain task is already running, a
        ' new frame only waits in the queue for that task.
        SyncLock LockCOM
            If OpenThread = False Then
                OpenThread = True
                System.Threading.Tasks.Task.Run(Sub() _ChornCOM())
            End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' True from the moment a drain task is scheduled until it clears the flag inside LockCOM at
    ''' the end of _ChornCOM.
    ''' </summary>
    Dim OpenThread As Boolean = False ' là cờ cho biết rằng Objchron đang đươc kích thích hoạt hay là chưa 
    Private queCOM As New ConcurrentQueue(Of Byte())
    ''' <summary>
    ''' Xử lý dữ liệu trong hàng đợi
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub _ChornCOM()
        ' The single consumer of queCOM. It sends each serial frame to the connection chosen by
        ' ServerMode.
        Dim bFrame() As Byte
        Dim packetResult() As Byte
        While queCOM.IsEmpty = False
            If queCOM.TryDequeue(bFrame) Then
                Try
                    packetResult = Nothing
                    ' Only EncryptData encrypts serial frames. Every other mode sends them
                    ' unchanged. If encryption returns Nothing, that frame is not sent, but it is
                    ' still counted.
                    If OS_SecureSocketMode = Vars.Secure_Socket_Mode.EncryptData Then
                        packetResult = Vars.Encrypt_Full(OS_RSA_PublicKey, bFrame)
                    Else
                        packetResult = bFrame
                    End If
                    If packetResult IsNot Nothing Then
                        ' The mode is read for each frame, so a mode change in PicPort_DoubleClick
                        ' takes effect on the next frame.
                        If Me.ServerMode = EnumServerMode.Server Then
                            aiServer.SendDataByte("", packetResult)

                        ElseIf Me.ServerMode = EnumServerMode.Client Then
                            aiClient.SendDataByte(packetResult)

                        ElseIf Me.ServerMode = EnumServerMode.Cloud Then
                            aiCloud.SendDataByte(packetResult)
                        End If
                    End If
                    ' Counts the raw frame length, not the encrypted length. For example, with the
                    ' count at 1,000,050 a 20-byte frame sets it to 20.
                    If RecieveCOM > 1000000 Then RecieveCOM = bFrame.Length Else RecieveCOM += bFrame.Length
                    SetText(RecieveCOM.ToString, Me.txtRecieveCOM)
                Catch ex As Exception

                End Try
            End If
        End While

        ' Re-checks under the lock after clearing the flag. A frame queued after the loop ended,
        ' but while OpenThread was still True, would otherwise start no task. SyncLock can be
        ' re-entered on the same thread, so calling _NewDataCome here does not deadlock.
        SyncLock LockCOM

            OpenThread = False
            If queCOM.IsEmpty = False Then
                _NewDataCome()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' The three text boxes become read-only. Settings change only through the frmSetup dialog.
    ''' </summary>
    Private Sub COM2TCP_load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        EditAble = False
        Me.txtComPort.ReadOnly = True
        Me.txtTCPPort.ReadOnly = True
        Me.txtIp.ReadOnly = True
    End Sub


    Private Sub SocketUCClose(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Try
            ' The connections closed here report it from other threads; a disposed row shows nothing.
            flagDisplay = False
            ' Closes the server, client, cloud and serial port in that order. An exception from
            ' one step skips the later steps, and the exception is swallowed.
            aiServer.Dispose()
            aiClient.closeConnect()
            aiCloud.closeConnect()
            If srl.IsOpen Then
                srl.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies the text boxes back into the fields and clears the counters. It then writes every
    ''' setting under the node _BRIDGE plus BridgeID, so BridgeID 2 writes under _BRIDGE &amp; "2".
    ''' Last, it closes the serial port, so ConnectCOM must run again before serial data flows.
    ''' Assigning txtTCPPort.Text to an Integer throws if the text is not numeric.
    ''' </summary>
    Public Sub LuuXML()

        Dim xmlRead As New Process_XML(My.Application.Info.DirectoryPath & "\" & strModule_Setup)
        Me.strComPort = Me.txtComPort.Text
        Me.strIP = Me.txtIp.Text
        Me.intTCPPort = Me.txtTCPPort.Text
        RecieveCOM = 0
        RecieveTCP = 0
        Me.txtRecieveTCP.Text = ""
        Me.txtRecieveCOM.Text = ""

        Dim bridgeNode As String = _BRIDGE & Me.BridgeID.ToString
        xmlRead.WriteNode(_COM_PORT, bridgeNode, Trim(Me.txtComPort.Text))
        xmlRead.WriteNode(_IP_PORT_NAME, bridgeNode, Trim(Me.txtIp.Text))
        xmlRead.WriteNode(_TCP_PORT, bridgeNode, Trim(Me.txtTCPPort.Text))
        xmlRead.WriteNode(_RECONNECT, bridgeNode, intReconnected.ToString)
        xmlRead.WriteNode(StringTable.cp(1306), bridgeNode, StringTable.cp(1321))
        xmlRead.WriteNode(StringTable.cp(1324), bridgeNode, Me.DeviceSerial)

        ' The enum is converted to Byte so that the mode is stored as its number.
        Dim byteServerMode As Byte = Me.ServerMode
        xmlRead.WriteNode(StringTable.cp(1349), bridgeNode, CStr(byteServerMode))
        xmlRead.WriteNode(StringTable.cp(1370), bridgeNode, CStr(OS_SecureSocketMode))
        xmlRead.WriteNode(StringTable.cp(1395), bridgeNode, OS_DeviceUser)
        xmlRead.WriteNode(StringTable.cp(1416), bridgeNode, OS_DevicePassword)
        xmlRead.WriteNode(StringTable.cp(1445), bridgeNode, OS_PrivateKeyFile)
        xmlRead.WriteNode(StringTable.cp(1474), bridgeNode, OS_PublicKeyFile)

        Try
            If Me.srl.IsOpen Then
                srl.Close()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads each setting of one bridge node. It uses the public setters where there are any, so
    ''' the text boxes update too. CInt and Int32.Parse throw on a missing or non-numeric TCP port
    ''' or reconnect value, because those reads default to "". In that case the mode, the user
    ''' settings and the keys are never loaded. An unreadable server mode falls back to 0, which is
    ''' Client.
    ''' </summary>
    Public Sub LoadXML(ByVal xmlRead As Process_XML, ByVal bridgeId As Integer)
        Dim value As String
        value = xmlRead.XmlNodeValue(_COM_PORT, _BRIDGE + bridgeId.ToString, "")
        Me.ComPort = value
        value = xmlRead.XmlNodeValue(_IP_PORT_NAME, _BRIDGE + bridgeId.ToString, "")
        Me.IPorName = value
        value = xmlRead.XmlNodeValue(_TCP_PORT, _BRIDGE + bridgeId.ToString, "")
        Me.TCPPort = CInt(value)
        value = xmlRead.XmlNodeValue(_RECONNECT, _BRIDGE + bridgeId.ToString, "")
        Me.Reconnect = Int32.Parse(value)
        Dim byteServerMode As Byte = 0
        value = xmlRead.XmlNodeValue(StringTable.cp(1349), _BRIDGE + bridgeId.ToString, "")
        If Byte.TryParse(value, byteServerMode) = False Then
            byteServerMode = 0
        End If
        Me.ServerMode = byteServerMode
        value = xmlRead.XmlNodeValue(StringTable.cp(1324), _BRIDGE + bridgeId.ToString, "")
        Me.DeviceSerial = value

        value = xmlRead.XmlNodeValue(StringTable.cp(1370), _BRIDGE + bridgeId.ToString, "")
        ' Reset first, so any value that matches none of the three strings leaves the mode at
        ' Notuse.
        OS_SecureSocketMode = Vars.Secure_Socket_Mode.Notuse
        value = value.Replace(StringTable.cp(1501), "") ' Trong file cấu hình, giá trị này có prefix, nên loại ra

        If value = StringTable.cp(1321) Then
            OS_SecureSocketMode = Vars.Secure_Socket_Mode.Senddeviceinfomation
        ElseIf value = StringTable.cp(1504) Then
            OS_SecureSocketMode = Vars.Secure_Socket_Mode.SendEcryptInfomation
        ElseIf value = StringTable.cp(1507) Then
            OS_SecureSocketMode = Vars.Secure_Socket_Mode.EncryptData
        End If

        ' Written directly rather than through SetText, so LoadXML must run on the UI thread.
        Me.txtSecureSocket.Text = Vars.SecureSocketString(OS_SecureSocketMode)
        value = xmlRead.XmlNodeValue(StringTable.cp(1395), _BRIDGE + bridgeId.ToString, "")
        OS_DeviceUser = value
        value = xmlRead.XmlNodeValue(StringTable.cp(1416), _BRIDGE + bridgeId.ToString, "")
        OS_DevicePassword = value
        value = xmlRead.XmlNodeValue(StringTable.cp(1445), _BRIDGE + bridgeId.ToString, "")
        OS_PrivateKeyFile = value
        value = xmlRead.XmlNodeValue(StringTable.cp(1474), _BRIDGE + bridgeId.ToString, "")
        OS_PublicKeyFile = value

        ' Runs last because it depends on the secure mode and the key paths read just above.
        RSA_Load_File()
    End Sub

    ' Tải và kiểm chứng khóa biên dịch cho Socket Mode là 2 và 3
    Private Sub RSA_Load_File()
        ' Loads keys only for SendEcryptInfomation and EncryptData. Each key comes from its
        ' configured path when that path is non-empty and the file exists, and otherwise from a
        ' default file under StartupPath. Any failure, such as a missing default file or bad XML,
        ' is swallowed. That key then keeps its previous value, or Nothing.
        Try
            If OS_SecureSocketMode >= Vars.Secure_Socket_Mode.SendEcryptInfomation Then
                ' Khóa public key
                Dim strFilePath As String
                If OS_PublicKeyFile.Length > 0 Then
                    strFilePath = OS_PublicKeyFile

                Else
                    strFilePath = Application.StartupPath + StringTable.cp(1510)

                End If
                ' A configured path that does not exist falls back to the same default file.
                If Not File.Exists(strFilePath) Then
                    strFilePath = Application.StartupPath + StringTable.cp(1510)
                End If
                Dim publicKeyReader As StreamReader = New StreamReader(strFilePath) ' đọc
                Dim publicKeyXml = publicKeyReader.ReadToEnd
                publicKeyReader.Close()
                ' The public key encrypts outgoing serial frames and the client's login reply.
                OS_RSA_PublicKey = New RSACryptoServiceProvider()
                OS_RSA_PublicKey.FromXmlString(publicKeyXml)

                If OS_PrivateKeyFile.Length > 0 Then
                    strFilePath = OS_PrivateKeyFile

                Else
                    strFilePath = Application.StartupPath + StringTable.cp(1565)

                End If
                If Not File.Exists(strFilePath) Then
                    strFilePath = Application.StartupPath + StringTable.cp(1565)
                End If
                Dim privateKeyReader As StreamReader = New StreamReader(strFilePath) ' đọc
                Dim privateKeyXml = privateKeyReader.ReadToEnd
                privateKeyReader.Close()
                ' The private key decrypts incoming data in EncryptData mode and the server's
                ' login record.
                OS_RSA_PrivateKey = New RSACryptoServiceProvider()
                OS_RSA_PrivateKey.FromXmlString(privateKeyXml)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the digits 0 to 9 and the codes 8 and 37 to 40. Any other key becomes Chr(0) and is
    ''' marked Handled, so it never reaches txtTCPPort.
    ''' </summary>
    Private Sub Txtport_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTCPPort.KeyPress
        Dim KeyAsc As Short = CShort(Asc(e.KeyChar))
        Select Case KeyAsc
            Case 8, 37, 38, 39, 40 :
            Case 48 To 57
                Exit Select
            Case Else :
                KeyAsc = 0
        End Select
        e.KeyChar = Chr(KeyAsc)
        If KeyAsc = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same filter as Txtport_KeyPress. It has no Handles clause, so only an explicit
    ''' AddHandler would attach it.
    ''' </summary>
    Private Sub Txtip_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAsc As Short = CShort(Asc(e.KeyChar))
        Select Case KeyAsc
            Case 8, 37, 38, 39, 40 :
            Case 48 To 57
                Exit Select
            Case Else :
                KeyAsc = 0
        End Select
        e.KeyChar = Chr(KeyAsc)
        If KeyAsc = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' On a serial error, closes and reopens the port. ConnectCOM then sets blCloseCOMPort
    ''' according to whether the reopen worked.
    ''' </summary>
    Private Sub srl_ErrorReceived(ByVal sender As Object, ByVal e As SerialErrorReceivedEventArgs) Handles srl.ErrorReceived
        Try
            Me.srl.Close()
            ConnectCOM()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Acts only in Cloud mode after the login flag is set. The payload is decrypted in EncryptData
    ''' mode and written to srl only while the port is open. The counter adds the received length
    ''' whether or not anything was written.
    ''' </summary>
    Private Sub aiCloud_DataReceivedByte(ByVal sender As Object, ByVal arrBytData() As Byte) Handles aiCloud.DataReceived
        Try
            If Me.ServerMode = EnumServerMode.Cloud And aiCloud.LoginStatus Then
                If srl.IsOpen Then
                    Dim outPut = arrBytData
                    If OS_SecureSocketMode = Vars.Secure_Socket_Mode.EncryptData Then
                        outPut = Vars.Decrypt(OS_RSA_PrivateKey, arrBytData)
                    End If
                    If outPut IsNot Nothing Then
                        srl.Write(outPut, 0, outPut.Length)
                    End If
                End If
                If RecieveTCP > 1000000 Then RecieveTCP = arrBytData.Length Else RecieveTCP += arrBytData.Length
                SetText(RecieveTCP.ToString, Me.txtRecieveTCP)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A connection arms CheckIn and starts the delayed login check. A drop clears both flags, sets
    ''' intStatus to 2 so Timer1 shows the image at index 0, and updates the status text.
    ''' </summary>
    Private Sub aiCloud_DeviceStatus(ByVal sender As Object, ByVal status As Boolean) Handles aiCloud.DeviceStatus
        Try
            If Me.ServerMode = EnumServerMode.Cloud Then
                If status Then
                    aiCloud.CheckIn = True
                    ' A separate thread keeps the 3-second wait in __Cloud_StartCheckLogin off the
                    ' thread that raised the event.
                    Dim t As Thread = New Thread(AddressOf __Cloud_StartCheckLogin)
                    t.Start()
                Else
                    aiCloud.CheckIn = False
                    aiCloud.LoginStatus = False
                    ' Khi đứt kết cloud
                    intStatus = 2

                    Me.Disconnected()

                End If

            End If


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Client inbound data comes in two phases. While CheckIn is set, the message is treated as the
    ''' server's session JSON and answered with a clsSessionClient JSON carrying that session, the
    ''' user and the password. After that, LoginStatus lets data through to the serial port. Every
    ''' message received during CheckIn returns early without reaching srl, whether or not it
    ''' parsed.
    ''' </summary>
    Private Sub aiClient_DataReceivedByte(ByVal sender As Object, ByVal arrBytData() As Byte) Handles aiClient.DataReceived
        Try
            Dim client = CType(sender, aiTcpClient)
            If client.CheckIn Then 'waiting for session
                Try
                    Dim stringData As String = ""
                    stringData = System.Text.Encoding.UTF8.GetString(arrBytData)
                    ' Length is counted in characters after UTF-8 decoding, so the session message
                    ' must decode to exactly 22 characters.
                    If stringData.Length = 22 And stringData.IndexOf(StringTable.cp(1622)) Then
                        Dim sessionInfo = JsonConvert.DeserializeObject(Of clsSession)(stringData)
                        If sessionInfo IsNot Nothing Then
                            Dim sessionClient = New clsSessionClient(sessionInfo.session, DeviceUser, DevicePassword)
                            client.user = DeviceUser
                            client.password = DevicePassword
                            client.id = StringTable.cp(1637)
                            client.serial = DeviceSerial
                            client.session = sessionInfo.session
                            Dim strJsonClient = sessionClient.GetJson
                            Dim datatoSend As Byte() = System.Text.Encoding.UTF8.GetBytes(strJsonClient)
                            ' The login reply is encrypted in both SendEcryptInfomation and
                            ' EncryptData, but later data frames are decrypted only in
                            ' EncryptData.
                            If OS_SecureSocketMode = Vars.Secure_Socket_Mode.SendEcryptInfomation Or OS_SecureSocketMode = Vars.Secure_Socket_Mode.EncryptData Then
                                datatoSend = Vars.Encrypt_Full(OS_RSA_PublicKey, datatoSend)
                            End If

                            client.SendDataByte(datatoSend)
                            ' intStatus 1 makes Timer1_Tick show the image at index 1.
                            intStatus = 1

                            client.CheckIn = False
                            client.LoginStatus = True
                            client.sendSession = True

                            SetText(StringTable.cp(1646), Me.txtStatus)
                        End If
                    End If
                    Exit Sub
                Catch ex As Exception
                    Exit Sub
                End Try
            End If

            If client.LoginStatus Then
                If srl.IsOpen Then
                    Dim outPut As Byte() = Nothing
                    If OS_SecureSocketMode = Vars.Secure_Socket_Mode.EncryptData Then
                        outPut = Vars.Decrypt(OS_RSA_PrivateKey, arrBytData)
                    Else
                        outPut = arrBytData
                    End If
                    If outPut IsNot Nothing Then
                        srl.Write(outPut, 0, outPut.Length)
                    End If
                End If
            End If
            ' Counted for every message that gets past the handshake, even when the client is not
            ' logged in or srl is closed.
            If RecieveTCP > 1000000 Then RecieveTCP = arrBytData.Length Else RecieveTCP += arrBytData.Length
            SetText(RecieveTCP.ToString, Me.txtRecieveTCP)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' In Notuse mode a connection logs in at once. The other modes change nothing here and wait
    ''' for the session message in aiClient_DataReceivedByte. A drop sets CheckIn again, so the next
    ''' connection starts with the handshake.
    ''' </summary>
    Private Sub aiClient_DeviceStatus(ByVal sender As Object, ByVal Status As Boolean) Handles aiClient.DeviceStatus
        Try
            Dim client = CType(sender, aiTcpClient)

            If Status Then
                If OS_SecureSocketMode = Vars.Secure_Socket_Mode.Notuse Then
                    intStatus = 1
                    SetText(StringTable.cp(1646), Me.txtStatus)
                    client.CheckIn = False
                    client.LoginStatus = True


                ElseIf OS_SecureSocketMode = Vars.Secure_Socket_Mode.Senddeviceinfomation Then

                ElseIf OS_SecureSocketMode = Vars.Secure_Socket_Mode.SendEcryptInfomation Or OS_SecureSocketMode = Vars.Secure_Socket_Mode.EncryptData Then


                End If

            Else
                client.CheckIn = True
                client.LoginStatus = False
                client.sendSession = False
                intStatus = 2

                Disconnected()

            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Server inbound data also comes in two phases. While CheckIn is set in a secure mode, the
    ''' message must be a clsSessionLoginData JSON whose user and password equal DeviceUser and
    ''' DevicePassword. A mismatch or a parse failure returns silently and leaves CheckIn set, so a
    ''' later message can still log in. In Notuse mode the first message logs in and then falls
    ''' through to forwarding, so that message also reaches srl.
    ''' </summary>
    Private Sub aiServer_DataReceivedByte(ByVal sender As Object, ByVal arrBytData() As Byte) Handles aiServer.DataReceivedByte
        Try
            Dim client = CType(sender, aiTcpClient)
            If client.CheckIn Then
                If OS_SecureSocketMode <> Vars.Secure_Socket_Mode.Notuse Then
                    Try
                        Dim stringData As String = ""
                        Dim com_dataToCheck As clsSessionLoginData
                        If OS_SecureSocketMode = Vars.Secure_Socket_Mode.SendEcryptInfomation Or OS_SecureSocketMode = Vars.Secure_Socket_Mode.EncryptData Then
                            ' In the two encrypted modes, any login message that is not exactly
                            ' 128 bytes long is dropped without a reply.
                            If arrBytData.Length <> 128 Then
                                Exit Sub
                            End If
                            Dim outputByte = Vars.Decrypt(OS_RSA_PrivateKey, arrBytData)
                            stringData = System.Text.Encoding.UTF8.GetString(outputByte)

                        Else
                            stringData = System.Text.Encoding.UTF8.GetString(arrBytData)

                        End If
                        com_dataToCheck = JsonConvert.DeserializeObject(Of clsSessionLoginData)(stringData)
                        If com_dataToCheck IsNot Nothing Then
                            If com_dataToCheck.user = DeviceUser And com_dataToCheck.password = DevicePassword Then
                                client.user = com_dataToCheck.user
                                client.password = com_dataToCheck.password
                                client.id = com_dataToCheck.id
                                client.serial = com_dataToCheck.serial
                                client.session = com_dataToCheck.session
                                client.CheckIn = False
                                client.LoginStatus = True
                                intStatus = 1
                                SetText(StringTable.cp(1646), Me.txtStatus)

                                Exit Sub


                            End If

                        End If
                        Exit Sub

                    Catch ex As Exception
                        Exit Sub
                    End Try

                Else
                    intStatus = 1
                    SetText(StringTable.cp(1646), Me.txtStatus)
                    client.CheckIn = False
                    client.LoginStatus = True

                End If
            End If
            ' Checked again after the handshake block, because the Notuse branch has just cleared
            ' CheckIn.
            If Not client.CheckIn Then
                If client.LoginStatus Then
                    If srl.IsOpen Then
                        Dim outPut As Byte() = Nothing
                        If OS_SecureSocketMode = Vars.Secure_Socket_Mode.EncryptData Then
                            outPut = Vars.Decrypt(OS_RSA_PrivateKey, arrBytData)
                        Else
                            outPut = arrBytData
                        End If
                        If outPut IsNot Nothing Then
                            srl.Write(outPut, 0, outPut.Length)
                        End If

                    End If
                End If

                If RecieveTCP > 1000000 Then RecieveTCP = arrBytData.Length Else RecieveTCP += arrBytData.Length
                SetText(RecieveTCP.ToString, Me.txtRecieveTCP)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' In Notuse mode a connection logs in immediately. The two encrypted modes send an unencrypted
    ''' clsSession JSON containing a session from Vars.Session_Gen. Senddeviceinfomation sends
    ''' nothing and waits for the login record. A drop calls Disconnected without changing
    ''' intStatus. Unlike the other handlers, this one has no Try block.
    ''' </summary>
    Private Sub aiServer_DeviceStatus(ByVal sender As Object, ByVal Status As Boolean) Handles aiServer.DeviceStatus
        Dim client As aiTcpClient = CType(sender, aiTcpClient)
        If Status Then
            If OS_SecureSocketMode = Vars.Secure_Socket_Mode.Notuse Then
                intStatus = 1
                SetText(StringTable.cp(1646), Me.txtStatus)
                client.CheckIn = False
                client.LoginStatus = True
                Exit Sub
            ElseIf OS_SecureSocketMode = Vars.Secure_Socket_Mode.Senddeviceinfomation Then

            ElseIf OS_SecureSocketMode = Vars.Secure_Socket_Mode.SendEcryptInfomation Or OS_SecureSocketMode = Vars.Secure_Socket_Mode.EncryptData Then
                ' Send session information
                Dim strjson As String
                strjson = Vars.Session_Gen()
                Dim sessionInfo As New clsSession
                sessionInfo.session = strjson

                strjson = sessionInfo.GetJson


                Dim datatoSend As Byte() = System.Text.Encoding.UTF8.GetBytes(strjson)
                client.SendDataByte(datatoSend)
                Exit Sub
            End If
        Else
            Disconnected()
        End If
    End Sub

    ''' <summary>
    ''' Both branches give the same mapping: intStatus 1 shows the image at index 1, and any other
    ''' value shows the image at index 0.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Me.flagDisplay = True Then
            If Me.ServerMode = EnumServerMode.Server Then
                If intStatus = 1 Then
                    Me.PicPort.Image = Me.ImageList.Images.Item(1)
                Else
                    Me.PicPort.Image = Me.ImageList.Images.Item(0)
                End If
            Else
                If intStatus = 1 Then
                    Me.PicPort.Image = Me.ImageList.Images.Item(1)
                Else
                    Me.PicPort.Image = Me.ImageList.Images.Item(0)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The save button reuses the double-click handler, which opens frmSetup.
    ''' </summary>
    Private Sub btLuu_Click(sender As Object, e As EventArgs) Handles btLuu.Click
        PicPort_DoubleClick(sender, e)
    End Sub

    Private Sub PicPort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicPort.Click
    End Sub

    ''' <summary>
    ''' Hiển thị cấu hình
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PicPort_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicPort.DoubleClick
        ' Copies every setting into frmSetup. On OK it copies them back, refreshes the text boxes
        ' and calls LuuXML. BridgeID may change in the dialog, so the save goes to the new node.
        ' The message box appears whether or not the dialog was accepted.
        Dim frm As New frmSetup()
        frm._BridgeID = BridgeID
        frm._ServerMode = Me.ServerMode
        frm._ComPort = strComPort
        frm._IPorName = strIP
        frm._TCPPort = intTCPPort
        frm._Reconnect = intReconnected
        frm._SecureSocket = OS_SecureSocketMode
        frm._SocketUser = OS_DeviceUser
        frm._SocketPassword = OS_DevicePassword
        frm._PrivateKeyFile = OS_PrivateKeyFile
        frm._PublicKeyFile = OS_PublicKeyFile
        frm._DeviceSerial = DeviceSerial


        If frm.ShowDialog() = DialogResult.OK Then
            BridgeID = frm._BridgeID
            Me.ServerMode = frm._ServerMode
            strComPort = frm._ComPort
            strIP = frm._IPorName
            intTCPPort = frm._TCPPort
            intReconnected = frm._Reconnect
            OS_SecureSocketMode = frm._SecureSocket
            OS_DeviceUser = frm._SocketUser
            OS_DevicePassword = frm._SocketPassword
            OS_PrivateKeyFile = frm._PrivateKeyFile
            OS_PublicKeyFile = frm._PublicKeyFile
            DeviceSerial = frm._DeviceSerial
            Me.txtComPort.Text = strComPort
            Me.txtIp.Text = strIP
            Me.txtTCPPort.Text = intTCPPort.ToString
            Me.txtServerMode.Text = Me.ServerMode.ToString
            Me.txtSecureSocket.Text = Vars.SecureSocketString(OS_SecureSocketMode)
            ' LuuXML reads the text boxes just refreshed above, so they must be updated before
            ' this call. LuuXML also closes the serial port.
            LuuXML()
        End If
        MsgBox(StringTable.cp(1665), MsgBoxStyle.Exclamation, StringTable.cp(1776))
    End Sub

    ''' <summary>
    ''' Waits 3000 ms on its own thread. If a disconnect cleared CheckIn in the meantime, no login
    ''' is recorded. Otherwise it sets the login flag and intStatus 1, and SetText marshals the
    ''' status text to the UI thread.
    ''' </summary>
    Private Sub __Cloud_StartCheckLogin()
        System.Threading.Thread.Sleep(3000)
        If aiCloud.CheckIn Then
            aiCloud.LoginStatus = True
            intStatus = 1
            SetText(StringTable.cp(1646), Me.txtStatus)
        End If
    End Sub
#End Region

End Class
