Imports System.IO
Imports Xunit
Imports MainForm = RD2FlashUpload.RD2FlashUpload

''' <summary>The serial jobs against the module stand-in on COM1, through the main window.</summary>
Public Class ModuleTests
    Inherits FormTest

    Private Shared ReadOnly Firmware As String() = {":03000000020030CB", ":100030000102030405060708090A0B0C0D0E0F1038", ":02123400AA55B9", ":00000001FF"}

    ''' <summary>The flash image the module must hold after Firmware is programmed.</summary>
    Private Shared Function FirmwareImage() As Byte()
        Dim image As Byte() = Enumerable.Repeat(CByte(&HFF), &H10000).ToArray()
        image(0) = 2 : image(1) = 0 : image(2) = &H30
        For i As Integer = 0 To 15
            image(&H30 + i) = CByte(i + 1)
        Next
        image(&H1234) = &HAA : image(&H1235) = &H55
        Return image
    End Function

    ''' <summary>
    ''' Replaces the buffer with the given lines, possibly none, and clicks SEND, keeping the text
    ''' of every message box the run shows.
    ''' </summary>
    Private Shared Function Send(ByVal main As MainForm, ParamArray ByVal lines As String()) As List(Of String)
        main.HexLines.Items.Clear()
        main.HexLines.Items.AddRange(lines)
        Using boxes As New MessageBoxes
            main.ButtonSEND.PerformClick()
            Return boxes.Texts
        End Using
    End Function

    Private Shared Function IsLocked() As Boolean
        Return File.ReadAllLines(ModuleFile("state"))(0) = "LOCKED"
    End Function

    <Fact>
    Public Sub OpenResetsTheModuleIntoRunAndCloseForgetsIt()
        Dim main As MainForm = Start()
        main.ButtonOpen.PerformClick()
        Assert.True(main.SerialPort.IsOpen)
        Assert.Equal("RMV3 SET TO  : RUN", main.Status.Text)
        Assert.True(main.ButtonSEND.Enabled)
        ' The same button closes the port again, and the status goes back to unknown.
        main.ButtonOpen.PerformClick()
        Assert.False(main.SerialPort.IsOpen)
        Assert.Equal("Unknown status", main.Status.Text)

        main.RBHWOther.PerformClick()
        main.ButtonOpen.PerformClick()
        Assert.Equal("NO Hardware RESET", main.Status.Text)
        main.Close()
    End Sub

    <Fact>
    Public Sub ProgramWritesEveryDataRecordAndLocks()
        Dim main As MainForm = Start()
        main.ButtonOpen.PerformClick()
        Assert.Equal({"PROGRAM PROCES IS DONE - OK"}, Send(main, Firmware))
        Assert.Equal(FirmwareImage(), File.ReadAllBytes(ModuleFile("flash.bin")))
        Assert.True(IsLocked())
        Assert.Equal("RMV3 SET TO  : RUN", main.Status.Text)
        main.Close()
    End Sub

    <Fact>
    Public Sub EraseAndLockWithoutHexData()
        Dim main As MainForm = Start()
        main.ButtonOpen.PerformClick()
        ' Programming with CBLock cleared leaves the module unlocked, so the lock checked below
        ' comes from the empty send alone.
        main.CBLock.Checked = False
        Send(main, Firmware)
        Assert.False(IsLocked())

        main.CBLock.Checked = True
        Assert.Equal({"PROGRAM PROCES IS DONE - OK"}, Send(main))
        ' An empty buffer still erases the flash, undoing the earlier firmware, and sets the lock.
        Assert.True(File.ReadAllBytes(ModuleFile("flash.bin")).All(Function(b) b = &HFF))
        Assert.True(IsLocked())
        main.Close()
    End Sub

#Region "Error paths"
    <Fact>
    Public Sub LockedFlashIsNotWrittenWithoutClear()
        Dim main As MainForm = Start()
        main.ButtonOpen.PerformClick()
        Send(main)
        main.CBClear.Checked = False
        Assert.Equal({"FLASH is LOCKED! Use Clear flash command programming methode."}, Send(main, Firmware))
        Assert.True(File.ReadAllBytes(ModuleFile("flash.bin")).All(Function(b) b = &HFF))
        main.Close()
    End Sub

    <Fact>
    Public Sub RejectedRecordEndsProgrammingWithoutLock()
        Dim main As MainForm = Start()
        main.ButtonOpen.PerformClick()
        Assert.Equal({"ERROR DURING PROGRAMMING."}, Send(main, ":03000000020030CB", ":02123400AA55B8"))
        Assert.False(IsLocked())
        Assert.Equal(&H30, File.ReadAllBytes(ModuleFile("flash.bin"))(2))
        main.Close()
    End Sub

    <Fact>
    Public Sub NoAnsweringModuleAndNoPortAreReported()
        Dim main As MainForm = Start()
        main.RBHWOther.PerformClick()
        main.ButtonOpen.PerformClick()
        Assert.Equal({"Unable to ESTABLISH communication", "Unable establish communication with module"}, Send(main, Firmware))
        main.ButtonOpen.PerformClick()

        main.RBCom2.PerformClick()
        Using boxes As New MessageBoxes
            main.ButtonOpen.PerformClick()
            Assert.Equal({"Unable to open port : COM2"}, boxes.Texts)
        End Using
        Assert.False(main.SerialPort.IsOpen)
        main.Close()
    End Sub

    <Fact>
    Public Sub ClosingTheWindowWhileProgrammingEndsTheRun()
        Dim main As MainForm = Start()
        main.ButtonOpen.PerformClick()
        ' The window is already visible, so it is closed at the first tick, about 50 ms into the
        ' run below.
        Answer(Of MainForm)(Sub(m) m.Close())
        ' Past five seconds the test ends each delay itself, so that a run still waiting on the
        ' closed window's timer ends too, and fails.
        Dim started As DateTime = DateTime.Now
        Dim waitedTooLong As Boolean = False
        Dim watchdog As New Timer With {.Interval = 50, .Enabled = True}
        AddHandler watchdog.Tick, Sub()
                                      If (DateTime.Now - started).TotalSeconds < 5 Then Return
                                      waitedTooLong = True
                                      GetType(MainForm).GetField("IsTime", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(main, True)
                                  End Sub
        ' 200 copies of one data record make the run long enough for the close to land in the
        ' middle of it.
        Dim texts As List(Of String) = Send(main, Enumerable.Repeat(Firmware(1), 200).ToArray())
        watchdog.Dispose()
        Assert.False(waitedTooLong)
        Assert.True(main.IsDisposed)
        Assert.DoesNotContain("PROGRAM PROCES IS DONE - OK", texts)
    End Sub
#End Region
End Class
