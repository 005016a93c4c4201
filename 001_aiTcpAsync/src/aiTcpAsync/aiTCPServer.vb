' Runs a TCP listener that accepts clients on a background thread. Each accepted socket is wrapped
' in an aiTcpClient and kept in a list shared under listLock. The clients' data and status events
' are passed on through this class's own events. SendDataByte and CloseClient look up clients in
' that list. Once stopListen or Dispose sets the stop flag, nothing clears it again.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace aiTcpAsync
Public Class aiTCPServer

    Delegate Sub DataReceivedByteEventHandler(ByVal sender As Object, ByVal data() As Byte)
    Event DataReceivedByte As DataReceivedByteEventHandler
    Delegate Sub DeviceStatusEventHandler(ByVal sender As Object, ByVal status As Boolean)
    Event DeviceStatus As DeviceStatusEventHandler


    ''' <summary>
    ''' With port 0 the listener takes whatever free port the system assigns.
    ''' </summary>
    Private _tcpPort As Integer = 0
    Private WithEvents TCPServer As TcpListener

    ''' <summary>
    ''' Accepted clients stay here until clientStatus removes them on a false status.
    ''' </summary>
    Private tcpClientList As New List(Of aiTcpClient)(0)

    ''' <summary>
    ''' Returns False when the list is empty, no client matches, or the write throws. It returns
    ''' True only after the bytes are written and flushed.
    ''' </summary>
    Public Function SendDataByte(ByVal id As String, ByVal arrData As Byte()) As Boolean
        SendDataByte = False
        If tcpClientList.Count > 0 Then
            Dim tcp As aiTcpClient
            ' With IsOnlyClient set or an empty id, the first listed client is used; otherwise the
            ' client whose clientId equals id.
            If IsOnlyClient Or id.Length <= 0 Then
                tcp = tcpClientList(0)
            Else
                SyncLock listLock
                    tcp = tcpClientList.Find(Function(pre) pre.clientId = id)
                End SyncLock
            End If
            Try
                If Not tcp Is Nothing Then
                    Dim ns As NetworkStream = tcp.client.GetStream
                    ns.Write(arrData, 0, arrData.Length)
                    ns.Flush()
                    SendDataByte = True
                End If
            Catch ex As Exception
            End Try
        End If
    End Function

    ''' <summary>
    ''' A false status removes every entry with that client's clientId. The event is then raised on
    ''' a new background thread, so the reporting client's thread does not wait on listeners.
    ''' </summary>
    Public Sub clientStatus(ByVal sender As Object, ByVal status As Boolean)
        Dim tcp As aiTcpClient = CType(sender, aiTcpClient)
        If Not status Then
            SyncLock listLock
                tcpClientList.RemoveAll(Function(pre) pre.clientId = tcp.clientId)
            End SyncLock
        End If
        Dim t = New Thread(Sub() RaiseEvent DeviceStatus(sender, status)) With {
                    .IsBackground = True
                }
        t.Start()
    End Sub

    ''' <summary>
    ''' The client itself is the sender, so listeners can tell clients apart by its clientId.
    ''' </summary>
    Private Sub self_DataReceivedByte(ByVal sender As Object, ByVal data() As Byte)
        RaiseEvent DataReceivedByte(sender, data)
    End Sub

    Public Sub CloseClient(clientId As String)
        Dim tcp As aiTcpClient = tcpClientList.Find(Function(pre) pre.clientId = clientId)
        If Not tcp Is Nothing Then
            tcp.closeConnect()
        End If
    End Sub


    Public Property IsOnlyClient As Boolean = False

    ''' <summary>
    ''' Read only when ServerListen first creates the listener, so a later change does not move an
    ''' existing listener.
    ''' </summary>
    Public Property TCPPort As Integer
        Get
            Return _tcpPort
        End Get
        Set(value As Integer)
            _tcpPort = value
        End Set
    End Property

    ''' <summary>
    ''' The listener starts on the caller's thread, so a port already in use throws here. Accepting
    ''' runs on a background thread, so this returns at once and does not keep the process alive.
    ''' </summary>
    Public Sub ServerListen()
        ' A stopped server returns here, so it cannot be restarted.
        If isStopListen Then
            Return
        End If
        If TCPServer Is Nothing Then
            TCPServer = New TcpListener(IPAddress.Any, _tcpPort)
        End If
        TCPServer.Start()
        Dim t = New Thread(AddressOf self_ServerListen) With {
                    .IsBackground = True
                }
        t.Start()
    End Sub

    Private Sub self_ServerListen()
        Try
            ' Stopping the listener makes the blocked AcceptTcpClient throw. The inner Catch
            ' swallows that before the flag is checked again.
            While Not isStopListen
                Try
                    Dim tcpClient As TcpClient = TCPServer.AcceptTcpClient

                    tcpClient.LingerState.Enabled = True
                    tcpClient.LingerState.LingerTime = 3
                    Try
                        ' If any of these steps throws, the client is never added to the list.
                        Dim tcp As aiTcpClient = New aiTcpClient()
                        AddHandler tcp.DataReceived, AddressOf self_DataReceivedByte
                        AddHandler tcp.DeviceStatus, AddressOf clientStatus
                        tcp.ConnectCreateFromServer(tcpClient)
                        ' In single-client mode each earlier client is closed, so the newest
                        ' connection takes over.
                        If IsOnlyClient Then
                            SyncLock listLock
                                For Each t As aiTcpClient In tcpClientList
                                    Try
                                        t.closeConnect()
                                    Catch ex As Exception

                                    End Try

                                Next
                            End SyncLock
                        End If

                        SyncLock listLock
                            tcpClientList.Add(tcp)
                        End SyncLock
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                End Try
                ' This pause follows every accept attempt, whether it succeeded or not, so at most
                ' about one client is taken per second.
                Thread.Sleep(1000)
            End While
        Catch ex As Exception
        End Try
    End Sub


    Private isStopListen As Boolean = False
    Private listLock As Object = New Object()

    Public Sub stopListen()
        Try
            isStopListen = True
            If Not TCPServer Is Nothing Then
                TCPServer.Stop()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Stops listening and closes every accepted client.
    ''' </summary>
    Public Sub Dispose()
        ' After the stopListen steps this closes each listed client. Entries leave the list only
        ' through clientStatus.
        Try
            isStopListen = True
            If Not TCPServer Is Nothing Then
                TCPServer.Stop()
            End If
            SyncLock listLock
                tcpClientList.ForEach(Sub(t) t.closeConnect())
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
