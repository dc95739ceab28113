Imports System.IO
Imports Xunit
Imports RD2FlashUpload
Imports MainForm = RD2FlashUpload.RD2FlashUpload

''' <summary>Browsing for and loading a HEX file through LoadHEX and the OpenFile dialog.</summary>
Public Class OpenFileTests
    Inherits FormTest

    ''' <summary>A folder of the test's own under the temporary folder, with a long name.</summary>
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "RD2FlashUpload-browse-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' Each test gets a new folder of its own, so files left by one test do not show up in
    ''' another's listing.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Folder)
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>Clicks LoadHEX on an open port, lets browse work in the dialog it opens, and
    ''' gives the texts of the message boxes shown meanwhile.</summary>
    Private Shared Function LoadHex(ByVal main As MainForm, ByVal browse As Action(Of OpenFile)) As List(Of String)
        ' The Open button toggles the port, so it is clicked only while the port is closed, and a
        ' second LoadHex on the same window keeps the port open.
        If Not main.SerialPort.IsOpen Then main.ButtonOpen.PerformClick()
        ' The answer is set up before the click, because PerformClick waits while the dialog is
        ' shown and the timer then works the dialog.
        Answer(Of OpenFile)(browse)
        Using boxes As New MessageBoxes
            main.ButtonLoadHEX.PerformClick()
            Return boxes.Texts
        End Using
    End Function

    ''' <summary>The folder that LoadHEX opens the dialog in, which is then cancelled.</summary>
    Private Shared Function OpensAt(ByVal main As MainForm) As String
        Dim shown As String = Nothing
        LoadHex(main, Sub(d)
                          shown = d.CurrentPath.Text
                          d.ButtonCancel.PerformClick()
                      End Sub)
        Return shown
    End Function

    Private Shared Sub Choose(ByVal dialog As OpenFile, ByVal entry As String)
        ' A bracketed entry is a folder, with "[\..]" the one above, and GO enters it; a plain
        ' name is a HEX file, and GO loads it.
        dialog.LBFsys.SelectedItem = entry
        dialog.ButtonGO.PerformClick()
    End Sub

    Private Shared Function Entries(ByVal dialog As OpenFile) As String()
        Return dialog.LBFsys.Items.Cast(Of String).ToArray()
    End Function

    <Fact>
    Public Sub BrowseListsFoldersThenHexFilesAndMovesDownAndUp()
        Directory.CreateDirectory(Path.Combine(Folder, "fw"))
        ' Two HEX files whose extensions differ in case, and a .txt file that must not be listed.
        File.WriteAllText(Path.Combine(Folder, "a.hex"), "")
        File.WriteAllText(Path.Combine(Folder, "B.HEX"), "")
        File.WriteAllText(Path.Combine(Folder, "notes.txt"), "")
        Dim seen As New List(Of String())
        Dim shown As New List(Of String)
        Dim main As MainForm = Start(hexFolder:=Folder)
        LoadHex(main, Sub(d)
                          seen.Add(Entries(d))
                          shown.Add(d.CurrentPath.Text)
                          ' This goes into fw, which lists nothing but its "[\..]" row, then up
                          ' twice to the parent of the test folder.
                          Choose(d, "[fw]")
                          seen.Add(Entries(d))
                          Choose(d, "[\..]")
                          Choose(d, "[\..]")
                          shown.Add(d.CurrentPath.Text)
                          ' Up through the top folder, which leads back to the root.
                          For i As Integer = 1 To Folder.Split("/"c).Length
                              If d.CurrentPath.Text <> "/" Then Choose(d, "[\..]")
                          Next
                          shown.Add(d.CurrentPath.Text)
                          seen.Add(Entries(d))
                          d.ButtonCancel.PerformClick()
                      End Sub)
        Assert.Equal({"[\..]", "[fw]"}, seen(0).Take(2))
        ' The order of the two files is not asserted, so they are sorted before comparing.
        Assert.Equal({"B.HEX", "a.hex"}, seen(0).Skip(2).OrderBy(Function(e) e, StringComparer.Ordinal))
        Assert.Equal({"[\..]"}, seen(1))
        ' The folder name alone is 54 characters (22 of prefix and 32 of GUID), so the path is
        ' longer than 37 and is shown as "..." and its last 37 characters.
        Assert.Equal("..." & Folder.Substring(Folder.Length - 37), shown(0))
        Assert.Equal(Path.GetDirectoryName(Folder), shown(1))
        Assert.Equal("/", shown(2))
        Assert.Contains("[" & Folder.Split("/"c)(1) & "]", seen(2))
        main.Close()

        ' A fresh start opens the dialog at the root itself, from where a folder is entered.
        main = Start()
        LoadHex(main, Sub(d)
                          shown.Add(d.CurrentPath.Text)
                          Choose(d, "[" & Folder.Split("/"c)(1) & "]")
                          shown.Add(d.CurrentPath.Text)
                          d.ButtonCancel.PerformClick()
                      End Sub)
        Assert.Equal({"/", "/" & Folder.Split("/"c)(1)}, shown.Skip(3))
        Assert.Equal(0, main.HexLines.Items.Count)
        main.Close()
    End Sub

    <Fact>
    Public Sub LoadFillsTheBufferShowsAndStoresTheFileAndClearEmptiesIt()
        Directory.CreateDirectory(Path.Combine(Folder, "fw"))
        For Each name As String In {"firmware", "old", "other"}
            ' Each file has two records and a third line holding its own name, which tells the
            ' loaded file apart.
            File.WriteAllLines(Path.Combine(Folder, "fw", name & ".hex"), {":03000000020030CB", ":00000001FF", name})
        Next
        ' The program joins the folders it enters with "\".
        Dim fw As String = Folder & "\fw"
        Dim chosen As String = Nothing
        Dim main As MainForm = Start(hexFolder:=Folder)
        LoadHex(main, Sub(d)
                          Choose(d, "[fw]")
                          ' The last of the three .hex rows, which follow "[\..]".
                          chosen = Entries(d)(3)
                          Choose(d, chosen)
                      End Sub)
        ' The file's lines, the third one too, go into the buffer as they stand.
        Assert.Equal({":03000000020030CB", ":00000001FF", chosen.Replace(".hex", "")}, main.HexLines.Items.Cast(Of String))
        Dim fullName As String = fw & "\" & chosen
        Assert.Equal("..." & fullName.Substring(fullName.Length - 32), main.HEXFileName.Text)
        Assert.Equal("Clear BUF", main.ButtonLoadHEX.Text)
        Assert.Equal("PROGRAM!", main.ButtonSEND.Text)
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(SettingsKey)
            ' The root, the folder without its leading "/", and the file name are stored; fw
            ' starts with "/", so Substring(1) drops just that.
            Assert.Equal({"/", fw.Substring(1), chosen}, {key.GetValue("HEXFileRoot"), key.GetValue("HEXFilePath"), key.GetValue("HEXFileName")})
        End Using

        ' With a full buffer the button reads "Clear BUF", so this click empties the buffer
        ' instead of browsing; the next dialog then opens in fw.
        main.ButtonLoadHEX.PerformClick()
        Assert.Equal(0, main.HexLines.Items.Count)
        Assert.Equal("..." & fw.Substring(fw.Length - 37), OpensAt(main))
        main.Close()
    End Sub

#Region "Error and boundary cases"
    <Fact>
    Public Sub AFolderOverTheLimitEndsItsListWithTheLimitRow()
        For i As Integer = 1 To 101
            File.WriteAllText(Path.Combine(Folder, "f" & i & ".hex"), "")
        Next
        Dim listed As String() = Nothing
        Dim main As MainForm = Start(hexFolder:=Folder)
        LoadHex(main, Sub(d)
                          listed = Entries(d)
                          d.ButtonCancel.PerformClick()
                      End Sub)
        ' 101 files and the "[\..]" row would make 102 rows; with the limit row last, only 100
        ' file rows fit before it.
        Assert.Equal(102, listed.Length)
        Assert.Equal("___LIMIT EXCEEDED___", listed.Last())
        main.Close()
    End Sub

    <Fact>
    Public Sub AFileThatCannotBeReadIsReportedAndBrowsingFallsBackToTheRoot()
        Dim name As String = Path.Combine(Folder, "gone.hex")
        File.WriteAllText(name, ":00000001FF")
        Dim main As MainForm = Start(hexFolder:=Folder)
        Dim texts As List(Of String) = LoadHex(main, Sub(d)
                                                         ' The file is deleted after the listing is built, so
                                                         ' it is still offered but cannot be read.
                                                         File.Delete(name)
                                                         Choose(d, "gone.hex")
                                                     End Sub)
        Assert.Equal({"Cannot load file : " & Folder & "\gone.hex"}, texts)
        Assert.Equal(0, main.HexLines.Items.Count)
        ' After the failure, the next dialog opens at the root rather than at the test folder.
        Assert.Equal("/", OpensAt(main))
        main.Close()
    End Sub
#End Region
End Class
