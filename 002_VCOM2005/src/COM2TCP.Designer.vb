<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class COM2TCP
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(COM2TCP))
        Me.txtComPort = New System.Windows.Forms.TextBox()
        Me.txtStatus = New System.Windows.Forms.TextBox()
        Me.txtIp = New System.Windows.Forms.TextBox()
        Me.txtTCPPort = New System.Windows.Forms.TextBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.PicPort = New System.Windows.Forms.PictureBox()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.srl = New System.IO.Ports.SerialPort(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.txtRecieveTCP = New System.Windows.Forms.TextBox()
        Me.txtRecieveCOM = New System.Windows.Forms.TextBox()
        Me.btLuu = New System.Windows.Forms.Button()
        Me.txtSecureSocket = New System.Windows.Forms.TextBox()
        Me.txtServerMode = New System.Windows.Forms.TextBox()
        CType(Me.PicPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtComPort
        '
        Me.txtComPort.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComPort.Location = New System.Drawing.Point(47, 8)
        Me.txtComPort.Name = "txtComPort"
        Me.txtComPort.ReadOnly = True
        Me.txtComPort.Size = New System.Drawing.Size(59, 22)
        Me.txtComPort.TabIndex = 1
        Me.txtComPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtStatus
        '
        Me.txtStatus.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStatus.Location = New System.Drawing.Point(297, 8)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.Size = New System.Drawing.Size(96, 22)
        Me.txtStatus.TabIndex = 3
        Me.txtStatus.Text = "-"
        Me.txtStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtIp
        '
        Me.txtIp.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtIp.Location = New System.Drawing.Point(114, 8)
        Me.txtIp.Name = "txtIp"
        Me.txtIp.ReadOnly = True
        Me.txtIp.Size = New System.Drawing.Size(115, 22)
        Me.txtIp.TabIndex = 11
        Me.txtIp.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTCPPort
        '
        Me.txtTCPPort.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTCPPort.Location = New System.Drawing.Point(230, 8)
        Me.txtTCPPort.MaxLength = 5
        Me.txtTCPPort.Name = "txtTCPPort"
        Me.txtTCPPort.ReadOnly = True
        Me.txtTCPPort.Size = New System.Drawing.Size(59, 22)
        Me.txtTCPPort.TabIndex = 13
        Me.txtTCPPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ToolTip
        '
        Me.ToolTip.ToolTipTitle = "Cấu hình"
        '
        'PicPort
        '
        Me.PicPort.Image = CType(resources.GetObject("PicPort.Image"), System.Drawing.Image)
        Me.PicPort.Location = New System.Drawing.Point(1, 0)
        Me.PicPort.Name = "PicPort"
        Me.PicPort.Size = New System.Drawing.Size(38, 35)
        Me.PicPort.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicPort.TabIndex = 19
        Me.PicPort.TabStop = False
        Me.ToolTip.SetToolTip(Me.PicPort, "Nhấn đúp để kết nối cổng COM")
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "")
        Me.ImageList.Images.SetKeyName(1, "")
        Me.ImageList.Images.SetKeyName(2, "")
        Me.ImageList.Images.SetKeyName(3, "")
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'txtRecieveTCP
        '
        Me.txtRecieveTCP.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtRecieveTCP.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRecieveTCP.Location = New System.Drawing.Point(399, 8)
        Me.txtRecieveTCP.Name = "txtRecieveTCP"
        Me.txtRecieveTCP.ReadOnly = True
        Me.txtRecieveTCP.Size = New System.Drawing.Size(87, 22)
        Me.txtRecieveTCP.TabIndex = 9
        Me.txtRecieveTCP.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtRecieveCOM
        '
        Me.txtRecieveCOM.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRecieveCOM.Location = New System.Drawing.Point(487, 8)
        Me.txtRecieveCOM.Name = "txtRecieveCOM"
        Me.txtRecieveCOM.ReadOnly = True
        Me.txtRecieveCOM.Size = New System.Drawing.Size(87, 22)
        Me.txtRecieveCOM.TabIndex = 7
        Me.txtRecieveCOM.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btLuu
        '
        Me.btLuu.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btLuu.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btLuu.ForeColor = System.Drawing.Color.White
        Me.btLuu.Location = New System.Drawing.Point(768, 0)
        Me.btLuu.Name = "btLuu"
        Me.btLuu.Size = New System.Drawing.Size(70, 35)
        Me.btLuu.TabIndex = 23
        Me.btLuu.Text = "Luu"
        Me.btLuu.UseVisualStyleBackColor = False
        '
        'txtSecureSocket
        '
        Me.txtSecureSocket.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSecureSocket.Location = New System.Drawing.Point(658, 7)
        Me.txtSecureSocket.Name = "txtSecureSocket"
        Me.txtSecureSocket.ReadOnly = True
        Me.txtSecureSocket.Size = New System.Drawing.Size(109, 22)
        Me.txtSecureSocket.TabIndex = 30
        Me.txtSecureSocket.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtServerMode
        '
        Me.txtServerMode.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServerMode.Location = New System.Drawing.Point(581, 8)
        Me.txtServerMode.Name = "txtServerMode"
        Me.txtServerMode.ReadOnly = True
        Me.txtServerMode.Size = New System.Drawing.Size(72, 22)
        Me.txtServerMode.TabIndex = 31
        Me.txtServerMode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'COM2TCP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Controls.Add(Me.txtServerMode)
        Me.Controls.Add(Me.txtSecureSocket)
        Me.Controls.Add(Me.btLuu)
        Me.Controls.Add(Me.txtComPort)
        Me.Controls.Add(Me.PicPort)
        Me.Controls.Add(Me.txtIp)
        Me.Controls.Add(Me.txtRecieveTCP)
        Me.Controls.Add(Me.txtTCPPort)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.txtRecieveCOM)
        Me.MaximumSize = New System.Drawing.Size(900, 35)
        Me.Name = "COM2TCP"
        Me.Size = New System.Drawing.Size(840, 35)
        CType(Me.PicPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtComPort As System.Windows.Forms.TextBox
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
    Friend WithEvents txtIp As System.Windows.Forms.TextBox
    Friend WithEvents txtTCPPort As System.Windows.Forms.TextBox
    Friend WithEvents PicPort As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents srl As System.IO.Ports.SerialPort
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents txtRecieveTCP As System.Windows.Forms.TextBox
    Friend WithEvents txtRecieveCOM As System.Windows.Forms.TextBox
    Friend WithEvents btLuu As System.Windows.Forms.Button
    Friend WithEvents txtSecureSocket As System.Windows.Forms.TextBox
    Friend WithEvents txtServerMode As System.Windows.Forms.TextBox

End Class
