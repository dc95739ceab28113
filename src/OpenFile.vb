' A file-picker dialog that lists the entries supplied by a FileSystem object and lets the user
' walk directories and choose a .HEX file. Reload refreshes the list from FSys and selects the
' first entry. Each selection change decides whether the action button opens a directory, returns
' a file through DialogResult.OK, or is disabled. ButtonGO_Click moves FSys up or down a level and
' reloads. Choosing a file closes the dialog through the button's DialogResult, and the caller
' then reads FullPathAndFileName and GetFileName.
Partial Public Class OpenFile

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _Language = "E"

    End Sub

    Private MLS As New MultiLanguageStrings
    ''' <summary>
    ''' Field initializers run in declaration order, so MLS already exists when it is passed to FSys
    ''' and both share one string table.
    ''' </summary>
    Private FSys As New FileSystem(MLS)
    Private SelectedIndex As Integer
    ''' <summary>
    ''' This list entry stands for the parent directory. ButtonGO_Click compares entries against it
    ''' exactly.
    ''' </summary>
    Private GoUpDir As String = "[\..]"
    Private _FullPathAndFileName As String
    Private _Language As Char
    Private _FileName As String = ""

    Public WriteOnly Property SetLanguage() As String
        Set(ByVal Value As String)
            ' CChar keeps only the first character, so "English" and "E" select the same language.
            _Language = CChar(Value)
            FSys.SetLanguage(_Language)
            Me.Text = MLS("FormOpenHex")
        End Set
    End Property

    Public WriteOnly Property SetPath() As String
        Set(ByVal Value As String)
            FSys.SetPath(Value)
        End Set
    End Property

    Public ReadOnly Property FullPathAndFileName() As String
        Get
            Return _FullPathAndFileName
        End Get
    End Property

    Public ReadOnly Property GetFileName() As String
        Get
            Return _FileName
        End Get
    End Property

    Public ReadOnly Property Files() As FileSystem
        Get
            Return FSys
        End Get
    End Property

    Private Sub LBFsys_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBFsys.SelectedIndexChanged
        If LBFsys.Items.Count > 0 And (LBFsys.SelectedIndex >= 0 And LBFsys.SelectedIndex < LBFsys.Items.Count) Then
            SelectedIndex = LBFsys.SelectedIndex
            Dim temp As String = LBFsys.Items(SelectedIndex).ToString

            'should be directory
            If temp.Substring(0, 1) = "[" Then
                ButtonGO.Text = MLS("ButtonOpenDir")
                ButtonGO.DialogResult = System.Windows.Forms.DialogResult.None
                ButtonGO.Enabled = True
            ElseIf temp.Substring(temp.Length - 4).ToUpper = ".HEX" Then
                ButtonGO.Text = MLS("ButtonLoadHex")
                ButtonGO.DialogResult = System.Windows.Forms.DialogResult.OK
                ButtonGO.Enabled = True

                _FullPathAndFileName = CStr(FSys.GetFullPath)

                ' This avoids a doubled separator. "C:\" plus "a.hex" gives "C:\a.hex", while
                ' "C:\dir" gives "C:\dir\a.hex".
                If _FullPathAndFileName(_FullPathAndFileName.Length - 1) = "\" Then
                    _FullPathAndFileName = _FullPathAndFileName & temp
                Else
                    _FullPathAndFileName = _FullPathAndFileName & "\" & temp
                End If
                _FileName = temp
            Else
                ' Any other entry disables the button. The last .HEX path and name stay stored.
                ButtonGO.Text = " - "
                ButtonGO.Enabled = False
            End If


        End If
    End Sub

    Public Sub Reload()
        FSys.ReadFilesAndDirectories()

        ' Empties the list, then copies FSys.Items in order, using the list's own count as the
        ' next index to read.
        While LBFsys.Items.Count > 0
            LBFsys.Items.RemoveAt(0)
        End While

        While LBFsys.Items.Count < FSys.Items.Count
            LBFsys.Items.Add(FSys.Items(LBFsys.Items.Count))
        End While

        ' Selecting the first entry raises SelectedIndexChanged, which sets the button text and
        ' state for that entry.
        LBFsys.SelectedIndex = 0
        CurrentPath.Text = CStr(FSys.GetFullPath)
        ' Paths over 40 characters keep their last 37 behind "...", so the label shows at most 40
        ' characters. For example, a 50-character path loses its first 13.
        If CurrentPath.Text.Length > 40 Then
            CurrentPath.Text = "..." & CurrentPath.Text.Substring(CurrentPath.Text.Length - 37)
        End If
    End Sub

    Private Sub OpenFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub OpenFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
    End Sub

    ''' <summary>
    ''' Only directory entries are handled here. For a file entry, the button's DialogResult closes
    ''' the dialog.
    ''' </summary>
    Private Sub ButtonGO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGO.Click

        Dim temp As String
        temp = Me.LBFsys.Items(Me.LBFsys.SelectedIndex).ToString

        'should be directory
        If temp.Substring(0, 1) = "[" Then
            If temp = GoUpDir Then
                FSys.PathUp()

            Else
                ' Strips the surrounding brackets, so "[src]" passes "src".
                FSys.PathDown(temp.Substring(1, temp.Length - 2))
            End If
            Me.Reload()
        End If
    End Sub

End Class
