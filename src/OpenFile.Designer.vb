<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class OpenFile
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OpenFile))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.LBFsys = New System.Windows.Forms.ListBox()
        Me.ButtonGO = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.CurrentPath = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'LBFsys
        '
        Me.LBFsys.Location = New System.Drawing.Point(3, 32)
        Me.LBFsys.Name = "LBFsys"
        Me.LBFsys.Size = New System.Drawing.Size(232, 194)
        Me.LBFsys.TabIndex = 5
        '
        'ButtonGO
        '
        Me.ButtonGO.Location = New System.Drawing.Point(143, 238)
        Me.ButtonGO.Name = "ButtonGO"
        Me.ButtonGO.Size = New System.Drawing.Size(83, 20)
        Me.ButtonGO.TabIndex = 6
        Me.ButtonGO.Text = "Load"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(13, 238)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(72, 20)
        Me.ButtonCancel.TabIndex = 7
        Me.ButtonCancel.Text = "Cancel"
        '
        'CurrentPath
        '
        Me.CurrentPath.Location = New System.Drawing.Point(3, 3)
        Me.CurrentPath.Name = "CurrentPath"
        Me.CurrentPath.ReadOnly = True
        Me.CurrentPath.Size = New System.Drawing.Size(232, 23)
        Me.CurrentPath.TabIndex = 8
        '
        'OpenFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(238, 270)
        Me.Controls.Add(Me.CurrentPath)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonGO)
        Me.Controls.Add(Me.LBFsys)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OpenFile"
        Me.Text = "Open HEX File"
        Me.ResumeLayout(False)

    End Sub

    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents LBFsys As System.Windows.Forms.ListBox
    Friend WithEvents ButtonGO As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CurrentPath As System.Windows.Forms.TextBox

End Class
