''' <summary>
''' Keeps a table of user-interface strings in two languages, each row keyed by an upper-cased code,
''' and returns the text for the language currently selected. Append adds a row by pushing the code
''' and both texts onto three parallel lists, so position i in each list belongs to the same row.
''' The constructor sets the language to "E" and then loads every row. Both default indexers read
''' through MLS, which picks the list for the current language at call time. Lookups by code ignore
''' case because codes are stored and searched upper-cased.
''' </summary>
Public Class MultiLanguageStrings
    ''' <summary>
    ''' Selects the text list. Only "E" picks the first-language texts; any other character picks
    ''' the second list.
    ''' </summary>
    Private _Language As Char
    ''' <summary>
    ''' Holds the upper-cased codes. The position of a code here is the position of its texts in
    ''' _MLS_E and _MLS_S.
    ''' </summary>
    Private _MLS_Codes As New ArrayList
    Private _MLS_E As New ArrayList
    Private _MLS_S As New ArrayList


    ''' <summary>
    ''' Changing the language affects only later lookups; strings already read by callers keep their
    ''' old text.
    ''' </summary>
    Public WriteOnly Property SetLanguage() As Char
        Set(ByVal Value As Char)
            _Language = Value
        End Set
    End Property

    Public ReadOnly Property GetLanguage() As Char
        Get
            Return _Language
        End Get
    End Property


    ''' <summary>
    ''' Looks up a row by position, which follows the order of the Append calls. For example, index
    ''' 0 is "Close port" and index 1 is "Open port" when the language is "E". An index outside 0 to
    ''' Count-1 makes the ArrayList indexer throw ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property GetMLS(ByVal i As Integer) As String
        Get
            Return CStr(MLS(i))
        End Get
    End Property


    Default Public ReadOnly Property GetMLS(ByVal code As String) As String
        Get
            ' IndexOf returns the first match, so if a code is duplicated the earlier row wins. An
            ' unknown code gives -1 and the indexer throws ArgumentOutOfRangeException. A Nothing
            ' code throws on ToUpper. For example, "buttonopen" becomes "BUTTONOPEN", is found at
            ' position 1, and returns "Open port" under "E".
            Return CStr(MLS(_MLS_Codes.IndexOf(code.ToUpper)))
        End Get
    End Property

    Public ReadOnly Property MLS() As ArrayList
        Get
            ' The language is checked on every call, so switching it takes effect on the next
            ' lookup without rebuilding any list.
            If _Language = "E" Then
                Return _MLS_E
            Else
                Return _MLS_S
            End If
        End Get
    End Property

    ''' <summary>
    ''' Inserting at Count appends at the end. All three lists must grow together, so rows should
    ''' only be added through this method or codes and texts fall out of step.
    ''' </summary>
    Public Sub Append(ByVal sc As String, ByVal sa As String, ByVal ss As String)
        _MLS_Codes.Insert(_MLS_Codes.Count, sc.ToUpper)
        _MLS_E.Insert(_MLS_E.Count, sa)
        _MLS_S.Insert(_MLS_S.Count, ss)
    End Sub


    Public Sub New()
        ' Makes the first-language texts the default for a new instance.
        SetLanguage = "E"

        '#######################
        Append("ButtonClose", "Close port", "Zatvor Port")
        ' The order of the rows here fixes the positions used by the Integer indexer. Inserting or
        ' reordering a row shifts the index of every row after it.
        Append("ButtonOpen", "Open port", "Otvor Port")
        Append("ButtonSendDO", "DO !", "Vykovaj")
        Append("ButtonSendProgram", "PROGRAM!", "Programuj!")


        Append("ButtonLoadHEXClear", "Clear BUF", "Zruš HEX")
        Append("ButtonLoadHEXLoad", "LoadHEX", "Načítaj HEX")

        '#######################
        Append("STUnknownStatus", "Unknown status", "Neznámy stav")
        Append("MBUnableToOpenPort", "Unable to open port : ", "Nedá sa otvoriť port: ")

        '##################
        Append("STNoHardwareReset", "NO Hardware RESET", "Bez RESETu modulu")
        Append("STRMV3Reseting", "RMV3 RESETING...", "RMV3 RESETujem...")
        Append("STRMV3SetTo", "RMV3 SET TO ", "RMV3 nastavený na ")
        Append("STRMV3ResetError", "RMV3 RESET ERROR", "RMV3 chyba RESETu")
        Append("MBUnableToResetModule", "Unable to RESET module", "Neviem RESETnúť modul")

        '##################
        Append("STEstablishing", " Establishing", "Spájanie")
        Append("STEstablished", "RS232 established ", "RS232 spojazdnené ")
        Append("MBUnableEstablish", "Unable to ESTABLISH communication", "Neviem spojazniť komunikáciu")



        '#######################
        'PROGRAMMING ---------------
        'General
        Append("STFullFlashErasing", "FULL FLASH ERASING PROCES! WAIT...", "Mazanie celej FLASH pamäte! Čakaj...")
        Append("STBSB", "BSB setting process", "Nastavovanie BSB")
        Append("STBlankCheck", "Blank flash checking process", "Kontrolujem prázdnu Flash")
        Append("STLockStatus", "Lock status checking process", "Kontrolujem zamknutie Flash")
        Append("STLocking", "LOCKING PROCES! WAIT...", "Zamykám Flash! Čakaj...")
        'Programming
        Append("STERRORPrograming", " ERROR programming !", "Chyba programovania!")
        Append("STProcesProgramming", "Programming ", "Programujem ")
        ' Two codes may share the same text. Only the codes need to be unique for lookups by code
        ' to reach the intended row.
        Append("STProcesProgrammingRepeating", "Programming ", "Programujem ")
        Append("STProcesErrorProgrammed", "Error/Programmed ", "Chyba programovania!")
        Append("STProcesProgrammed", "Programmed ", "Naprogramované")

        Append("STSetBSBFailed", "Set BSB byte failed", "Nastavenie BSB bytu zlyhalo")
        Append("STLockFailed", "Lock flash error", "Chyba zámku Flash")
        Append("MBUnableLock", "Unable to lock flash in module", "Nie je možné zamknúť Flash")

        Append("STFlashIsLocked", "FLASH is LOCKED! Use Clear command.", "FLASH je zamknutá! Použi povel Clear")
        Append("MBFlashIsLocked", "FLASH is LOCKED! Use Clear flash command programming methode.", "FLASH je zamknutá! Použi povel Clear programovaciu metódu")
        Append("STUnableClearFlash", "Unable CLEAR flash", "Nie je možné vymazať Flash")
        Append("MBUnableClearFlash", "Unable CLEAR flash module memory", "Nie je možné vymazať Flash pamäť")

        Append("STModuleCommErr", "Module comm err", "Chyba portu RS232")
        Append("MBModuleCommErr", "Unable establish communication with module", "Nie je možné komunikovať s modulom")
        Append("STModuleResetError", "Module RST err", "Chyba RESETu")
        Append("MBModuleResetError", "Unable RESET module to PROGRAMMING mode", "Nie je možné nastaviť modul do programovania")

        Append("MBErrorDuringProgramming", "ERROR DURING PROGRAMMING.", "Chyba počas programovania")
        Append("MBProgrammingIsDone", "PROGRAM PROCES IS DONE - OK", "Programovanie ukončené - OK")

        Append("FSLimitExceeded", "___LIMIT EXCEEDED___", "___LIMIT Prekročený___")
        '#######################
        '#######################
        '#######################
        '#######################

        Append("ButtonOpenDir", "OpenDir", "OtvorAdr")
        Append("ButtonLoadHex", "LoadHex", "NačítajHex")
        Append("ButtonContinue", "CONTINUE", "Pokračuj")
        Append("FormOpenHex", "Open HEX file", "Otvor HEX súbor")

        'FOMRS
        Append("Form", "RD2Flash V1.0", "RD2Flash V1.0")
        Append("FormAD", "TELVATIX", "TELVATIX")

        'CHEXKBOXES + ajto co to je
        Append("CBClear", "CLEAR FLASH", "Vymaž FLASH")
        Append("CBLock", "LOCK FLASH", "Zamkni FLASH")

        Append("LDalsadex", "Developed by DalsaDex (www.dalsadex.sk)", "DalsaDex (www.dalsadex.sk)")


        'LABELS
        Append("LHexBuffer", "HEX data buffer", "HEX data buffer")
        Append("LComPort", "RS232 port", "RS232 port")
        Append("LHW", "HW module", "HW modul")
        Append("RBHWRMV3", "RMV3", "RMV3")
        Append("RBHWOther", "Other", "Iný")
        Append("LRD2", "51xD2 MCU Flash software upload", " Programovanie 51xD2 MCU")


        Append("CannotSetPath", "Cannot set path : ", " Neviem nastaviť cestu : ")
        Append("CannotReloadPath", "Cannot reload path : ", " Neviem nájsť cestu : ")
        Append("CannotOpenFile", "Cannot load file : ", " Neviem otvoriť súbor : ")

    End Sub
End Class
