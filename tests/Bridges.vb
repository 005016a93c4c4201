Imports System.Net
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports VCOM2005

''' <summary>
''' The two ends a bridge joins: a pair of socat terminals ("COMn:" for the program, "COMn.peer"
''' for the test) and TCP sockets of the test on 127.0.0.1.
''' </summary>
Public Module Bridges

    ''' <summary>
    ''' Loads bridge 1 of the config and starts it, as frmMain does for each bridge, on the thread of
    ''' the row's window.
    ''' </summary>
    Public Function StartBridge(ParamArray bridges() As String) As BridgeWindow
        WriteConfig(bridges)
        Dim window As New BridgeWindow()
        window.Invoke(Sub(row)
                          row.BridgeID = 1
                          row.LoadXML(New Process_XML(ConfigPath), 1)
                          row.ConnectCOM()
                          If row.ServerMode = COM2TCP.EnumServerMode.Server Then
                              row.ServerListen()
                          ElseIf row.ServerMode = COM2TCP.EnumServerMode.Client Then
                              row.ConnectTCP()
                          End If
                      End Sub)
        Return window
    End Function

    Public Function WaitUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 5) As Boolean
        Dim deadline = Date.Now.AddSeconds(seconds)
        While Not condition()
            If Date.Now > deadline Then Return False
            Thread.Sleep(50)
        End While
        Return True
    End Function

    Public Function Connect(ByVal port As Integer) As TcpClient
        Dim tcp As TcpClient = Nothing
        WaitUntil(Function()
                      Try
                          tcp = New TcpClient("127.0.0.1", port)
                          Return True
                      Catch ex As SocketException
                          Return False
                      End Try
                  End Function)
        tcp.ReceiveTimeout = 5000
        Return tcp
    End Function

    Public Sub Send(ByVal tcp As TcpClient, ByVal data() As Byte)
        tcp.GetStream().Write(data, 0, data.Length)
    End Sub

    Public Sub Send(ByVal tcp As TcpClient, ByVal text As String)
        Send(tcp, Encoding.UTF8.GetBytes(text))
    End Sub

    ''' <summary>Reads exactly count bytes; a read that times out throws.</summary>
    Public Function Receive(ByVal tcp As TcpClient, ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim got = 0
        While got < count
            Dim n = tcp.GetStream().Read(data, got, count - got)
            If n = 0 Then Throw New IO.EndOfStreamException()
            got += n
        End While
        Return data
    End Function

    Public Function ReceiveText(ByVal tcp As TcpClient, ByVal count As Integer) As String
        Return Encoding.UTF8.GetString(Receive(tcp, count))
    End Function

    Public Function NewKeyFiles() As String()
        Using rsa As New RSACryptoServiceProvider(1024)
            Dim files = {IO.Path.GetTempFileName(), IO.Path.GetTempFileName()}
            IO.File.WriteAllText(files(0), rsa.ToXmlString(True))
            IO.File.WriteAllText(files(1), rsa.ToXmlString(False))
            Return files
        End Using
    End Function

    Public Function Key(ByVal file As String) As RSACryptoServiceProvider
        Dim rsa As New RSACryptoServiceProvider()
        rsa.FromXmlString(IO.File.ReadAllText(file))
        Return rsa
    End Function

End Module

''' <summary>
''' A bridge row in a window whose message loop runs on a thread of its own, as frmMain's rows do in
''' the program, so what the bridge shows waits on that loop. The window and the row are made, closed
''' and disposed on that thread; Dispose ends the loop and waits for the thread.
''' </summary>
Public Class BridgeWindow
    Implements IDisposable

    Private ReadOnly _ui As Thread
    Private _window As Form
    Private _row As COM2TCP

    Public Sub New()
        Dim shown As New ManualResetEvent(False)
        _ui = New Thread(Sub()
                             _window = New Form()
                             _row = New COM2TCP()
                             _window.Controls.Add(_row)
                             AddHandler _window.Shown, Sub() shown.Set()
                             Application.Run(_window)
                         End Sub) With {.IsBackground = True}
        _ui.Start()
        shown.WaitOne()
    End Sub

    Public ReadOnly Property Row As COM2TCP
        Get
            Return _row
        End Get
    End Property

    ''' <summary>Runs action with the row on the window's thread and waits for it.</summary>
    Public Sub Invoke(ByVal action As Action(Of COM2TCP))
        _window.Invoke(action, _row)
    End Sub

    ''' <summary>
    ''' The row turns its display off only in its Disposed handler, once its handles are gone, so a
    ''' connection that drops while the window closes would be shown on no window; it is off first.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Invoke(Sub(row) row.flagDisplay = False)
        _window.Invoke(New MethodInvoker(AddressOf _window.Close))
        _ui.Join()
    End Sub
End Class

''' <summary>A pair of linked terminals made by socat: the program opens "COMn:", the test "COMn.peer".</summary>
Public Class Pty
    Implements IDisposable

    Private ReadOnly _socat As Process
    Private ReadOnly _peer As IO.FileStream
    Private ReadOnly _received As New List(Of Byte)
    Private ReadOnly _links() As String

    Public Sub New(ByVal com As String)
        _links = {com & ":", com & ".peer"}
        RemoveLinks()
        _socat = Process.Start(New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,link={0}: pty,raw,echo=0,link={0}.peer", com)) With {.UseShellExecute = False})
        WaitUntil(Function() _links.All(AddressOf IO.File.Exists))
        _peer = New IO.FileStream(com & ".peer", IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite, 1)
        Dim reader As New Thread(Sub()
                                     Dim chunk(4095) As Byte
                                     Try
                                         Do
                                             Dim n = _peer.Read(chunk, 0, chunk.Length)
                                             If n <= 0 Then Exit Do
                                             SyncLock _received
                                                 _received.AddRange(chunk.Take(n))
                                             End SyncLock
                                         Loop
                                     Catch ex As Exception
                                     End Try
                                 End Sub) With {.IsBackground = True}
        reader.Start()
    End Sub

    Public Sub Send(ByVal text As String)
        Dim data = Encoding.UTF8.GetBytes(text)
        _peer.Write(data, 0, data.Length)
        _peer.Flush()
    End Sub

    ''' <summary>What the program wrote to the port: the first count bytes, or Nothing after 5 s.</summary>
    Public Function Receive(ByVal count As Integer) As String
        If Not WaitUntil(Function() Received.Length >= count) Then Return Nothing
        SyncLock _received
            Dim text = Encoding.UTF8.GetString(_received.Take(count).ToArray())
            _received.RemoveRange(0, count)
            Return text
        End SyncLock
    End Function

    ''' <summary>All that the program wrote to the port and the test has not taken.</summary>
    Public ReadOnly Property Received As String
        Get
            SyncLock _received
                Return Encoding.UTF8.GetString(_received.ToArray())
            End SyncLock
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        _socat.Kill()
        _socat.WaitForExit()
        RemoveLinks()
    End Sub

    Private Sub RemoveLinks()
        For Each link In _links
            IO.File.Delete(link)
        Next
    End Sub
End Class
