<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LanguageForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ButtonContinue As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelDalsadex As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RBEnglish As System.Windows.Forms.RadioButton
    Friend WithEvents RBSlovak As System.Windows.Forms.RadioButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LanguageForm))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.ButtonContinue = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelDalsadex = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RBEnglish = New System.Windows.Forms.RadioButton()
        Me.RBSlovak = New System.Windows.Forms.RadioButton()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonContinue
        '
        Me.ButtonContinue.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonContinue.Location = New System.Drawing.Point(3, 230)
        Me.ButtonContinue.Name = "ButtonContinue"
        Me.ButtonContinue.Size = New System.Drawing.Size(232, 19)
        Me.ButtonContinue.TabIndex = 0
        Me.ButtonContinue.Text = "CONTINUE"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(232, 207)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'LabelDalsadex
        '
        Me.LabelDalsadex.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular)
        Me.LabelDalsadex.Location = New System.Drawing.Point(0, 252)
        Me.LabelDalsadex.Name = "LabelDalsadex"
        Me.LabelDalsadex.Size = New System.Drawing.Size(237, 12)
        Me.LabelDalsadex.Text = "Developed by Northwind Labs (www.northwind.example)"
        Me.LabelDalsadex.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RBEnglish)
        Me.Panel1.Controls.Add(Me.RBSlovak)
        Me.Panel1.Location = New System.Drawing.Point(4, 206)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(230, 18)
        '
        'RBEnglish
        '
        Me.RBEnglish.Location = New System.Drawing.Point(133, 3)
        Me.RBEnglish.Name = "RBEnglish"
        Me.RBEnglish.Size = New System.Drawing.Size(100, 15)
        Me.RBEnglish.TabIndex = 1
        Me.RBEnglish.TabStop = False
        Me.RBEnglish.Text = "English"
        '
        'RBSlovak
        '
        Me.RBSlovak.Checked = True
        Me.RBSlovak.Location = New System.Drawing.Point(27, 3)
        Me.RBSlovak.Name = "RBSlovak"
        Me.RBSlovak.Size = New System.Drawing.Size(100, 15)
        Me.RBSlovak.TabIndex = 0
        Me.RBSlovak.Text = "Slovensky"
        '
        'LanguageForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(238, 264)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LabelDalsadex)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ButtonContinue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "LanguageForm"
        Me.Text = "ad"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
