' Uploads an Intel HEX file to a module over a serial port and keeps its settings in a
' current-user registry key. Opening the port pulses DTR to put the module in run mode. Sending
' resets it to program mode through the DTR/DSR lines and synchronises with echoed "U" bytes. It
' then optionally erases flash, checks the lock, sends each data record and waits for its echo
' plus a status character, sets the flash pointer, optionally locks, and resets back to run mode.
' Every wait goes through Delay, a timer loop that pumps window messages, so IsProgramming and
' UpdateStatus keep controls disabled during an upload, and UpdateStatus saves the settings after
' each change.
Imports Microsoft.Win32.Registry
Public Class RD2FlashUpload
#Region "Variables , Procedures and Functions Declarations"

    ''' <summary>
    ''' Starts True so no settings are written before Load runs. LoadSetup raises it again while
    ''' restoring, because each restored control fires a handler that ends in UpdateStatus and
    ''' StoreSetup, which would otherwise save a half-restored state.
    ''' </summary>
    Private _InitProcesIsRunning As Boolean = True
    Private Cr As String = Chr(13)  'Carriage Return
    Private Lf As String = Chr(10)  'Line Feed
    ''' <summary>
    ''' Cleared by DelayTimerStart and set by DelayTimer_Tick; Delay spins until it turns True.
    ''' </summary>
    Private IsTime As Boolean
    ''' <summary>
    ''' True for the whole of ButtonSEND_Click. UpdateStatus then disables every control that could
    ''' start another operation while Delay lets clicks through.
    ''' </summary>
    Private IsProgramming As Boolean = False
    ''' <summary>
    ''' Set by Module_Reset when the DTR/DSR handshake succeeds or the hardware lines are skipped;
    ''' UpdateStatus enables the send button only while it is True.
    ''' </summary>
    Private IsModule As Boolean = False
    Private MLS As New MultiLanguageStrings
    Private LanguageDialog As New LanguageForm

    Private _FileName As String = "" 'HEX Filename Without path
    Private _Path As String = "" 'HEX Path
    Private _RootPath As String = ""  'Hex Root Path
    ''' <summary>
    ''' Built by FullFileName from the three parts above. Only those parts are saved to the
    ''' registry, so this and _FullPath are rebuilt on load.
    ''' </summary>
    Private _FullFileName As String = ""    'HEX Filename with Full path
    Private _FullPath As String = "" 'Hex Path with root

#End Region
#Region " *** GUI related "
    'Program Statr and GUI Load Hendler
    Private Sub RD2FlashUpload_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _InitProcesIsRunning = False

        ' The Module_* methods fetch commands from this list by fixed index (10, 11, 13, 14 and
        ' 17), so inserting or reordering entries changes which command each of them sends.
        CommandLines.Items.Insert(0, ":020000050700F2")         'RD2 entry address (Reset Vector) for secong processor
        CommandLines.Items.Insert(1, ":020000050001F8")         'Reset Vector Status Clear
        CommandLines.Items.Insert(2, ":020000050001F8")         'Reset Vector Status Clear
        CommandLines.Items.Insert(3, ":020000050002F7")         'Reset vector Status Get
        CommandLines.Items.Insert(4, ":020000050003F6")         'Reset vector Status Set RUN bit
        CommandLines.Items.Insert(5, ":020000050703EF")         'Data Out Set
        CommandLines.Items.Insert(6, ":020000050800F1")         'ODT Out Clear
        CommandLines.Items.Insert(7, ":020000050702F0")         'Data Out Pulse
        CommandLines.Items.Insert(8, ":020000050701F1")         'Data Out Clear
        CommandLines.Items.Insert(9, ":020000030500F6")         'Reset Source Status Get
        CommandLines.Items.Insert(10, ":020000030501F5")                'Reset Source Status Set RUN bit
        CommandLines.Items.Insert(11, ":03000003060000F4")          'IO Config Set Flash Pointeri and hacking for JTAG
        CommandLines.Items.Insert(12, ":030000030601FCF7")          'IO Config Get Flash Pointer
        CommandLines.Items.Insert(13, ":0100000307F5")              'Erase Flash Block 0-E and Jader
        CommandLines.Items.Insert(14, ":050000040000FBFF01FC")      'Flash Blank Check                  list 14
        CommandLines.Items.Insert(15, ":05000004000007FF03EE")      'Flash Blank Check 0x7 fek          list15
        CommandLines.Items.Insert(16, ":050000040000FFFF00F9")      'Flash is Locked                    list16
        CommandLines.Items.Insert(17, ":050000040000000100F6")      '1 bit is set so is locked 0x0100   list17

        ' Settings are restored before the language is applied, so SetLanguage first uses the
        ' saved language.
        LoadSetup()
        SetLanguage(MLS.GetLanguage)

        ' The modal dialog picks the final language: RBSlovak checked gives "S", anything else
        ' gives "E".
        LanguageDialog.ShowDialog()
        If LanguageDialog.RBSlovak.Checked Then SetLanguage("S") Else SetLanguage("E")

    End Sub

    'Sets GUI language
    Private Sub SetLanguage(ByVal lang As Char)
        ' The language is pushed to every object holding its own strings before the labels are
        ' read back from MLS.
        MLS.SetLanguage = lang
        LanguageDialog.SetLanguage = lang
        OpenFile.SetLanguage = lang

        Me.Text = MLS("Form")
        CBClear.Text = MLS("CBClear")
        CBLock.Text = MLS("CBLock")
        LabelHexBuffer.Text = MLS("LHexBuffer")
        LabelComPort.Text = MLS("LComPort")
        LabelHW.Text = MLS("LHW")
        RBHWRMV3.Text = MLS("RBHWRMV3")
        RBHWOther.Text = MLS("RBHWOther")
        LabelRD2.Text = MLS("LRD2")
        ' State-dependent button texts come from UpdateStatus, which also saves the new language.
        UpdateStatus()
    End Sub
    ' function speaks itself
    Private Sub UpdateStatus()
        ' Set Open/Close button title
        If SerialPort.IsOpen Then ButtonOpen.Text = MLS("ButtonClose") Else ButtonOpen.Text = MLS("ButtonOpen")
        ' ComPort radiobutton control
        RBCom1.Enabled = Not SerialPort.IsOpen
        RBCom2.Enabled = Not SerialPort.IsOpen
        RBCom3.Enabled = Not SerialPort.IsOpen
        RBCom4.Enabled = Not SerialPort.IsOpen

        If IsProgramming Then
            ' We do not need these controls while we are programing
            ButtonLoadHEX.Enabled = False
            ButtonOpen.Enabled = False
            RBHWRMV3.Enabled = False
            RBHWOther.Enabled = False
            CBClear.Enabled = False
            CBLock.Enabled = False
            ButtonSEND.Enabled = False
        Else
            ' We need these controls while we are waiting for us to do something so enable them
            ' We can change this because we are in upload procesing anymore
            CBLock.Enabled = True
            CBClear.Enabled = True
            RBHWRMV3.Enabled = Not SerialPort.IsOpen
            RBHWOther.Enabled = Not SerialPort.IsOpen
            ButtonOpen.Enabled = True
            ButtonLoadHEX.Enabled = SerialPort.IsOpen
            ' The send caption is chosen in steps: a loaded file overrides the erase/lock caption,
            ' and the IsModule assignment below decides whether the button is enabled at all.
            If CBClear.Checked Or CBLock.Checked Then
                ButtonSEND.Text = MLS("ButtonSendDO")
                ButtonSEND.Enabled = SerialPort.IsOpen
            End If
            If HexLines.Items.Count > 0 Then
                ButtonSEND.Text = MLS("ButtonSendProgram")
                ButtonSEND.Enabled = SerialPort.IsOpen
                ButtonLoadHEX.Text = MLS("ButtonLoadHEXClear")
                HEXFileName.Text = _FullFileName
                ' Long paths keep only their last 32 characters; a 40-character path shows as
                ' "..." plus its last 32, which is 35 characters in all.
                If HEXFileName.Text.Length > 32 Then HEXFileName.Text = ("..." & HEXFileName.Text.Substring(HEXFileName.Text.Length - 32))
            Else
                ButtonLoadHEX.Text = MLS("ButtonLoadHEXLoad")
                HEXFileName.Text = ""

            End If
            ' Overrides the enable states set above, so sending is possible only after
            ' Module_Reset has succeeded or the hardware lines are skipped.
            ButtonSEND.Enabled = IsModule
        End If
        ' Every GUI state change is persisted here, except while LoadSetup runs and before Load
        ' starts.
        If _InitProcesIsRunning = False Then StoreSetup()
    End Sub
#End Region
#Region "Status at form closing"
    ''' <summary>
    ''' Closes the port so it is released when the window goes, then stops the delay timer.
    ''' </summary>
    Private Sub RD2FlashUpload_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If SerialPort.IsOpen = True Then
            SerialPort.Close()
        End If
        UpdateStatus()
        DelayTimer.Enabled = False

    End Sub
#End Region
#Region "Open Serial Port"
    ' Open/Close button handler
    Private Sub ButtonOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOpen.Click
        Try
            If SerialPort.IsOpen = False Then ' Open Port Prepare Module and Set I/O lines to hacking mode
                ' Special procedure for Module to begin,
                ' we no nothing about Module so read timeout shoud be smaller the 100 ms
                SerialPort.ReadTimeout = 100
                ' Opening is followed at once by a DTR reset into run mode. If that handshake
                ' fails, the port stays open but IsModule stays False, so sending remains
                ' disabled.
                SerialPort.Open()
                Module_Reset(True)
            Else
                SerialPort.Close()
                Status.Text = MLS("STUnknownStatus")
            End If
        Catch ex As Exception
            ' An exception from Open lands here with the chosen port name; UpdateStatus in Finally
            ' then reflects whatever state the port ended in.
            MessageBox.Show(MLS("MBUnableToOpenPort") & SerialPort.PortName)
        Finally
            UpdateStatus()
        End Try
    End Sub
#End Region
#Region "Module Interaction"
    Private Function Module_TestResponse(ByVal o As Boolean) As Object
        Return False
    End Function

    ' this function will provide hack mode I/O lines to Module bsb
    Private Function Module_DoReset()
        ' Samples DSR, then drives DTR low, high and low with 100 ms between steps, about 300 ms
        ' in all. Returns True only when DSR differs afterwards from its value before the pulse.
        Dim T As Boolean
        T = SerialPort.DsrHolding
        SerialPort.DtrEnable = False
        Delay(100)
        SerialPort.DtrEnable = True
        Delay(100)
        SerialPort.DtrEnable = False
        Delay(100)
        If Not (T = SerialPort.DsrHolding) Then
            Return True
        Else
            Return False
        End If
    End Function
    ' this function will provide hack mode I/O lines to Module 
    Private Function Module_Reset(ByVal Run As Boolean)
        ' Run selects the target mode. The loop keeps pulsing while DSR still equals Run, so run
        ' mode (Run True) ends with DSR low and program mode ends with DSR high.
        Dim R As Integer
        Dim D As Integer
        ' With other hardware the DTR/DSR lines are not used, so the module is taken as ready and
        ' IsModule is set directly.
        If RBHWOther.Checked Then ' Hardware is differend so do nothing on setting hardware lines
            Status.Text = MLS("STNoHardwareReset")
            IsModule = True
            Return True
        End If
        Try
            IsModule = False
            Status.Text = MLS("STRMV3Reseting")
            ' D is an Integer, so a True from Module_DoReset is stored as -1. The Or keeps it at
            ' -1 once any pulse has toggled DSR, and the later comparison with True matches that
            ' -1.
            D = Module_DoReset()
            ' R counts the extra pulses left: after one extra pulse it is 3, and after four it is
            ' 0 and the loop stops. Success needs DSR off the Run value while R is still above 0,
            ' so at most three extra pulses are accepted and a fourth ends in failure.
            R = 4
            While SerialPort.DsrHolding = Run
                D = D Or Module_DoReset()
                R -= 1
                If R = 0 Then Exit While
            End While
            If (R > 0) And (D = True) Then
                IsModule = True
                Status.Text = MLS("STRMV3SetTo")
                If Run Then
                    Status.Text = Status.Text & " : RUN"
                Else
                    Status.Text = Status.Text & " : PROGRAM"
                End If
                Return True
            Else
                Status.Text = MLS("STRMV3ResetError")
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(MLS("MBUnableToResetModule"))
            Return False
        Finally
            UpdateStatus()
        End Try
    End Function
    ' this function will try to establish serial communication between RD2/PC and Module
    Private Function Module_Establish()
        Dim i As Integer
        Status.Text = ""
        Try
            ' Stale bytes are discarded so that the first ReadByte sees the echo of the first "U".
            If SerialPort.BytesToRead > 0 Then SerialPort.ReadExisting() ' Read any garabe that could be in serial port
            i = 0                       ' this will try to establish communication 
            ' Ten echoed "U" bytes are required. A wrong byte only resets the status text; it
            ' neither resets the count nor ends the loop. A ReadByte timeout, under whatever
            ' ReadTimeout was set last, raises an exception and returns False through the Catch.
            ' Since the loop leaves only at 10, a normal exit returns True.
            While (i < 10)              ' So we must send anny byte to RD2 module 
                SerialPort.Write("U")
                If SerialPort.ReadByte = Asc("U") Then
                    i += 1
                    Status.Text = Status.Text & "U"
                Else
                    Status.Text = MLS("STEstablishing")
                End If
            End While
            Status.Text = MLS("STEstablished")
            Delay(50)
            Return i = 10
        Catch ex As Exception
            MessageBox.Show(MLS("MBUnableEstablish"))
            Return False
        Finally
            UpdateStatus()
        End Try
    End Function
    'Resp. timeout
    Private Function Module_Read()
        ' Reads one response line byte by byte. A zero byte ends it, and so does a CR or LF, after
        ' which trailing CR/LF are trimmed, 5 ms pass and the rest of the input is discarded. If
        ' the first byte is zero the line stays empty and is returned at once. A ReadByte timeout
        ' is not caught here and reaches the caller's Catch.
        Dim Ch As String
        Dim Lin As String = ""
        Dim i As Integer = 0
        Ch = Chr(SerialPort.ReadByte())
        If Asc(Ch) > 0 Then Lin = Lin & Ch
        ' i trails the line length by one, so the condition holds while bytes keep arriving; the
        ' loop ends only on a zero byte or a line terminator.
        While i < Len(Lin)
            Ch = Chr(SerialPort.ReadByte())
            If Asc(Ch) > 0 Then
                Lin = Lin & Ch
                i += 1
            Else
                Exit While
            End If
            If (Len(Lin) > 0) And ((Lin.Chars(Len(Lin) - 1) = Lf) Or (Lin.Chars(Len(Lin) - 1) = Cr)) Then
                While (Lin.Chars(Lin.Length - 1) = Cr) Or (Lin.Chars(Lin.Length - 1) = Lf)
                    Lin = Lin.Substring(0, Lin.Length - 1)
                End While
                ' Draining after the pause keeps a trailing LF or other leftovers from being read
                ' as the start of the next response.
                Delay(5)
                While SerialPort.BytesToRead > 0
                    SerialPort.ReadByte()
                End While
                Exit While
            End If
        End While
        Return Lin
    End Function
    'Erase Flash Blocks 0-E and Jader
    Private Function Module_Clear()
        ' An unchecked erase counts as success, so ButtonSEND_Click goes on to the lock check.
        If CBClear.Checked = False Then Return True
        Status.Text = MLS("STFullFlashErasing")
        Delay(1)
        ' Erase gets a 10 s read timeout, and only a "." status counts as success.
        Dim HXL As String = Module_ProgramLine(CommandLines.Items(13), 10000)
        If HXL = "." Then
            Return True
        Else
            Return False
        End If
    End Function
    'Flash pointer to Code Flash only
    Private Function Module_SetBSB()
        Status.Text = MLS("STBSB")
        Delay(1)
        ' Sent after the data records whether or not they all succeeded; a failure here only
        ' changes the status and the message shown.
        Dim HXL As String = Module_ProgramLine(CommandLines.Items(11), 10000)
        If HXL = "." Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function Module_IsBlank()
        Status.Text = MLS("STBlankCheck")
        Delay(1)
        ' Only "." counts as blank. Any other status, including "?" after a timeout or a
        ' mismatched echo, reads as not blank.
        Dim HXL As String = Module_ProgramLine(CommandLines.Items(14), 10000)
        If HXL = "." Then
            Return True
        Else
            Return False
        End If
    End Function
    'Flash is locked
    Private Function Module_IsLocked()
        Status.Text = MLS("STLockStatus")
        Delay(1)
        ' True only for an "L" status. ".", "P" and "?" all count as unlocked, so a failed query
        ' lets programming continue.
        Dim HXL As String = Module_ProgramLine(CommandLines.Items(17), 10000)
        If HXL = "L" Then
            Return True
        Else
            Return False
        End If
    End Function
    ' Check if we need to write it to Flash
    Private Function Module_Lock()
        If CBLock.Checked = False Then Return True
        Status.Text = MLS("STLocking")
        Delay(1)
        ' Locking uses a 1 s timeout and accepts either "." or "P" as success.
        Dim HXL As String = Module_ProgramLine(CommandLines.Items(10), 1000)
        If HXL = "." Or HXL = "P" Then
            Return True
        Else
            Return False
        End If
    End Function
    ' Send and wait response
    Private Function Module_ProgramLine(ByVal hexlin As String, ByVal tmo As Integer)
        ' Sends one line and expects the module to echo it back followed by one status character.
        ' Returns that character (".", "P" or "L"), or "?" for a short, mismatched or timed-out
        ' reply. For a sent line "ABC", the reply "ABC." returns ".", while "ABD." or "AB" returns
        ' "?".
        Dim Lin As String = ""
        Try
            ' Leftover input is flushed first so the echo compared below belongs to this line.
            While SerialPort.BytesToRead > 0
                SerialPort.ReadByte()
            End While
            ' This timeout covers every ReadByte in Module_Read and stays in force for later reads
            ' until it is changed again.
            SerialPort.ReadTimeout = tmo
            SerialPort.Write(hexlin) ' Send Line
            SerialPort.Write(Cr & Lf) ' Send End of line
            ' Busy-waits until the driver has sent everything, so the read only starts once the
            ' whole line is out.
            While SerialPort.BytesToWrite > 0
            End While
            Lin = Module_Read()
            If (Len(Lin) >= Len(hexlin) + 1) And ((Lin.Chars(Len(Lin) - 1) = ".") Or (Lin.Chars(Len(Lin) - 1) = "P") Or (Lin.Chars(Len(Lin) - 1) = "L")) Then
                If Lin.Substring(0, Lin.Length - 1) = hexlin Then  ' If cammand is the same as response
                    Return Lin.Chars(Len(Lin) - 1)                 ' Send to Caller Program return value
                Else
                    Return "?"
                End If
            Else
                Return "?"
            End If
        Catch ex As Exception
            ' The status shows how many characters had arrived before the exception; Lin is still
            ' empty when Module_Read itself threw.
            Status.Text = MLS("STERRORPrograming") & CStr(Len(Lin))
            Return "?"
        Finally
            UpdateStatus()
        End Try
    End Function
#End Region
#Region "Programing procedure"
    ''' <summary>
    ''' Accepts only lines that start with ":", are longer than 9 characters and have "00" at
    ''' characters 7 and 8, the Intel HEX record-type field. Data records are sent and the rest are
    ''' skipped: ":10000000..." passes, while ":00000001FF" (type 01) does not.
    ''' </summary>
    Private Function IsLineCode(ByVal i As Integer)
        Dim lin As String = HexLines.Items(i)
        If lin.Length > 9 Then
            If lin.Chars(0) = ":" Then
                If (lin.Chars(7) = "0") And (lin.Chars(8) = "0") Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Runs the upload in fixed order: reset to program mode, synchronise, optional erase, lock
    ''' check, data records, flash pointer, optional lock. A reset back to run mode follows whatever
    ''' failed earlier. Each failing stage records its own status and message and skips the later
    ''' stages. With the port closed nothing is sent and no message appears.
    ''' </summary>
    Private Sub ButtonSEND_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSEND.Click
        ' Set Progressing Status
        Dim hex As Boolean
        Dim PrgMsg As String = ""
        Dim i As Integer
        IsProgramming = True   ' Set our Label to know whet we we are doing
        UpdateStatus()              ' Update GUI button info

        If SerialPort.IsOpen Then
            ' Do Programing only if COM is on
            If Module_Reset(False) = True Then
                ' Reset Module program mode
                If Module_Establish() = True Then
                    ' Prepare Module take it on to us and this session
                    If Module_Clear() = True Then
                        ' Erase Flash
                        If Module_IsLocked() = False Then
                            ' Check if locked

                            PrgMsg = MLS("MBProgrammingIsDone")
                            hex = True
                            ' Each data record gets a 30 ms timeout and one retry after 100 ms. A
                            ' second failure stops the loop and clears hex, which later prevents
                            ' locking but not the flash pointer command.
                            For i = 0 To HexLines.Items.Count - 1 ' Send hex lines one by one
                                Status.Text = MLS("STProcesProgramming") & CStr(i + 1) & "/" & CStr(HexLines.Items.Count)
                                If IsLineCode(i) Then
                                    If Module_ProgramLine(HexLines.Items(i), 30) <> "." Then
                                        Status.Text = MLS("STProcesProgrammingRepeating") & CStr(i + 1) & "/" & CStr(HexLines.Items.Count)
                                        Delay(100)
                                        If Module_ProgramLine(HexLines.Items(i), 30) <> "." Then
                                            PrgMsg = MLS("MBErrorDuringProgramming")
                                            Status.Text = MLS("STProcesErrorProgrammed") & CStr(i) & "/" & CStr(HexLines.Items.Count)
                                            hex = False : Exit For
                                        Else
                                            Status.Text = MLS("STProcesProgrammed") & CStr(i) & "/" & CStr(HexLines.Items.Count)
                                        End If
                                    Else
                                        Status.Text = MLS("STProcesProgrammed") & CStr(i) & "/" & CStr(HexLines.Items.Count)
                                    End If
                                Else
                                    ' skip not code lines
                                End If
                            Next
                            If Module_SetBSB() = False Then
                                Status.Text = MLS("STSetBSBFailed")
                                PrgMsg = MLS("STSetBSBFailed")
                            End If
                            If hex = True Then
                                ' Locking is attempted only when every record succeeded. If the
                                ' flash pointer step also failed, this message replaces its
                                ' message.
                                If Module_Lock() = False Then
                                    Status.Text = MLS("STLockFailed")
                                    PrgMsg = MLS("MBUnableLock")
                                End If
                            End If
                        Else
                            Status.Text = MLS("STFlashIsLocked")
                            PrgMsg = MLS("MBFlashIsLocked")
                        End If
                    Else
                        Status.Text = MLS("STUnableClearFlash")
                        PrgMsg = MLS("MBUnableClearFlash")
                    End If
                Else
                    Status.Text = MLS("STModuleCommErr")
                    PrgMsg = MLS("MBModuleCommErr")
                End If
            Else
                Status.Text = MLS("STModuleResetError")
                PrgMsg = MLS("MBModuleResetError")
            End If
            ' Called after success or any failure, so the module is put back in run mode whenever
            ' the port was open.
            Module_Reset(True)
        End If
        If PrgMsg.Length > 0 Then
            Delay(1)
            MessageBox.Show(PrgMsg)
        End If

        ' Cleared only after the message box closes, so controls stay disabled until the user
        ' acknowledges the result.
        IsProgramming = False : UpdateStatus()
    End Sub
#End Region
#Region "Serial Communication ComPorts Control "
    Private Sub RBCom1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBCom1.CheckedChanged
        ' Only the newly checked button sets the port; the unchecked one also raises
        ' CheckedChanged but changes nothing. UpdateStatus disables these buttons while the port
        ' is open.
        If RBCom1.Checked Then SerialPort.PortName = "COM1"
    End Sub

    Private Sub RBCom2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBCom2.CheckedChanged
        If RBCom2.Checked Then SerialPort.PortName = "COM2"
    End Sub

    Private Sub RBCom3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBCom3.CheckedChanged
        If RBCom3.Checked Then SerialPort.PortName = "COM3"
    End Sub

    Private Sub RBCom4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBCom4.CheckedChanged
        If RBCom4.Checked Then SerialPort.PortName = "COM4"
    End Sub

#End Region


#Region "Load Hex File"
    Private Sub FullFileName(ByVal RPath As String, ByVal FPath As String, ByVal FName As String)
        ' Joins root and path, adding a backslash only when the path part is non-empty. Root "R",
        ' path "P" and name "f.hex" give "RP\f.hex"; empty root and path give "\f.hex".
        _FullPath = RPath & FPath
        If FPath.Length > 0 Then _FullPath = _FullPath & "\"
        If _FullPath.Length = 0 Then _FullPath = "\"
        _FullFileName = _FullPath & FName
    End Sub
    Private Sub ButtonLoadHEX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLoadHEX.Click
        'Try begining path for file selection
        OpenFile.Files.FileExt = ".hex"
        ' If the saved folder cannot be set or reloaded, the dialog falls back to "\.." and
        ' _FullPath follows it.
        Try
            If _FullPath.Length > 0 Then
                OpenFile.SetPath = _FullPath
            End If
        Catch ex As Exception
            MessageBox.Show(MLS("CannotSetPath") & _FullPath)
            _FullPath = "\.." : OpenFile.SetPath = "\.."
        End Try
        Try
            OpenFile.Reload()
        Catch ex As Exception
            MessageBox.Show(MLS("CannotReloadPath") & _FullPath)
            _FullPath = "\.." : OpenFile.SetPath = "\.."
        End Try

        ' The button toggles. With a file loaded it only clears the list, and UpdateStatus then
        ' relabels it for loading; otherwise it opens the dialog.
        If (HexLines.Items.Count > 0) Then 'it will clear selected treenode
            While HexLines.Items.Count > 0
                HexLines.Items.RemoveAt(0)
            End While
        Else    'it will select treenode
            If OpenFile.ShowDialog = DialogResult.OK Then
                Try
                    _FileName = OpenFile.GetFileName
                    _Path = OpenFile.Files.GetPurePath(OpenFile.Files.GetPath)
                    _RootPath = OpenFile.Files.GetRootPath
                    FullFileName(_RootPath, _Path, _FileName)
                    Dim f As System.IO.StreamReader
                    f = New System.IO.StreamReader(_FullFileName)
                    ' Called once the new name parts are set, so they are saved before the lines
                    ' are read. The later call updates the buttons for the loaded lines.
                    UpdateStatus()
                    If HexLines.Items.Count > 0 Then HexLines.Items.Clear()
                    While f.EndOfStream = False
                        ' Every line is kept, including records other than data; IsLineCode
                        ' filters them at send time.
                        HexLines.Items.Add(f.ReadLine)
                    End While
                    f.Close()
                Catch ex As Exception
                    MessageBox.Show(MLS("CannotOpenFile") & _FullFileName)
                    _FullPath = "\.." : OpenFile.SetPath = "\.."
                End Try
            End If
        End If
        UpdateStatus()
    End Sub

    'Starts DelayTimer for dellay
    Private Sub DelayTimerStart(ByVal TimeInMs As Integer)
        ' Disabling first and enabling last restarts the interval from this call.
        DelayTimer.Enabled = False
        DelayTimer.Interval = TimeInMs
        IsTime = False
        DelayTimer.Enabled = True

    End Sub
    Private Function IsDelay()
        ' DoEvents lets the timer tick and other window messages run during the wait, which keeps
        ' the window responsive but also lets clicks arrive in the middle of an upload.
        Application.DoEvents()
        ' A window closed meanwhile has its timer stopped and disposed, so its close ends the wait.
        Return IsTime Or IsDisposed
    End Function

    Private Sub Delay(ByVal TimeInMs As Integer)
        DelayTimerStart(TimeInMs)
        While IsDelay() = False
        End While
        ' Stopping the timer keeps it from ticking again between delays.
        DelayTimer.Enabled = False
    End Sub
    'Tick homedler for delay timer 
    Private Sub DelayTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelayTimer.Tick
        IsTime = True
    End Sub
#End Region
#Region "UI Stuff"
    Private Sub CBClear_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBClear.CheckStateChanged
        ' Erase and lock choices change the send caption and are saved through UpdateStatus.
        UpdateStatus()
    End Sub

    Private Sub CBLock_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBLock.CheckStateChanged
        UpdateStatus()
    End Sub
#End Region
#Region "Program Config Story"
    Public Sub LoadSetup()
        ' Suppresses saving while the controls below are set.
        _InitProcesIsRunning = True

        Dim SessionKey As Microsoft.Win32.RegistryKey
        SessionKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\TELVATIX\\DalsaDex\\RD2Download\\1.0", True)
        ' A missing key is first created by StoreSetup from the current control states, so the
        ' read below normally finds a key.
        If SessionKey Is Nothing Then StoreSetup() Else SessionKey.Close()

        SessionKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\TELVATIX\\DalsaDex\\RD2Download\\1.0", True)
        If SessionKey IsNot Nothing Then

            Dim DataVersion As Integer = SessionKey.GetValue("Version", 1)

            MLS.SetLanguage = SessionKey.GetValue("Language", "E")
            ' Booleans were written by SetValue as text, and assigning the returned object to
            ' Checked converts it back; a missing value uses the default given.
            RBHWRMV3.Checked = SessionKey.GetValue("HWRMV3", True)
            RBHWOther.Checked = SessionKey.GetValue("HWOther", False)

            ' Each checked COM button sets SerialPort.PortName through its CheckedChanged handler.
            RBCom1.Checked = SessionKey.GetValue("Com1", True)
            RBCom2.Checked = SessionKey.GetValue("Com2", False)
            RBCom3.Checked = SessionKey.GetValue("Com3", False)
            RBCom4.Checked = SessionKey.GetValue("Com4", False)

            CBClear.Checked = SessionKey.GetValue("ClearFlash", True)
            CBLock.Checked = SessionKey.GetValue("LockFlash", True)
            _FileName = SessionKey.GetValue("HEXFileName", "")
            _Path = SessionKey.GetValue("HEXFilePath", "")
            _RootPath = SessionKey.GetValue("HEXFileRoot", "")

            SessionKey.Close()

        End If
        ' Rebuilds the full name and path from the restored parts, for the file dialog's start
        ' folder and the displayed name.
        FullFileName(_RootPath, _Path, _FileName)

        _InitProcesIsRunning = False

    End Sub

    Public Sub StoreSetup()

        Dim SessionKey As Microsoft.Win32.RegistryKey

        ' The key is opened writable, or created if missing, then closed and opened again, so the
        ' writes below use a writable handle either way.
        SessionKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\TELVATIX\\DalsaDex\\RD2Download\\1.0", True)
        If SessionKey Is Nothing Then
            SessionKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("SOFTWARE\\TELVATIX\\DalsaDex\\RD2Download\\1.0")
        End If
        SessionKey.Close()

        SessionKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\TELVATIX\\DalsaDex\\RD2Download\\1.0", True)
        If SessionKey IsNot Nothing Then

            ' Version is an Integer and is stored as a number; the Boolean values are stored as
            ' text.
            SessionKey.SetValue("Version", 1)
            SessionKey.SetValue("Language", MLS.GetLanguage)
            SessionKey.SetValue("HWRMV3", RBHWRMV3.Checked)
            SessionKey.SetValue("HWOther", RBHWOther.Checked)

            SessionKey.SetValue("Com1", RBCom1.Checked)
            SessionKey.SetValue("Com2", RBCom2.Checked)
            SessionKey.SetValue("Com3", RBCom3.Checked)
            SessionKey.SetValue("Com4", RBCom4.Checked)

            SessionKey.SetValue("ClearFlash", CBClear.Checked)
            SessionKey.SetValue("LockFlash", CBLock.Checked)
            SessionKey.SetValue("HEXFileName", _FileName)
            SessionKey.SetValue("HEXFilePath", _Path)
            SessionKey.SetValue("HEXFileRoot", _RootPath)
            SessionKey.Close()
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Hardware choice changes are saved through UpdateStatus and decide whether Module_Reset
    ''' drives the DTR line.
    ''' </summary>
    Private Sub RBHWRMV3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBHWRMV3.CheckedChanged
        UpdateStatus()
    End Sub

    Private Sub RBHWOther_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBHWOther.CheckedChanged
        UpdateStatus()
    End Sub
End Class
