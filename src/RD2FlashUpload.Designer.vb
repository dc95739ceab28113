<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RD2FlashUpload
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RD2FlashUpload))
        Me.SerialPort = New System.IO.Ports.SerialPort(Me.components)
        Me.ButtonOpen = New System.Windows.Forms.Button
        Me.ButtonSEND = New System.Windows.Forms.Button
        Me.RBCom1 = New System.Windows.Forms.RadioButton
        Me.PanelComPorts = New System.Windows.Forms.Panel
        Me.LabelComPort = New System.Windows.Forms.Label
        Me.RBCom4 = New System.Windows.Forms.RadioButton
        Me.RBCom3 = New System.Windows.Forms.RadioButton
        Me.RBCom2 = New System.Windows.Forms.RadioButton
        Me.ButtonLoadHEX = New System.Windows.Forms.Button
        Me.HexLines = New System.Windows.Forms.ListBox
        Me.Status = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.CommandLines = New System.Windows.Forms.ListBox
        Me.HEXFileName = New System.Windows.Forms.TextBox
        Me.LabelHexBuffer = New System.Windows.Forms.Label
        Me.DelayTimer = New System.Windows.Forms.Timer
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.RBHWOther = New System.Windows.Forms.RadioButton
        Me.RBHWRMV3 = New System.Windows.Forms.RadioButton
        Me.LabelHW = New System.Windows.Forms.Label
        Me.LabelRD2 = New System.Windows.Forms.Label
        Me.CBLock = New System.Windows.Forms.CheckBox
        Me.CBClear = New System.Windows.Forms.CheckBox
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.PanelComPorts.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SerialPort
        '
        Me.SerialPort.BaudRate = 115200
        '
        'ButtonOpen
        '
        Me.ButtonOpen.Location = New System.Drawing.Point(144, 22)
        Me.ButtonOpen.Name = "ButtonOpen"
        Me.ButtonOpen.Size = New System.Drawing.Size(91, 20)
        Me.ButtonOpen.TabIndex = 1
        Me.ButtonOpen.Text = "Open"
        '
        'ButtonSEND
        '
        Me.ButtonSEND.Enabled = False
        Me.ButtonSEND.Location = New System.Drawing.Point(137, 220)
        Me.ButtonSEND.Name = "ButtonSEND"
        Me.ButtonSEND.Size = New System.Drawing.Size(98, 46)
        Me.ButtonSEND.TabIndex = 3
        Me.ButtonSEND.Text = "SEND"
        '
        'RBCom1
        '
        Me.RBCom1.Checked = True
        Me.RBCom1.Location = New System.Drawing.Point(3, 22)
        Me.RBCom1.Name = "RBCom1"
        Me.RBCom1.Size = New System.Drawing.Size(61, 20)
        Me.RBCom1.TabIndex = 5
        Me.RBCom1.Text = "1"
        '
        'PanelComPorts
        '
        Me.PanelComPorts.Controls.Add(Me.LabelComPort)
        Me.PanelComPorts.Controls.Add(Me.RBCom4)
        Me.PanelComPorts.Controls.Add(Me.RBCom3)
        Me.PanelComPorts.Controls.Add(Me.RBCom2)
        Me.PanelComPorts.Controls.Add(Me.RBCom1)
        Me.PanelComPorts.Controls.Add(Me.ButtonOpen)
        Me.PanelComPorts.Location = New System.Drawing.Point(0, 84)
        Me.PanelComPorts.Name = "PanelComPorts"
        Me.PanelComPorts.Size = New System.Drawing.Size(238, 45)
        '
        'LabelComPort
        '
        Me.LabelComPort.Location = New System.Drawing.Point(3, 3)
        Me.LabelComPort.Name = "LabelComPort"
        Me.LabelComPort.Size = New System.Drawing.Size(61, 16)
        Me.LabelComPort.Text = "ComPort"
        '
        'RBCom4
        '
        Me.RBCom4.Location = New System.Drawing.Point(106, 22)
        Me.RBCom4.Name = "RBCom4"
        Me.RBCom4.Size = New System.Drawing.Size(32, 20)
        Me.RBCom4.TabIndex = 8
        Me.RBCom4.TabStop = False
        Me.RBCom4.Text = "4"
        '
        'RBCom3
        '
        Me.RBCom3.Location = New System.Drawing.Point(70, 22)
        Me.RBCom3.Name = "RBCom3"
        Me.RBCom3.Size = New System.Drawing.Size(61, 20)
        Me.RBCom3.TabIndex = 7
        Me.RBCom3.TabStop = False
        Me.RBCom3.Text = "3"
        '
        'RBCom2
        '
        Me.RBCom2.Location = New System.Drawing.Point(39, 22)
        Me.RBCom2.Name = "RBCom2"
        Me.RBCom2.Size = New System.Drawing.Size(61, 20)
        Me.RBCom2.TabIndex = 6
        Me.RBCom2.TabStop = False
        Me.RBCom2.Text = "2"
        '
        'ButtonLoadHEX
        '
        Me.ButtonLoadHEX.Enabled = False
        Me.ButtonLoadHEX.Location = New System.Drawing.Point(144, 3)
        Me.ButtonLoadHEX.Name = "ButtonLoadHEX"
        Me.ButtonLoadHEX.Size = New System.Drawing.Size(91, 20)
        Me.ButtonLoadHEX.TabIndex = 7
        Me.ButtonLoadHEX.Text = "LoadHEX"
        '
        'HexLines
        '
        Me.HexLines.Enabled = False
        Me.HexLines.Location = New System.Drawing.Point(109, 3)
        Me.HexLines.Name = "HexLines"
        Me.HexLines.Size = New System.Drawing.Size(14, 18)
        Me.HexLines.TabIndex = 8
        Me.HexLines.Visible = False
        '
        'Status
        '
        Me.Status.Location = New System.Drawing.Point(3, 191)
        Me.Status.Name = "Status"
        Me.Status.ReadOnly = True
        Me.Status.Size = New System.Drawing.Size(232, 23)
        Me.Status.TabIndex = 9
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CommandLines)
        Me.Panel1.Controls.Add(Me.HEXFileName)
        Me.Panel1.Controls.Add(Me.LabelHexBuffer)
        Me.Panel1.Controls.Add(Me.ButtonLoadHEX)
        Me.Panel1.Controls.Add(Me.HexLines)
        Me.Panel1.Location = New System.Drawing.Point(0, 132)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(238, 53)
        '
        'CommandLines
        '
        Me.CommandLines.Location = New System.Drawing.Point(70, 3)
        Me.CommandLines.Name = "CommandLines"
        Me.CommandLines.Size = New System.Drawing.Size(16, 18)
        Me.CommandLines.TabIndex = 11
        Me.CommandLines.Visible = False
        '
        'HEXFileName
        '
        Me.HEXFileName.Location = New System.Drawing.Point(3, 27)
        Me.HEXFileName.Name = "HEXFileName"
        Me.HEXFileName.ReadOnly = True
        Me.HEXFileName.Size = New System.Drawing.Size(232, 23)
        Me.HEXFileName.TabIndex = 9
        '
        'LabelHexBuffer
        '
        Me.LabelHexBuffer.Location = New System.Drawing.Point(3, 5)
        Me.LabelHexBuffer.Name = "LabelHexBuffer"
        Me.LabelHexBuffer.Size = New System.Drawing.Size(100, 16)
        Me.LabelHexBuffer.Text = "HEX data buffer"
        '
        'DelayTimer
        '
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.RBHWOther)
        Me.Panel2.Controls.Add(Me.RBHWRMV3)
        Me.Panel2.Controls.Add(Me.LabelHW)
        Me.Panel2.Location = New System.Drawing.Point(0, 31)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(238, 50)
        '
        'RBHWOther
        '
        Me.RBHWOther.Location = New System.Drawing.Point(106, 27)
        Me.RBHWOther.Name = "RBHWOther"
        Me.RBHWOther.Size = New System.Drawing.Size(100, 20)
        Me.RBHWOther.TabIndex = 2
        Me.RBHWOther.TabStop = False
        Me.RBHWOther.Text = "Other"
        '
        'RBHWRMV3
        '
        Me.RBHWRMV3.Checked = True
        Me.RBHWRMV3.Location = New System.Drawing.Point(3, 27)
        Me.RBHWRMV3.Name = "RBHWRMV3"
        Me.RBHWRMV3.Size = New System.Drawing.Size(100, 20)
        Me.RBHWRMV3.TabIndex = 1
        Me.RBHWRMV3.Text = "RMV3"
        '
        'LabelHW
        '
        Me.LabelHW.Location = New System.Drawing.Point(3, 8)
        Me.LabelHW.Name = "LabelHW"
        Me.LabelHW.Size = New System.Drawing.Size(128, 16)
        Me.LabelHW.Text = "Module HW version"
        '
        'LabelRD2
        '
        Me.LabelRD2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.LabelRD2.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.LabelRD2.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.LabelRD2.Location = New System.Drawing.Point(3, 8)
        Me.LabelRD2.Name = "LabelRD2"
        Me.LabelRD2.Size = New System.Drawing.Size(232, 20)
        Me.LabelRD2.Text = "RD2Flash software upload  "
        Me.LabelRD2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CBLock
        '
        Me.CBLock.Checked = True
        Me.CBLock.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBLock.Location = New System.Drawing.Point(3, 246)
        Me.CBLock.Name = "CBLock"
        Me.CBLock.Size = New System.Drawing.Size(117, 20)
        Me.CBLock.TabIndex = 11
        Me.CBLock.Text = "LOCK FLASH"
        '
        'CBClear
        '
        Me.CBClear.Checked = True
        Me.CBClear.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBClear.Location = New System.Drawing.Point(3, 220)
        Me.CBClear.Name = "CBClear"
        Me.CBClear.Size = New System.Drawing.Size(128, 20)
        Me.CBClear.TabIndex = 12
        Me.CBClear.Text = "CLEAR FLASH"
        '
        'TreeView1
        '
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(200, 200)
        Me.TreeView1.TabIndex = 0
        '
        'RD2FlashUpload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(238, 270)
        Me.Controls.Add(Me.CBClear)
        Me.Controls.Add(Me.CBLock)
        Me.Controls.Add(Me.LabelRD2)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.PanelComPorts)
        Me.Controls.Add(Me.ButtonSEND)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RD2FlashUpload"
        Me.Text = "RD2Flash V1.0 2007"
        Me.PanelComPorts.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SerialPort As System.IO.Ports.SerialPort
    Friend WithEvents ButtonOpen As System.Windows.Forms.Button
    Friend WithEvents ButtonSEND As System.Windows.Forms.Button
    Friend WithEvents RBCom1 As System.Windows.Forms.RadioButton
    Friend WithEvents PanelComPorts As System.Windows.Forms.Panel
    Friend WithEvents RBCom4 As System.Windows.Forms.RadioButton
    Friend WithEvents RBCom3 As System.Windows.Forms.RadioButton
    Friend WithEvents RBCom2 As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonLoadHEX As System.Windows.Forms.Button
    Friend WithEvents HexLines As System.Windows.Forms.ListBox
    Friend WithEvents Status As System.Windows.Forms.TextBox
    Friend WithEvents LabelComPort As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents HEXFileName As System.Windows.Forms.TextBox
    Friend WithEvents LabelHexBuffer As System.Windows.Forms.Label
    Friend WithEvents DelayTimer As System.Windows.Forms.Timer
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents RBHWOther As System.Windows.Forms.RadioButton
    Friend WithEvents RBHWRMV3 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelHW As System.Windows.Forms.Label
    Friend WithEvents LabelRD2 As System.Windows.Forms.Label
    Friend WithEvents CBLock As System.Windows.Forms.CheckBox
    Friend WithEvents CBClear As System.Windows.Forms.CheckBox
    Friend WithEvents CommandLines As System.Windows.Forms.ListBox
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView

End Class
