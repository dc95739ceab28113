''' <summary>
''' Keeps a current directory as a path without its drive root, moves it down into a named child or
''' up one level, and fills Items with a listing of that directory. SetPath stores the path and also
''' changes the process's current directory, so the later GetDirectories and GetFiles calls on that
''' path read from it. "\.." stands for the drive root: the constructor starts there, PathUp returns
''' to it, and GetFullPath turns it into the bare root. ReadFilesAndDirectories rebuilds Items from
''' scratch, with bracketed directory names first and then files matching FileExt, capped near Limit
''' by a localized marker row.
''' </summary>
Public Class FileSystem
    Private _items As New ArrayList
    Private _Fileext As String
    Private _DirUp As String = "\.."
    Private _Filepath As String = ""
    Private _RootPath As String
    Private _Limit As Integer = 100
    Private _LimitRow As String
    Private MLS As MultiLanguageStrings
    Private _Language As Char

    Public Sub New(ByVal _MLS As MultiLanguageStrings)
        MLS = _MLS
        SetLanguage("E"c)
        ' _LimitRow is set only here, after the language is forced to "E", so a later SetLanguage
        ' call does not change the marker text already stored.
        _LimitRow = MLS("FSLimitExceeded")
        ' "\.." is the parent of the current drive's root, which is that root itself, so the
        ' stored path starts as "\.." and the root is then taken from it.
        SetPath(_DirUp)
        _RootPath = System.IO.Directory.GetDirectoryRoot(GetPath)
    End Sub

    Public Function GetPath()
        ' Drops one trailing slash, so "\Data\" becomes "\Data" while a lone "\" is kept; the
        ' stored field itself is changed, not just the returned value.
        If _Filepath.Length > 1 Then
            If _Filepath.Chars(_Filepath.Length - 1) = "\" Then
                _Filepath = _Filepath.Substring(0, _Filepath.Length - 1)
            End If
        End If
        Return _Filepath
    End Function

    Public Sub SetPath(ByVal p As String)
        _RootPath = System.IO.Directory.GetDirectoryRoot(p)
        ' Left takes a path shorter than its root, such as "\a" under "C:\", as it is. Example:
        ' "C:\Data\x" with root "C:\" stores "\Data\x".
        If _RootPath = Left(p, _RootPath.Length) Then
            _Filepath = p.Substring(_RootPath.Length - 1)
            ' The stored path carries no drive, so setting the process-wide current directory
            ' resolves it against the current drive.
            System.IO.Directory.SetCurrentDirectory(_Filepath)
        Else
            _Filepath = p
            System.IO.Directory.SetCurrentDirectory(_Filepath)
        End If
    End Sub

    Public Sub SetLanguage(ByVal l As Char)
        _Language = l
        MLS.SetLanguage = _Language
    End Sub

    Public Function GetRootPath()
        Return _RootPath
    End Function

    ''' <summary>
    ''' Replaces only the root that GetFullPath prefixes; the stored path and current directory stay
    ''' as they are, and the next SetPath overwrites this value.
    ''' </summary>
    Public Sub SetRoothPath(ByVal p As String)
        _RootPath = p
    End Sub

    Public Function GetFullPath()
        ' Example: stored "\Data\x" gives "Data\x", and with root "C:\" the result is "C:\Data\x";
        ' stored "\.." gives "", so the result is just the root.
        Dim s As String = GetPurePath(GetPath())
        s = _RootPath + s
        Return s
    End Function

    Public Property Limit() As Integer
        Get
            Return _Limit
        End Get
        Set(ByVal Value As Integer)
            _Limit = Value
        End Set
    End Property

    Public Property FileExt() As String
        Get
            Return _Fileext
        End Get
        Set(ByVal Value As String)
            _Fileext = Value
        End Set
    End Property

    Public ReadOnly Property Items() As ArrayList
        Get
            Return _items
        End Get
    End Property

    ''' <summary>
    ''' Returns the index of the first "\" or "/", or the string's length when there is none,
    ''' because the For counter ends one past the last index; an empty string gives 0.
    ''' </summary>
    Private Function IsSlash(ByVal s As String)
        Dim i As Int32 = 0
        For i = 0 To s.Length - 1
            If s.Chars(i) = "\" Or s.Chars(i) = "/" Then Exit For
        Next i
        Return i
    End Function

    ''' <summary>
    ''' Strips a leading "\.." and then one leading slash; since IsSlash also gives 0 for "", both
    ''' that case and a lone slash return "".
    ''' </summary>
    Public Function GetPurePath(ByVal s As String)
        If s.Length > 2 Then
            If s.Substring(0, 3) = _DirUp Then
                s = s.Substring(3)
            End If
        End If
        Dim ind As Integer = IsSlash(s)
        If ind = 0 Then
            If s.Length > 1 Then
                s = s.Substring(1)
            Else
                s = ""
            End If
        End If
        Return s
    End Function

    Public Function GetPureFileName(ByVal s As String)
        If s.Substring(0, 3) = _DirUp Then
            s = s.Substring(3)
        End If
        Dim ind As Integer = IsSlash(s)
        ' Cuts through each slash in turn until none is left, keeping the last segment:
        ' "C:\Data\a.txt" becomes "Data\a.txt", then "a.txt".
        While ind < s.Length
            s = s.Remove(0, ind + 1)
            ind = IsSlash(s)
        End While
        Return s
    End Function

    Private Function ReadAndAddDirectories()
        ' j is the count Items should reach once every subdirectory is added; the directory list
        ' is fetched again for each entry below.
        Dim j As Integer = Items.Count + System.IO.Directory.GetDirectories(GetPath).Length
        ' When Items is already at Limit nothing is added, not even the up entry.
        If Items.Count >= Limit Then Return Items.Count - 1
        Dim i As Integer = 0
        While Items.Count < j
            Dim s As String = System.IO.Directory.GetDirectories(GetPath)(i)
            s = GetPureFileName(s)
            Items.Add("[" + s + "]")
            i += 1
            ' The test is strictly greater, so with Limit 100 a 101st name is still added before
            ' the marker row.
            If Items.Count > Limit Then
                Items.Add(_LimitRow) 'MLS for much files
                Exit While
            End If
        End While
        ' The up entry is inserted after the loop, at the top, so it is not counted against the
        ' limit.
        Items.Insert(0, "[" + _DirUp + "]")
        Return Items.Count - 1
    End Function

    Private Function ReadAndAddFiles()
        Dim j As Integer = System.IO.Directory.GetFiles(GetPath).Length
        If Items.Count >= Limit Then Return Items.Count - 1
        Dim i As Integer = 0
        While i < j
            Dim s As String = System.IO.Directory.GetFiles(GetPath)(i)
            s = GetPureFileName(s)
            ' An empty FileExt keeps every file; otherwise the name must end with it, ignoring
            ' case, and be longer than it, so with ".txt" the name "a.TXT" is kept but a file
            ' named ".txt" is not.
            If FileExt.Length > 0 Then
                If s.Length > FileExt.Length Then
                    If s.Substring(s.Length - FileExt.Length).ToUpper = FileExt.ToUpper Then
                        Items.Add(s)
                    End If
                End If
            Else
                Items.Add(s)
            End If
            i += 1
            ' Files are read after directories, so directories use up the Limit first.
            If Items.Count > Limit Then
                Items.Add(_LimitRow)
                Exit While
            End If
        End While
        Return Items.Count - 1
    End Function

    Public Function ReadFilesAndDirectories()
        ' Items is emptied so each call lists only the current directory; the result is the last
        ' index, -1 when nothing was added.
        While Items.Count > 0
            Items.RemoveAt(0)
        End While
        ReadAndAddDirectories()
        ReadAndAddFiles()
        Return Items.Count - 1
    End Function

    Public Sub PathDown(ByVal p As String)
        Dim s As String = ""
        ' At the root marker the child is joined straight onto "\" instead of the full path.
        If GetPath = _DirUp Then
            SetPath("\" + p)
        Else
            ' Choosing the marker row keeps the current directory by applying it again through
            ' SetPath.
            If p = _LimitRow Then
                SetPath(GetFullPath())
            Else
                s = GetFullPath()
                ' A separator is added only when the full path lacks one: full path "C:\Data" and
                ' p "x" give "C:\Data\x".
                If s.Chars(s.Length - 1) = "\" Or s.Chars(s.Length - 1) = "/" Then
                    s += p
                Else
                    s = GetFullPath() & "\" & p
                End If
                SetPath(s)
            End If
        End If
    End Sub

    Public Sub PathUp()
        Dim s As String = GetPath()
        If s <> _DirUp Then
            ' Walks back to the last separator: "\Data\x" becomes "\Data\", then the slash is
            ' dropped for "\Data"; from "\Data" the result is empty and becomes the root marker.
            While Not ((s.Chars(s.Length - 1) = "/") Or (s.Chars(s.Length - 1) = "\"))
                s = s.Substring(0, s.Length - 1) ' remove char by char the file part
            End While
            s = s.Substring(0, s.Length - 1) ' remove the trailing slash
            If s = "" Then s = _DirUp
        End If
        SetPath(s)
    End Sub

End Class
