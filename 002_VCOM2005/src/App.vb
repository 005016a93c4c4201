Namespace Global.App

    ''' <summary>
    ''' The config file and the names of its nodes. A bridge's nodes carry the names that
    ''' COM2TCP.LuuXML writes, so that Add bridge and the settings dialog share them.
    ''' </summary>
    Public Module ConfigNames
        Public ReadOnly FILE_CONFIG As String = StringTable.cp(1799)
        Public Const _DOUBLE_SLASH As String = "\"
        ' Finds a node at any depth, so "//parent//node" reaches what WriteNode puts under the
        ' document element.
        Public Const _separ As String = "//"
        Public Const _CONFIG As String = "Config"
        Public Const _NUMBER_OF_BRIDGE As String = "NumberOfBridge"
        Public ReadOnly _BRIDGE As String = StringTable.cp(1239)
        Public ReadOnly _COM_PORT As String = StringTable.cp(1252)
        Public ReadOnly _IP_PORT_NAME As String = StringTable.cp(1267)
        Public ReadOnly _TCP_PORT As String = StringTable.cp(1272)
        Public ReadOnly _RECONNECT As String = StringTable.cp(1287)
        Public Const _KEY As String = "Key"
        Public Const _FIRSTLINE As String = "FirstLine"
        Public Const _CLIENT_MODE As String = "ClientMode"
    End Module

    Public Module _dir
        Public ReadOnly Property ConfigVCOM As String
            Get
                Return Application.StartupPath & _DOUBLE_SLASH & FILE_CONFIG
            End Get
        End Property
    End Module

    Public Module ComCommands
        ''' <summary>
        ''' Runs a command line, the program and then its arguments, and returns the lines it
        ''' printed.
        ''' </summary>
        Public Function DosCommand(ByVal owner As Form, ByVal command As String) As List(Of String)
            Dim lines As New List(Of String)
            Dim parts() As String = command.Split(New Char() {" "c}, 2)
            Dim psi As New ProcessStartInfo(parts(0), If(parts.Length > 1, parts(1), ""))
            psi.UseShellExecute = False
            psi.RedirectStandardOutput = True
            psi.CreateNoWindow = True
            Using p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)
                Dim line As String = p.StandardOutput.ReadLine()
                While line IsNot Nothing
                    lines.Add(line)
                    line = p.StandardOutput.ReadLine()
                End While
                p.WaitForExit()
            End Using
            Return lines
        End Function
    End Module

End Namespace
