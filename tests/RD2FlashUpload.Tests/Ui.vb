Imports System.IO
Imports System.Reflection
Imports Xunit
Imports RD2FlashUpload
Imports MainForm = RD2FlashUpload.RD2FlashUpload

' The forms share the process's message loop, current directory and registry key.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Closes the windows a test leaves open, so a failed test does not leave its port
''' open or its main window for the next test to find.</summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
    End Sub
End Class

''' <summary>
''' Drives the program's windows as a user does: modal windows are answered from a Windows Forms
''' timer while the code that opened them waits.
''' </summary>
Friend Module Ui
    Public Const SettingsKey As String = "SOFTWARE\\TELVATIX\\DalsaDex\\RD2Download\\1.0"

    ''' <summary>Runs reply on the first open window of type T once it is visible.</summary>
    Public Sub Answer(Of T As Form)(ByVal reply As Action(Of T))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    If TypeOf f Is T AndAlso f.Visible Then
                        timer.Dispose()
                        reply(DirectCast(f, T))
                        Return
                    End If
                Next
            End Sub
        timer.Start()
    End Sub

    ''' <summary>Starts the main window with no settings (but the last HEX file's folder when one is
    ''' given) and answers the language dialog with the given choice, English by default.</summary>
    Public Function Start(Optional ByVal slovak As Boolean = False, Optional ByVal hexFolder As String = Nothing) As MainForm
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(SettingsKey, False)
        If hexFolder IsNot Nothing Then
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(SettingsKey)
                key.SetValue("HEXFileRoot", Path.GetPathRoot(hexFolder))
                key.SetValue("HEXFilePath", hexFolder.Substring(Path.GetPathRoot(hexFolder).Length))
            End Using
        End If
        Dim main As New MainForm
        Answer(Of LanguageForm)(
            Sub(d)
                If slovak Then d.RBSlovak.PerformClick() Else d.RBEnglish.PerformClick()
                d.ButtonContinue.PerformClick()
            End Sub)
        main.Show()
        Return main
    End Function

    ''' <summary>A file the module stand-in keeps: "flash.bin" (its flash image) or "state".</summary>
    Public Function ModuleFile(ByVal name As String) As String
        Return Path.Combine(Environment.GetEnvironmentVariable("RD2_PORT_DIR"), name)
    End Function

    ''' <summary>Answers every message box with OK while it runs, keeping their texts.</summary>
    Friend Class MessageBoxes
        Implements IDisposable
        Public ReadOnly Texts As New List(Of String)
        Private WithEvents Poll As New Timer With {.Interval = 50, .Enabled = True}

        Private Sub Poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Poll.Tick
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                    Texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                    f.DialogResult = DialogResult.OK
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Poll.Dispose()
        End Sub
    End Class
End Module
