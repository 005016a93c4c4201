<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.PortTreeView = New System.Windows.Forms.TreeView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdSystray = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmdAddport = New System.Windows.Forms.Button()
        Me.cmdDeletePort = New System.Windows.Forms.Button()
        Me.cboComport = New System.Windows.Forms.ComboBox()
        Me.lbComPort = New System.Windows.Forms.Label()
        Me.txtPortTCP = New System.Windows.Forms.TextBox()
        Me.cmdDeleteBridge = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Pannel = New System.Windows.Forms.FlowLayoutPanel()
        Me.lbShowInfo = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'PortTreeView
        '
        Me.PortTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.PortTreeView.Location = New System.Drawing.Point(1, 67)
        Me.PortTreeView.Name = "PortTreeView"
        Me.PortTreeView.Size = New System.Drawing.Size(187, 408)
        Me.PortTreeView.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(-2, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Browse port"
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAdd.Image = CType(resources.GetObject("cmdAdd.Image"), System.Drawing.Image)
        Me.cmdAdd.Location = New System.Drawing.Point(945, 485)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(100, 40)
        Me.cmdAdd.TabIndex = 5
        Me.cmdAdd.Text = "Add"
        Me.cmdAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdSystray
        '
        Me.cmdSystray.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSystray.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSystray.Image = CType(resources.GetObject("cmdSystray.Image"), System.Drawing.Image)
        Me.cmdSystray.Location = New System.Drawing.Point(711, 485)
        Me.cmdSystray.Name = "cmdSystray"
        Me.cmdSystray.Size = New System.Drawing.Size(100, 40)
        Me.cmdSystray.TabIndex = 6
        Me.cmdSystray.Text = "Refresh"
        Me.cmdSystray.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdSystray.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(244, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = " TCP Port"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(338, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 32)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Firstline" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Hex (0x)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(421, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 32)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Lastline" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Hex (0x)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(522, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 16)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Reconnect"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Double click s"
        Me.NotifyIcon1.Visible = True
        '
        'cmdAddport
        '
        Me.cmdAddport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAddport.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddport.Image = CType(resources.GetObject("cmdAddport.Image"), System.Drawing.Image)
        Me.cmdAddport.Location = New System.Drawing.Point(107, 485)
        Me.cmdAddport.Name = "cmdAddport"
        Me.cmdAddport.Size = New System.Drawing.Size(100, 40)
        Me.cmdAddport.TabIndex = 18
        Me.cmdAddport.Text = "Add Port"
        Me.cmdAddport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdAddport.UseVisualStyleBackColor = True
        '
        'cmdDeletePort
        '
        Me.cmdDeletePort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDeletePort.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeletePort.Image = CType(resources.GetObject("cmdDeletePort.Image"), System.Drawing.Image)
        Me.cmdDeletePort.Location = New System.Drawing.Point(2, 485)
        Me.cmdDeletePort.Name = "cmdDeletePort"
        Me.cmdDeletePort.Size = New System.Drawing.Size(100, 40)
        Me.cmdDeletePort.TabIndex = 19
        Me.cmdDeletePort.Text = "Delete Port"
        Me.cmdDeletePort.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdDeletePort.UseVisualStyleBackColor = True
        '
        'cboComport
        '
        Me.cboComport.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboComport.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboComport.FormattingEnabled = True
        Me.cboComport.Location = New System.Drawing.Point(216, 497)
        Me.cboComport.Name = "cboComport"
        Me.cboComport.Size = New System.Drawing.Size(128, 28)
        Me.cboComport.TabIndex = 20
        '
        'lbComPort
        '
        Me.lbComPort.AutoSize = True
        Me.lbComPort.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbComPort.ForeColor = System.Drawing.Color.Blue
        Me.lbComPort.Location = New System.Drawing.Point(213, 476)
        Me.lbComPort.Name = "lbComPort"
        Me.lbComPort.Size = New System.Drawing.Size(131, 20)
        Me.lbComPort.TabIndex = 21
        Me.lbComPort.Text = "Available COM"
        '
        'txtPortTCP
        '
        Me.txtPortTCP.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPortTCP.Location = New System.Drawing.Point(383, 499)
        Me.txtPortTCP.Name = "txtPortTCP"
        Me.txtPortTCP.ReadOnly = True
        Me.txtPortTCP.Size = New System.Drawing.Size(67, 26)
        Me.txtPortTCP.TabIndex = 22
        '
        'cmdDeleteBridge
        '
        Me.cmdDeleteBridge.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDeleteBridge.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteBridge.Image = CType(resources.GetObject("cmdDeleteBridge.Image"), System.Drawing.Image)
        Me.cmdDeleteBridge.Location = New System.Drawing.Point(828, 485)
        Me.cmdDeleteBridge.Name = "cmdDeleteBridge"
        Me.cmdDeleteBridge.Size = New System.Drawing.Size(100, 40)
        Me.cmdDeleteBridge.TabIndex = 23
        Me.cmdDeleteBridge.Text = "Delete"
        Me.cmdDeleteBridge.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdDeleteBridge.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Lucida Sans Unicode", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(153, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(746, 25)
        Me.Label11.TabIndex = 24
        Me.Label11.Text = "VCOMConfig 2019. Kết nối cổng không đồng bộ thế giới. Be convergent!"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(779, 40)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(42, 16)
        Me.Label12.TabIndex = 25
        Me.Label12.Text = "Mode"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Pannel
        '
        Me.Pannel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Pannel.AutoScroll = True
        Me.Pannel.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Pannel.Location = New System.Drawing.Point(194, 67)
        Me.Pannel.Name = "Pannel"
        Me.Pannel.Size = New System.Drawing.Size(850, 408)
        Me.Pannel.TabIndex = 16
        '
        'lbShowInfo
        '
        Me.lbShowInfo.AutoSize = True
        Me.lbShowInfo.BackColor = System.Drawing.Color.White
        Me.lbShowInfo.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbShowInfo.ForeColor = System.Drawing.Color.Black
        Me.lbShowInfo.Location = New System.Drawing.Point(9, 95)
        Me.lbShowInfo.Name = "lbShowInfo"
        Me.lbShowInfo.Size = New System.Drawing.Size(165, 80)
        Me.lbShowInfo.TabIndex = 26
        Me.lbShowInfo.Text = "You are not in administrator role. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Cannot change configurati" &
    "on." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Monitor only!"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(681, 32)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(69, 32)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Receive" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Newline"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(603, 32)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 32)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Send" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Newline"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(848, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(93, 16)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Connection"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1048, 531)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lbShowInfo)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.cmdDeleteBridge)
        Me.Controls.Add(Me.txtPortTCP)
        Me.Controls.Add(Me.cboComport)
        Me.Controls.Add(Me.cmdDeletePort)
        Me.Controls.Add(Me.cmdAddport)
        Me.Controls.Add(Me.Pannel)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdSystray)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PortTreeView)
        Me.Controls.Add(Me.lbComPort)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VCOM2005 (rensavex,inc.)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PortTreeView As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdSystray As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents cmdAddport As System.Windows.Forms.Button
    Friend WithEvents cmdDeletePort As System.Windows.Forms.Button
    Friend WithEvents cboComport As System.Windows.Forms.ComboBox
    Friend WithEvents lbComPort As System.Windows.Forms.Label
    Friend WithEvents txtPortTCP As System.Windows.Forms.TextBox
    Friend WithEvents cmdDeleteBridge As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Pannel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lbShowInfo As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label

End Class
