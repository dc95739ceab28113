' Stand-in for the RD2 module (a device): the 51xD2 serial boot loader at the far end of the
' RS-232 cable, for tests and tries without the hardware. run-with-module.sh starts it on its end
' of a pseudo-terminal pair; modemlines.c plays the cable's modem lines and the RMV3 reset circuit.
'
' Only in PROGRAM mode (the file "mode" in the folder) does the boot loader answer: each "U"
' between records is echoed, and each Intel HEX record (":" up to CR or LF) is answered with the
' record itself, one status character and CR LF: "." accepted, "L" for the lock query on a locked
' flash, "X" for a record it refuses. It keeps a 64 KiB flash image, the lock and the BSB, and
' after each change writes the image to "flash.bin" and the lock and BSB to "state" in the folder.
Imports System.IO
Imports System.Text

Module BootLoader
    Private ReadOnly Flash(&HFFFF) As Byte
    Private Locked As Boolean
    Private Bsb As Byte = &HFF
    Private Folder As String

    ''' <summary>Arguments: the module's end of the cable and the folder shared with the cable.</summary>
    Sub Main(ByVal args As String())
        Folder = args(1)
        Erase_()
        Using input As New FileStream(args(0), FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1),
              output As New FileStream(args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
            Dim record As New StringBuilder
            Dim inRecord As Boolean = False
            Do
                Dim b As Integer = input.ReadByte()
                If b < 0 Then Exit Do
                ' In RUN the module runs its own firmware, which does not answer the boot protocol.
                If Not File.Exists(Path.Combine(Folder, "mode")) Then Continue Do
                Dim c As Char = ChrW(b)
                If c = ":"c Then
                    record.Clear()
                    inRecord = True
                End If
                If Not inRecord Then
                    If c = "U"c Then Send(output, "U")
                ElseIf c = vbCr OrElse c = vbLf Then
                    inRecord = False
                    Send(output, record.ToString() & Answer(record.ToString()) & vbCrLf)
                Else
                    record.Append(c)
                End If
            Loop
        End Using
    End Sub

    Private Sub Send(ByVal output As Stream, ByVal text As String)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(text)
        output.Write(bytes, 0, bytes.Length)
        output.Flush()
    End Sub

    ''' <summary>Carries out one record and gives its status character.</summary>
    Private Function Answer(ByVal line As String) As String
        Dim bytes((line.Length - 1) \ 2 - 1) As Byte
        Dim sum As Integer = 0
        If line.Length Mod 2 = 0 OrElse bytes.Length < 5 Then Return "X"
        For i As Integer = 0 To bytes.Length - 1
            If Not Byte.TryParse(line.Substring(1 + 2 * i, 2), Globalization.NumberStyles.HexNumber, Nothing, bytes(i)) Then Return "X"
            sum += bytes(i)
        Next
        If bytes(0) <> bytes.Length - 5 OrElse sum Mod 256 <> 0 Then Return "X"
        Dim count As Integer = bytes(0)
        Dim address As Integer = bytes(1) * 256 + bytes(2)
        Dim data(count - 1) As Byte
        Array.Copy(bytes, 4, data, 0, count)
        Select Case bytes(3)
            Case 0 ' data: written at its address
                For i As Integer = 0 To count - 1
                    Flash((address + i) And &HFFFF) = data(i)
                Next
                Save()
            Case 3 ' write functions
                If count = 1 AndAlso data(0) = 7 Then
                    Erase_()
                ElseIf count = 2 AndAlso data(0) = 5 AndAlso data(1) = 1 Then
                    Locked = True
                    Save()
                ElseIf count = 3 AndAlso data(0) = 6 AndAlso data(1) = 0 Then
                    Bsb = data(2)
                    Save()
                End If
            Case 4 ' display and check functions; the one ending in 00 asks for the lock
                If count > 0 AndAlso data(count - 1) = 0 AndAlso Locked Then Return "L"
        End Select
        Return "."
    End Function

    ''' <summary>Full chip erase: every byte FF, and the lock is lifted.</summary>
    Private Sub Erase_()
        For i As Integer = 0 To Flash.Length - 1
            Flash(i) = &HFF
        Next
        Locked = False
        Save()
    End Sub

    Private Sub Save()
        File.WriteAllBytes(Path.Combine(Folder, "flash.bin"), Flash)
        File.WriteAllText(Path.Combine(Folder, "state"), If(Locked, "LOCKED", "UNLOCKED") & vbLf & "BSB=" & Bsb.ToString("X2") & vbLf)
    End Sub
End Module
