' A modal setup dialog for one bridge. The caller fills the public fields and shows the form. Load
' copies the fields into the controls. Save checks the controls in order and writes them back to
' the fields, then closes with DialogResult.OK. Cancel closes with DialogResult.Cancel. The mode
' combo decides which labels and boxes show. A shared KeyPress handler keeps the port and
' reconnect boxes to digits.
Imports COM2TCP

Public Class frmSetup

    ''' <summary>
    ''' Appended to the header label's designer text when the form loads.
    ''' </summary>
    Public _BridgeID As Integer = 0
    Public _ServerMode As EnumServerMode = EnumServerMode.Client
    Public _ComPort As String = ""
    Public _IPorName As String = ""
    Public _TCPPort As Integer = 0
    ''' <summary>
    ''' Save raises any value below 3 to 3.
    ''' </summary>
    Public _Reconnect As Integer = 10
    ''' <summary>
    ''' Held as the combo's index, so the combo's item order must match the enum.
    ''' </summary>
    Public _SecureSocket As Vars.Secure_Socket_Mode = Vars.Secure_Socket_Mode.Notuse
    Public _SocketUser As String = ""
    Public _SocketPassword As String = ""
    Public _PrivateKeyFile As String = ""
    Public _PublicKeyFile As String = ""

    Public _DeviceSerial As String = ""

    Private Sub frmSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        lblHeader.Text = lblHeader.Text + _BridgeID.ToString
        txtComPort.Text = _ComPort
        txtIPOrName_DeviceID.Text = _IPorName
        ' The Integer is converted to text implicitly.
        txtTcpPort_DevicePort.Text = _TCPPort
        ' Setting this index raises SelectedIndexChanged, which relabels the fields and sets
        ' txtReconnect to 3, so the saved value is put there after it. The index of each combo item
        ' must follow the order of its enum's values.
        cboTCPMode.SelectedIndex = _ServerMode
        txtReconnect.Text = _Reconnect.ToString
        cboSecureSocket.SelectedIndex = _SecureSocket
        txtSocketUser.Text = _SocketUser
        txtSocketPassword.Text = _SocketPassword
        txtPrivateKeyFile.Text = _PrivateKeyFile
        txtPublicKeyFile.Text = _PublicKeyFile

        tbDeviceSerial.Text = _DeviceSerial

    End Sub

    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    ''' <summary>
    ''' Each failed check shows a message and returns, leaving the dialog open. Fields set before
    ''' the failing check keep their new values. For example, with "COM1" and port "abc", _ComPort
    ''' becomes "COM1" and _TCPPort becomes 0, but no OK result follows.
    ''' </summary>
    Private Sub CmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click

        Try

            'Validate data

            'COM Port name
            If txtComPort.Text.Length < 4 Then
                ' Reached for names under four characters, so "COM" alone fails and "COM1" passes.
                MsgBox("Invalid data. Enter valid data.", MsgBoxStyle.OkOnly, "Error")
                Return
            End If
            _ComPort = txtComPort.Text

            'TCP port number
            ' A failed parse sets _TCPPort to 0, so empty or non-numeric text fails the range
            ' check. MaxLength 5 still allows up to 99999.
            Integer.TryParse(txtTcpPort_DevicePort.Text, _TCPPort)
            ' "0" and "70000" both fail here. "502" passes.
            If _TCPPort <= 0 Or _TCPPort > 65535 Then
                MsgBox("Invalid data. Enter valid data.", MsgBoxStyle.OkOnly, "Error")
                Return
            End If

            'Device name, not asked of a server, whose host box is hidden
            If cboTCPMode.SelectedIndex <> EnumServerMode.Server AndAlso txtIPOrName_DeviceID.Text.Length <= 0 Then
                MsgBox("Invalid data. Enter valid data.", MsgBoxStyle.OkOnly, "Error")
                Return
            End If
            _IPorName = txtIPOrName_DeviceID.Text

            'Reconnect
            Integer.TryParse(txtReconnect.Text, _Reconnect)
            ' Blank text parses to 0 and is raised to 3, as is "2". "15" is kept.
            If _Reconnect < 3 Then _Reconnect = 3

            'Tcp Type Mode
            _ServerMode = cboTCPMode.SelectedIndex

            'Socket security
            _SecureSocket = cboSecureSocket.SelectedIndex
            ' Any security index other than 0 needs both a user and a password. The key file boxes
            ' are not checked.
            If _SecureSocket > 0 Then
                If txtSocketUser.Text.Length = 0 Then
                    MsgBox("Invalid data. Enter valid data.", MsgBoxStyle.OkOnly, "Error")
                    Return
                End If
                If txtSocketPassword.Text.Length = 0 Then
                    MsgBox("Invalid data. Enter valid data.", MsgBoxStyle.OkOnly, "Error")
                    Return
                End If
            End If
            _SocketUser = txtSocketUser.Text
            _SocketPassword = txtSocketPassword.Text
            ' Paths are stored as typed, with no check that the files exist.
            _PrivateKeyFile = txtPrivateKeyFile.Text
            _PublicKeyFile = txtPublicKeyFile.Text

            _DeviceSerial = tbDeviceSerial.Text

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
            ' Any exception in the checks or assignments ends here, and the dialog stays open.
            MsgBox("Cannot save data.", MsgBoxStyle.OkOnly, "Error")
        End Try

    End Sub

    Private Sub frmSetup_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' The public fields are ordinary members, so the caller can still read them after this.
        Me.Dispose()
    End Sub

    Private Sub CmdFileBrowser1_Click(sender As Object, e As EventArgs) Handles cmdFileBrowser1.Click

        Dim ofd As OpenFileDialog
        ofd = New OpenFileDialog
        ' Both browse buttons start in the Certs folder beside the executable.
        Dim mydir As String = System.Windows.Forms.Application.StartupPath + "\Certs"
        ofd.InitialDirectory = mydir

        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtPrivateKeyFile.Text = ofd.FileName
        End If

    End Sub

    Private Sub CmdFileBrowser2_Click(sender As Object, e As EventArgs) Handles cmdFileBrowser2.Click

        Dim ofd As OpenFileDialog
        ofd = New OpenFileDialog
        Dim mydir As String = System.Windows.Forms.Application.StartupPath + "\Certs"
        ofd.InitialDirectory = mydir

        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtPublicKeyFile.Text = ofd.FileName
        End If

    End Sub

    Private Sub txtTcpPort_DevicePort_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtTcpPort_DevicePort.KeyPress, txtReconnect.KeyPress

        ' Backspace (8) and the digits (48 to 57) pass. Codes 37 to 40 also pass unchanged. Any
        ' other key becomes Chr(0) and is marked handled, so it never reaches the box. Pasted text
        ' is not filtered here, and Save's TryParse copes with it.
        Dim c As Short = Asc(e.KeyChar)
        If c = 8 Then

        ElseIf c >= 37 AndAlso c <= 40 Then

        ElseIf (c < 48) Or (c > 57) Then

            'cancel key press
            c = 0

        End If
        e.KeyChar = Chr(c)
        If c = 0 Then e.Handled = True

    End Sub

    Private Sub cboTCPMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTCPMode.SelectedIndexChanged

        ' Index 0 asks for a remote host and port. Index 1 hides the host box and asks for a
        ' listen port. Index 2 relabels the host box as Device ID and shows the device serial box.
        ' Every branch resets the reconnect box to 3, so changing mode discards a typed value.
        If cboTCPMode.SelectedIndex = 0 Then

            lbRemoteHost_IdDevice.Text = "Remote host"
            lbRemoteHost_IdDevice.Visible = True
            txtIPOrName_DeviceID.Visible = True

            lbComPort_Serial.Text = "COM Port"

            lbTCPPort_DevicePort.Text = "Remote port"

            lbDeviceSerial.Visible = False
            tbDeviceSerial.Visible = False

            txtReconnect.Text = 3

        ElseIf cboTCPMode.SelectedIndex = 1 Then

            lbRemoteHost_IdDevice.Text = "Remote host"
            lbRemoteHost_IdDevice.Visible = False
            txtIPOrName_DeviceID.Visible = False

            lbComPort_Serial.Text = "COM Port"

            lbTCPPort_DevicePort.Text = "Listen port"

            lbDeviceSerial.Visible = False
            tbDeviceSerial.Visible = False

            txtReconnect.Text = 3

        ElseIf cboTCPMode.SelectedIndex = 2 Then

            lbRemoteHost_IdDevice.Text = "Device ID"
            lbRemoteHost_IdDevice.Visible = True
            txtIPOrName_DeviceID.Visible = True

            lbComPort_Serial.Text = "COM Port"

            lbTCPPort_DevicePort.Text = "Device port"

            lbDeviceSerial.Visible = True
            tbDeviceSerial.Visible = True

            txtReconnect.Text = 3

        End If

    End Sub

End Class
