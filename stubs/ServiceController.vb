' Stand-in for the Windows service manager, compiled into VCOM2005 where the build is not on
' Windows: Mono's ServiceController throws NotImplementedException for Status. A service counts as
' Running while a process of its name runs on this machine, else Stopped.
Imports System.ComponentModel

Namespace Global.System.ServiceProcess
    Public Class ServiceController
        Inherits Component

        Private ReadOnly _name As String

        Public Sub New(ByVal name As String)
            _name = name
        End Sub

        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                Dim found = Process.GetProcessesByName(_name)
                For Each p In found
                    p.Dispose()
                Next
                Return If(found.Length > 0, ServiceControllerStatus.Running, ServiceControllerStatus.Stopped)
            End Get
        End Property
    End Class
End Namespace
