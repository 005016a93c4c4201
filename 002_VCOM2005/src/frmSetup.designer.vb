<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetup))
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cboSecureSocket = New System.Windows.Forms.ComboBox()
        Me.lbComPort_Serial = New System.Windows.Forms.Label()
        Me.txtTcpPort_DevicePort = New System.Windows.Forms.TextBox()
        Me.lbTCPPort_DevicePort = New System.Windows.Forms.Label()
        Me.txtIPOrName_DeviceID = New System.Windows.Forms.TextBox()
        Me.lbRemoteHost_IdDevice = New System.Windows.Forms.Label()
        Me.txtReconnect = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cboTCPMode = New System.Windows.Forms.ComboBox()
        Me.txtSocketUser = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtSocketPassword = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtPrivateKeyFile = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtPublicKeyFile = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdFileBrowser1 = New System.Windows.Forms.Button()
        Me.cmdFileBrowser2 = New System.Windows.Forms.Button()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.txtComPort = New System.Windows.Forms.TextBox()
        Me.tbDeviceSerial = New System.Windows.Forms.TextBox()
        Me.lbDeviceSerial = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(337, 49)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(111, 20)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "Secure Socket"
        '
        'cboSecureSocket
        '
        Me.cboSecureSocket.BackColor = System.Drawing.SystemColors.Window
        Me.cboSecureSocket.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSecureSocket.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSecureSocket.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cboSecureSocket.FormattingEnabled = True
        Me.cboSecureSocket.Items.AddRange(New Object() {"Not used", "Encrypt only", "Encrypt and private auth", "Encrypt and public auth"})
        Me.cboSecureSocket.Location = New System.Drawing.Point(474, 46)
        Me.cboSecureSocket.Name = "cboSecureSocket"
        Me.cboSecureSocket.Size = New System.Drawing.Size(201, 28)
        Me.cboSecureSocket.TabIndex = 30
        '
        'lbComPort_Serial
        '
        Me.lbComPort_Serial.AutoSize = True
        Me.lbComPort_Serial.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbComPort_Serial.Location = New System.Drawing.Point(24, 52)
        Me.lbComPort_Serial.Name = "lbComPort_Serial"
        Me.lbComPort_Serial.Size = New System.Drawing.Size(75, 20)
        Me.lbComPort_Serial.TabIndex = 32
        Me.lbComPort_Serial.Text = "COM Port"
        '
        'txtTcpPort_DevicePort
        '
        Me.txtTcpPort_DevicePort.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTcpPort_DevicePort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtTcpPort_DevicePort.Location = New System.Drawing.Point(130, 138)
        Me.txtTcpPort_DevicePort.MaxLength = 5
        Me.txtTcpPort_DevicePort.Name = "txtTcpPort_DevicePort"
        Me.txtTcpPort_DevicePort.Size = New System.Drawing.Size(201, 26)
        Me.txtTcpPort_DevicePort.TabIndex = 35
        '
        'lbTCPPort_DevicePort
        '
        Me.lbTCPPort_DevicePort.AutoSize = True
        Me.lbTCPPort_DevicePort.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTCPPort_DevicePort.Location = New System.Drawing.Point(24, 141)
        Me.lbTCPPort_DevicePort.Name = "lbTCPPort_DevicePort"
        Me.lbTCPPort_DevicePort.Size = New System.Drawing.Size(91, 20)
        Me.lbTCPPort_DevicePort.TabIndex = 34
        Me.lbTCPPort_DevicePort.Text = "TCP Port"
        '
        'txtIPOrName_DeviceID
        '
        Me.txtIPOrName_DeviceID.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIPOrName_DeviceID.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtIPOrName_DeviceID.Location = New System.Drawing.Point(130, 182)
        Me.txtIPOrName_DeviceID.MaxLength = 100
        Me.txtIPOrName_DeviceID.Name = "txtIPOrName_DeviceID"
        Me.txtIPOrName_DeviceID.Size = New System.Drawing.Size(201, 26)
        Me.txtIPOrName_DeviceID.TabIndex = 37
        '
        'lbRemoteHost_IdDevice
        '
        Me.lbRemoteHost_IdDevice.AutoSize = True
        Me.lbRemoteHost_IdDevice.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbRemoteHost_IdDevice.Location = New System.Drawing.Point(24, 185)
        Me.lbRemoteHost_IdDevice.Name = "lbRemoteHost_IdDevice"
        Me.lbRemoteHost_IdDevice.Size = New System.Drawing.Size(104, 20)
        Me.lbRemoteHost_IdDevice.TabIndex = 36
        Me.lbRemoteHost_IdDevice.Text = "Remote host"
        '
        'txtReconnect
        '
        Me.txtReconnect.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReconnect.Location = New System.Drawing.Point(31, 294)
        Me.txtReconnect.MaxLength = 2
        Me.txtReconnect.Name = "txtReconnect"
        Me.txtReconnect.Size = New System.Drawing.Size(201, 22)
        Me.txtReconnect.TabIndex = 39
        Me.txtReconnect.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(24, 95)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(102, 20)
        Me.Label5.TabIndex = 41
        Me.Label5.Text = "Server Mode"
        '
        'cboTCPMode
        '
        Me.cboTCPMode.BackColor = System.Drawing.SystemColors.Window
        Me.cboTCPMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTCPMode.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTCPMode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cboTCPMode.FormattingEnabled = True
        Me.cboTCPMode.Items.AddRange(New Object() {"Client", "TCPComport", "VirtualCOM"})
        Me.cboTCPMode.Location = New System.Drawing.Point(130, 92)
        Me.cboTCPMode.Name = "cboTCPMode"
        Me.cboTCPMode.Size = New System.Drawing.Size(201, 28)
        Me.cboTCPMode.TabIndex = 40
        '
        'txtSocketUser
        '
        Me.txtSocketUser.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSocketUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtSocketUser.Location = New System.Drawing.Point(474, 92)
        Me.txtSocketUser.MaxLength = 20
        Me.txtSocketUser.Name = "txtSocketUser"
        Me.txtSocketUser.Size = New System.Drawing.Size(201, 26)
        Me.txtSocketUser.TabIndex = 43
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(337, 92)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(97, 20)
        Me.Label6.TabIndex = 42
        Me.Label6.Text = "User name"
        '
        'txtSocketPassword
        '
        Me.txtSocketPassword.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSocketPassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtSocketPassword.Location = New System.Drawing.Point(474, 136)
        Me.txtSocketPassword.MaxLength = 20
        Me.txtSocketPassword.Name = "txtSocketPassword"
        Me.txtSocketPassword.Size = New System.Drawing.Size(201, 26)
        Me.txtSocketPassword.TabIndex = 45
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(337, 139)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(131, 20)
        Me.Label7.TabIndex = 44
        Me.Label7.Text = "User password"
        '
        'txtPrivateKeyFile
        '
        Me.txtPrivateKeyFile.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPrivateKeyFile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPrivateKeyFile.Location = New System.Drawing.Point(474, 180)
        Me.txtPrivateKeyFile.MaxLength = 1000
        Me.txtPrivateKeyFile.Name = "txtPrivateKeyFile"
        Me.txtPrivateKeyFile.Size = New System.Drawing.Size(201, 26)
        Me.txtPrivateKeyFile.TabIndex = 47
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(337, 183)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(109, 20)
        Me.Label8.TabIndex = 46
        Me.Label8.Text = "Private key file"
        '
        'txtPublicKeyFile
        '
        Me.txtPublicKeyFile.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPublicKeyFile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPublicKeyFile.Location = New System.Drawing.Point(474, 223)
        Me.txtPublicKeyFile.MaxLength = 1000
        Me.txtPublicKeyFile.Name = "txtPublicKeyFile"
        Me.txtPublicKeyFile.Size = New System.Drawing.Size(201, 26)
        Me.txtPublicKeyFile.TabIndex = 49
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(337, 226)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(103, 20)
        Me.Label9.TabIndex = 48
        Me.Label9.Text = "Public key file"
        '
        'cmdSave
        '
        Me.cmdSave.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSave.Location = New System.Drawing.Point(258, 288)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(101, 32)
        Me.cmdSave.TabIndex = 50
        Me.cmdSave.Text = "Save"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.Location = New System.Drawing.Point(398, 288)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(107, 32)
        Me.cmdCancel.TabIndex = 51
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdFileBrowser1
        '
        Me.cmdFileBrowser1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFileBrowser1.Location = New System.Drawing.Point(681, 179)
        Me.cmdFileBrowser1.Name = "cmdFileBrowser1"
        Me.cmdFileBrowser1.Size = New System.Drawing.Size(50, 29)
        Me.cmdFileBrowser1.TabIndex = 52
        Me.cmdFileBrowser1.Text = "..."
        Me.cmdFileBrowser1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdFileBrowser1.UseVisualStyleBackColor = True
        '
        'cmdFileBrowser2
        '
        Me.cmdFileBrowser2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFileBrowser2.Location = New System.Drawing.Point(681, 220)
        Me.cmdFileBrowser2.Name = "cmdFileBrowser2"
        Me.cmdFileBrowser2.Size = New System.Drawing.Size(50, 29)
        Me.cmdFileBrowser2.TabIndex = 53
        Me.cmdFileBrowser2.Text = "..."
        Me.cmdFileBrowser2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdFileBrowser2.UseVisualStyleBackColor = True
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(159, 9)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(421, 24)
        Me.lblHeader.TabIndex = 54
        Me.lblHeader.Text = "COM port comunication parameters #"
        '
        'txtComPort
        '
        Me.txtComPort.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComPort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtComPort.Location = New System.Drawing.Point(130, 46)
        Me.txtComPort.MaxLength = 10
        Me.txtComPort.Name = "txtComPort"
        Me.txtComPort.Size = New System.Drawing.Size(201, 26)
        Me.txtComPort.TabIndex = 33
        '
        'tbDeviceSerial
        '
        Me.tbDeviceSerial.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbDeviceSerial.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tbDeviceSerial.Location = New System.Drawing.Point(130, 223)
        Me.tbDeviceSerial.MaxLength = 10
        Me.tbDeviceSerial.Name = "tbDeviceSerial"
        Me.tbDeviceSerial.Size = New System.Drawing.Size(201, 26)
        Me.tbDeviceSerial.TabIndex = 56
        '
        'lbDeviceSerial
        '
        Me.lbDeviceSerial.AutoSize = True
        Me.lbDeviceSerial.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDeviceSerial.Location = New System.Drawing.Point(24, 229)
        Me.lbDeviceSerial.Name = "lbDeviceSerial"
        Me.lbDeviceSerial.Size = New System.Drawing.Size(98, 20)
        Me.lbDeviceSerial.TabIndex = 55
        Me.lbDeviceSerial.Text = "Device serial"
        '
        'frmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(750, 332)
        Me.Controls.Add(Me.tbDeviceSerial)
        Me.Controls.Add(Me.lbDeviceSerial)
        Me.Controls.Add(Me.cboTCPMode)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.cmdFileBrowser2)
        Me.Controls.Add(Me.cmdFileBrowser1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.txtPublicKeyFile)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtPrivateKeyFile)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtSocketPassword)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtSocketUser)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtReconnect)
        Me.Controls.Add(Me.txtIPOrName_DeviceID)
        Me.Controls.Add(Me.lbRemoteHost_IdDevice)
        Me.Controls.Add(Me.txtTcpPort_DevicePort)
        Me.Controls.Add(Me.lbTCPPort_DevicePort)
        Me.Controls.Add(Me.txtComPort)
        Me.Controls.Add(Me.lbComPort_Serial)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.cboSecureSocket)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "VCOM connectivity tool by SYVIMEX"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cboSecureSocket As System.Windows.Forms.ComboBox
    Friend WithEvents lbComPort_Serial As System.Windows.Forms.Label
    Friend WithEvents txtTcpPort_DevicePort As System.Windows.Forms.TextBox
    Friend WithEvents lbTCPPort_DevicePort As System.Windows.Forms.Label
    Friend WithEvents txtIPOrName_DeviceID As System.Windows.Forms.TextBox
    Friend WithEvents lbRemoteHost_IdDevice As System.Windows.Forms.Label
    Friend WithEvents txtReconnect As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboTCPMode As System.Windows.Forms.ComboBox
    Friend WithEvents txtSocketUser As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSocketPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtPrivateKeyFile As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtPublicKeyFile As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdFileBrowser1 As System.Windows.Forms.Button
    Friend WithEvents cmdFileBrowser2 As System.Windows.Forms.Button
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents txtComPort As System.Windows.Forms.TextBox
    Friend WithEvents tbDeviceSerial As System.Windows.Forms.TextBox
    Friend WithEvents lbDeviceSerial As System.Windows.Forms.Label
End Class
