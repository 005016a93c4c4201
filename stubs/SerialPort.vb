' Stand-in for the serial device, compiled into VCOM2005 where the build is not on Windows: Mono's
' SerialPort cannot run here (ReceivedBytesThreshold throws, and opening a pseudo-terminal fails on
' the DTR/RTS ioctl). A port is the file that PortName names, relative to the working folder, such
' as the terminal that "socat pty,raw,echo=0,link=COM1: pty,raw,echo=0,link=COM1.peer" makes: what
' is written at the peer end arrives through DataReceived and Read, and Write comes out there.
' Line settings are kept but not applied; the terminal is raw.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading

Namespace Global.System.IO.Ports
    Public Class SerialPort
        Inherits Component

        Public Event DataReceived As SerialDataReceivedEventHandler
        Public Event ErrorReceived As SerialErrorReceivedEventHandler

        Public Property PortName As String = "COM1"
        Public Property BaudRate As Integer = 9600
        Public Property DataBits As Integer = 8
        Public Property Parity As Parity = Parity.None
        Public Property ReceivedBytesThreshold As Integer = 1

        Private _reader As FileStream
        Private _writer As FileStream
        Private ReadOnly _received As New List(Of Byte)

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>
        ''' The ports that are there: files named "COMn:" in the working folder, without the colon.
        ''' </summary>
        Public Shared Function GetPortNames() As String()
            Return Directory.GetFiles(Directory.GetCurrentDirectory(), "COM*:").
                Select(Function(f) Path.GetFileName(f).TrimEnd(":"c)).ToArray()
        End Function

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return _reader IsNot Nothing
            End Get
        End Property

        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("The port is already open.")
            Dim device As String = Path.GetFullPath(PortName)
            If Not File.Exists(device) Then Throw New IOException("The port '" & PortName & "' does not exist.")
            _reader = New FileStream(device, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
            _writer = New FileStream(device, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
            Dim t As New Thread(AddressOf ReadLoop) With {.IsBackground = True}
            t.Start(_reader)
        End Sub

        Public Sub Close()
            Dim reader = _reader
            _reader = Nothing
            If reader Is Nothing Then Return
            reader.Dispose()
            _writer.Dispose()
            SyncLock _received
                _received.Clear()
            End SyncLock
        End Sub

        Public ReadOnly Property BytesToRead As Integer
            Get
                SyncLock _received
                    Return _received.Count
                End SyncLock
            End Get
        End Property

        Public Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            SyncLock _received
                Dim n As Integer = Math.Min(count, _received.Count)
                _received.CopyTo(0, buffer, offset, n)
                _received.RemoveRange(0, n)
                Return n
            End SyncLock
        End Function

        Public Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
            _writer.Write(buffer, offset, count)
            _writer.Flush()
        End Sub

        ''' <summary>
        ''' Reads the device until it fails; while the port is still open, a failure (the peer has
        ''' gone) raises ErrorReceived.
        ''' </summary>
        Private Sub ReadLoop(ByVal state As Object)
            Dim reader = CType(state, FileStream)
            Dim chunk(4095) As Byte
            Try
                Do
                    Dim n As Integer = reader.Read(chunk, 0, chunk.Length)
                    If n <= 0 Then Exit Do
                    If reader IsNot _reader Then Return
                    SyncLock _received
                        _received.AddRange(chunk.Take(n))
                    End SyncLock
                    If BytesToRead >= ReceivedBytesThreshold Then RaiseEvent DataReceived(Me, Nothing)
                Loop
            Catch ex As Exception
            End Try
            If reader Is _reader Then RaiseEvent ErrorReceived(Me, Nothing)
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
