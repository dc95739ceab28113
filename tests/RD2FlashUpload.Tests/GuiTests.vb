Imports Xunit
Imports RD2FlashUpload
Imports MainForm = RD2FlashUpload.RD2FlashUpload
Imports Program = RD2FlashUpload.My

''' <summary>Start, language, settings and closing, through the real forms.</summary>
Public Class GuiTests
    Inherits FormTest

    <Fact>
    Public Sub StartOpensTheLanguageDialogAndContinueLeavesTheMainWindow()
        ' Removing the settings key first means no language or other setting is stored when the
        ' program starts.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(SettingsKey, False)
        Dim dialog As LanguageForm = Nothing
        Dim mainShown As Boolean = False
        ' The answer for the main window is set up only after Continue is clicked, so it finds the
        ' window shown after the dialog and records whether the dialog is already hidden by then.
        Answer(Of LanguageForm)(
            Sub(d)
                dialog = d
                d.ButtonContinue.PerformClick()
                Answer(Of MainForm)(Sub(m)
                                        mainShown = Not dialog.Visible
                                        m.Close()
                                    End Sub)
            End Sub)
        ' The program's own entry point, which runs until the main window is closed.
        Dim main As Reflection.MethodInfo = GetType(MainForm).Assembly.EntryPoint
        ' The entry point may be declared with or without a string array parameter, so an empty
        ' array is passed only when it takes one; Invoke returns once the main window is closed,
        ' and the timers set up by Answer fire inside its message loop.
        main.Invoke(Nothing, If(main.GetParameters().Length = 0, Nothing, {New String() {}}))
        Assert.NotNull(dialog)
        Assert.True(mainShown)
    End Sub

    <Fact>
    Public Sub LanguageSwitchesTheDialogAtOnceAndTheMainWindowAfterContinue()
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(SettingsKey, False)
        Dim captions As New List(Of String)
        ' The window is created before the dialog's answer is set up; as in Start, showing it is
        ' what brings up the language dialog.
        Dim main As New MainForm
        Answer(Of LanguageForm)(
            Sub(d)
                d.RBSlovak.PerformClick()
                captions.Add(d.ButtonContinue.Text)
                d.RBEnglish.PerformClick()
                captions.Add(d.ButtonContinue.Text)
                d.RBSlovak.PerformClick()
                d.ButtonContinue.PerformClick()
            End Sub)
        main.Show()
        ' The captions were read right after the Slovak and the English click; the last click,
        ' back to Slovak, decides the language of the main window and of the OpenFile form.
        Assert.Equal({"Pokračuj", "CONTINUE"}, captions)
        Assert.Equal("Vymaž FLASH", main.CBClear.Text)
        Assert.Equal("Otvor Port", main.ButtonOpen.Text)
        Assert.Equal("Otvor HEX súbor", Program.MyProject.Forms.OpenFile.Text)
        main.Close()
    End Sub

    <Fact>
    Public Sub SettingsAreStoredOnEachUpdateAndRestoredAtTheNextStart()
        Dim first As MainForm = Start(slovak:=True)
        first.RBCom3.PerformClick()
        first.RBHWOther.PerformClick()
        first.CBClear.Checked = False
        first.Close()

        ' The registry is not cleared this time, so the second window reads what the first one
        ' stored, and the language dialog is expected to come up with Slovak already chosen.
        Dim slovakOffered As Boolean = False
        Dim second As New MainForm
        Answer(Of LanguageForm)(Sub(d)
                                    slovakOffered = d.RBSlovak.Checked
                                    d.ButtonContinue.PerformClick()
                                End Sub)
        second.Show()
        Assert.True(slovakOffered)
        Assert.True(second.RBHWOther.Checked)
        Assert.False(second.RBHWRMV3.Checked)
        Assert.True(second.RBCom3.Checked)
        Assert.Equal("COM3", second.SerialPort.PortName)
        Assert.False(second.CBClear.Checked)
        ' CBLock was never touched, so it keeps its checked state across the restart.
        Assert.True(second.CBLock.Checked)
        second.Close()
    End Sub

    <Fact>
    Public Sub ClosingTheMainWindowClosesTheOpenPort()
        Dim main As MainForm = Start()
        main.ButtonOpen.PerformClick()
        Assert.True(main.SerialPort.IsOpen)
        main.Close()
        Assert.False(main.SerialPort.IsOpen)
    End Sub
End Class
