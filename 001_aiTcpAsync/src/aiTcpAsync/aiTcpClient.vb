' Wraps a TCP socket for one peer and turns it into event-driven byte traffic. It either dials out
' with automatic reconnection or adopts a socket that was already accepted. A dedicated background
' thread owns the connection's lifetime: it configures keep-alive, starts the asynchronous read
' chain and raises DeviceStatus. It then polls _connectStatus every 200 ms until a read, a write
' or closeConnect moves it off 1. Received chunks and outgoing buffers each pass through a
' concurrent queue drained by at most one thread-pool task, so DataReceived fires in arrival order
' and writes never interleave.
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Collections.Concurrent

Namespace aiTcpAsync
Public Class aiTcpClient
    Public Property serial As String
    Public Property id As String
    Public Property session As String
    Public Property user As String
    Public Property password As String
    Public Property CheckIn As Boolean
    Public Property sendSession As Boolean
    Public Property LoginStatus As Boolean
    Public Property CloudMode As Boolean
    Public Property CloudData As Byte()
    Public ReadOnly Property clientId As String = New Random().Next(1, 10000000).ToString(AppCore.EmbeddedResourceLoader.GetString(42))

    Private WithEvents TCPClient As New System.Net.Sockets.TcpClient
    Public ReadOnly Property client As System.Net.Sockets.TcpClient
        Get
            Return TCPClient
        End Get
    End Property
    Public ReadOnly Property connectStatus As Boolean
        Get
            ' _connectStatus is 1 when connected, 2 after a failed connect or closeConnect, and 0
            ' when the link is lost during a read or write; only 1 counts as connected.
            Return _connectStatus = 1
        End Get
    End Property


    Public Event DataReceived(ByVal sender As Object, ByVal data As Byte())
    Public Event DeviceStatus(ByVal sender As Object, ByVal status As Boolean)

    Public Sub New()
        serial = ""
        id = ""
        session = ""
        user = ""
        password = ""
        LoginStatus = False
        CheckIn = True
        sendSession = False
        ' A ReadOnly auto property may be assigned in Sub New, so this value replaces the one from
        ' the property initializer.
        clientId = Date.Now.ToString(AppCore.EmbeddedResourceLoader.GetString(59)) + (New Random().Next(1, 1000000).ToString(AppCore.EmbeddedResourceLoader.GetString(92)))
        CloudMode = False
        ' CloudData starts as a one-element array, so with CloudMode on and no data assigned, a
        ' single byte is sent on connect.
        ReDim Me.CloudData(0)
    End Sub

    Public Property RemotePort As Integer = 0
    Public Property RemoteIP As String = ""

    Private Const _maxBytes As Integer = 1024
    ''' <summary>
    ''' Holds _maxBytes + 1 elements, while each read asks for at most _maxBytes; every BeginRead
    ''' reuses this same buffer.
    ''' </summary>
    Private _arrClientData(_maxBytes) As Byte
    Private _safeLocker As New Object
    Private _intervalRetry As Integer = 10
    Private _incomingQueue As New ConcurrentQueue(Of Byte())
    Private _outgoingQueue As New ConcurrentQueue(Of Byte())
    Private _incomingLock As New Object
    Private _outgoingLock As New Object
    Private _incomingActive As Boolean = False
    Private _outgoingActive As Boolean = False
    Private _connectStatus As Integer
    ''' <summary>
    ''' Adopts a socket that was accepted elsewhere; unlike ConnectTCP there is no retry loop, so
    ''' once the link drops this object stays disconnected.
    ''' </summary>
    Public Sub ConnectCreateFromServer(ByVal _tcpClient As System.Net.Sockets.TcpClient)
        TCPClient = _tcpClient
        Dim connectClientThread As New Thread(New ThreadStart(AddressOf TcpReceiveThread))
        connectClientThread.SetApartmentState(ApartmentState.MTA)
        connectClientThread.IsBackground = True
        connectClientThread.Start()
    End Sub
    Private Sub TcpReceiveThread()
        Try
            Try
                TCPClient.LingerState = New LingerOption(False, 0)
                TCPClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, True)
                GetTCPKeepAlive(TCPClient.Client, CULng(5000), CULng(2000))
                _connectStatus = 1
                TCPClient.GetStream.BeginRead(_arrClientData, 0, _maxBytes, AddressOf OnCompletedRead, Nothing)
                RaiseEvent DeviceStatus(Me, True)
            Catch ex As Exception
                _connectStatus = 2
            End Try
            ' Waits here until OnCompletedRead, ProcessOutgoingQueue or closeConnect changes the
            ' status; a failed setup (status 2) skips straight to cleanup.
            Do While _connectStatus = 1
                Thread.Sleep(200)
            Loop
            Try
                RaiseEvent DeviceStatus(Me, False)
                TCPClient.Close()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    Public Sub ConnectTCP()
        ' Clearing the field makes the connect thread build a fresh socket rather than closing the
        ' one created by the field initializer.
        TCPClient = Nothing
        Dim connectClientThread As New Thread(New ThreadStart(AddressOf ConnectTCPThread))
        connectClientThread.SetApartmentState(ApartmentState.MTA)
        connectClientThread.IsBackground = True
        connectClientThread.Start()
    End Sub
    Dim ClosingConnect As Boolean = False
    Private Sub ConnectTCPThread()
        ' ClosingConnect is checked only here, so after closeConnect the thread still finishes the
        ' current wait, raises DeviceStatus(False) and sleeps the retry interval before it exits.
        Do Until ClosingConnect
            If TCPClient IsNot Nothing Then
                TCPClient.Close()
                TCPClient = Nothing
            End If
            TCPClient = New System.Net.Sockets.TcpClient(AddressFamily.InterNetwork)
            Try
                TCPClient.LingerState = New LingerOption(False, 0)
                TCPClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, True)
                GetTCPKeepAlive(TCPClient.Client, CULng(5000), CULng(2000))
                ' A refused or unreachable connect throws, sets status 2 and falls through to the
                ' retry sleep; with _intervalRetry = 10 the next attempt comes 10 seconds later.
                TCPClient.Connect(RemoteIP, RemotePort)
                _connectStatus = 1
                ' CloudData is queued before DeviceStatus(True), so it goes out ahead of anything
                ' sent from that handler; the handler has run before the first read.
                If CloudMode Then SendDataByte(CloudData)
                RaiseEvent DeviceStatus(Me, True)
                TCPClient.GetStream.BeginRead(_arrClientData, 0, _maxBytes, AddressOf OnCompletedRead, Nothing) 'TCPServer 讀到資料就寫入BUFFER
            Catch ex As Exception
                _connectStatus = 2
            End Try
            Do While _connectStatus = 1
                Thread.Sleep(200)
            Loop
            Try
                RaiseEvent DeviceStatus(Me, False)
                TCPClient.Close()
            Catch ex As Exception
            End Try
            Thread.Sleep(_intervalRetry * 1000)
        Loop
    End Sub
    Private Sub OnCompletedRead(ByVal o As IAsyncResult)
        SyncLock _safeLocker
            Try
                ' SyncLock keeps read callbacks from overlapping; EndRead returns 0 when the peer
                ' closes, which marks the link as lost.
                Dim iRx = TCPClient.GetStream.EndRead(o)
                If iRx < 1 Then
                    _connectStatus = 0
                Else
                    ' The bytes are copied out because the next BeginRead overwrites
                    ' _arrClientData; for example, iRx = 300 gives a 300-byte array.
                    Dim receivedBytes(iRx - 1) As Byte
                    Buffer.BlockCopy(_arrClientData, 0, receivedBytes, 0, iRx)
                    _incomingQueue.Enqueue(receivedBytes)
                    BeginProcessingIncoming()
                    TCPClient.GetStream.BeginRead(_arrClientData, 0, _maxBytes, AddressOf OnCompletedRead, Nothing)
                End If
            Catch ex As Exception
                _connectStatus = 0
            End Try
        End SyncLock
    End Sub

    Private Sub BeginProcessingIncoming()
        SyncLock _incomingLock
            ' Only one drain task runs at a time, which keeps DataReceived calls sequential and in
            ' queue order.
            If _incomingActive Then Return
            _incomingActive = True
            Task.Run(Sub() ProcessIncomingQueue())
        End SyncLock
    End Sub
    Private Sub ProcessIncomingQueue()
        Dim buffer As Byte()
        While _incomingQueue.IsEmpty = False
            If _incomingQueue.TryDequeue(buffer) Then
                RaiseEvent DataReceived(Me, buffer)
            End If
        End While
        ' Rechecking after the flag is cleared catches a chunk enqueued between the empty test and
        ' the reset, which would otherwise wait for the next read.
        SyncLock _incomingLock
            _incomingActive = False
            If _incomingQueue.IsEmpty = False Then
                BeginProcessingIncoming()
            End If
        End SyncLock
    End Sub
    Public Sub SendData(ByVal strData As String)
        Dim arrData As Byte() = System.Text.Encoding.UTF8.GetBytes(strData)
        SendDataByte(arrData)
    End Sub
    Public Sub SendDataByte(ByVal arrData As Byte())
        ' Can be called from any thread; the bytes are written later by a thread-pool task, not by
        ' the caller.
        _outgoingQueue.Enqueue(arrData)
        BeginProcessingOutgoing()
    End Sub
    Private Sub BeginProcessingOutgoing()
        SyncLock _outgoingLock
            If _outgoingActive Then Return
            _outgoingActive = True
            Task.Run(Sub() ProcessOutgoingQueue())
        End SyncLock
    End Sub
    Private Sub ProcessOutgoingQueue()
        Dim buffer As Byte()
        While _outgoingQueue.IsEmpty = False
            If _outgoingQueue.TryDequeue(buffer) Then
                Try
                    ' A buffer dequeued while no socket exists is discarded without being written.
                    ' A write error sets status 0, so the connection thread closes the socket and,
                    ' in client mode, reconnects.
                    If TCPClient IsNot Nothing Then
                        Dim _stream = TCPClient.GetStream()
                        _stream.Write(buffer, 0, buffer.Length)
                        _stream.Flush()
                    End If
                Catch ex As Exception
                    _connectStatus = 0
                End Try
            End If
        End While
        SyncLock _outgoingLock
            _outgoingActive = False
            If _outgoingQueue.IsEmpty = False Then
                BeginProcessingOutgoing()
            End If
        End SyncLock
    End Sub
    Public Sub closeConnect()
        ClosingConnect = True
        _connectStatus = 2
    End Sub
    Private Function GetTCPKeepAlive(ByVal socket As Socket, ByVal timeout As ULong, ByVal interval As ULong) As Boolean

        Try
            ' Builds the 12-byte Windows tcp_keepalive structure: three little-endian 32-bit
            ' values for on/off, idle time and probe interval in milliseconds. With 5000 and 2000
            ' the bytes are 01 00 00 00, 88 13 00 00, D0 07 00 00; a zero in either argument
            ' writes 0 as the on/off flag.
            Dim inOptionValues(3 * 4 - 1) As Byte
            Dim inOptions As ULong() = New ULong() {If((timeout = 0 Or interval = 0), 0, 1), timeout, interval}
            For i As Integer = 0 To inOptions.Length - 1
                inOptionValues(i * 4 + 3) = CByte(CLng(inOptions(i) >> (8 * 3)) And 255)
                inOptionValues(i * 4 + 2) = CByte(CLng(inOptions(i) >> (8 * 2)) And 255)
                inOptionValues(i * 4 + 1) = CByte(CLng(inOptions(i) >> (8 * 1)) And 255)
                inOptionValues(i * 4 + 0) = CByte(CLng(inOptions(i) >> (8 * 0)) And 255)
            Next

            Dim outOptionValues As Byte() = BitConverter.GetBytes(0)
            socket.IOControl(IOControlCode.KeepAliveValues, inOptionValues, outOptionValues)
        Catch ex As Exception
            ' Any failure returns False, but both callers ignore the result, so connection setup
            ' continues without the custom timings.
            Return False
        End Try
        Return True
    End Function
End Class
End Namespace
