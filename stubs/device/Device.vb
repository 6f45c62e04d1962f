' Stand-in for the preselector, a USB serial device: a console program joined to a pseudo-terminal
' by socat (see ../device.sh). It registers its port where Windows records a USB serial device's
' port, logs each command it receives, and answers from its own state: the CAT text commands, the
' table writer's page protocol after PRG; and the bootloader's after RPG;, both on one memory.
Imports System.IO
Imports Microsoft.Win32

Module Device
    Dim input As Stream = Console.OpenStandardInput()
    Dim output As Stream = Console.OpenStandardOutput()
    Dim dir As String
    Dim mem(&HFFFF) As Byte
    Dim fa As Long = 7100000, cp As Integer = 250, bn As Integer = 0, ra As Integer = 0
    Dim pa As Integer = 0, an As Integer = 1, cs As Integer = 2, i2c As String = "5"

    ' Arguments: the port name the program will find, and a folder for commands.log, memory.bin
    ' and the flag files ptt (transmitting while it exists) and faulty (a bad memory cell while it
    ' exists).
    Sub Main(args As String())
        dir = args(1)
        Directory.CreateDirectory(dir)
        Using k As RegistryKey = Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Enum\USB\VID_6017&PID_262A\stand-in\Device Parameters")
            k.SetValue("PortName", args(0))
        End Using
        For i As Integer = 0 To mem.Length - 1
            mem(i) = &HFF
        Next
        Dim cmd As String = ""
        Do
            Dim b As Integer = input.ReadByte()
            If b < 0 Then Exit Do
            If b = AscW(";"c) Then
                answer(cmd.ToUpperInvariant())
                cmd = ""
            ElseIf b >= 32 Then
                cmd &= ChrW(b)
            End If
        Loop
    End Sub

    Sub log(s As String)
        File.AppendAllText(Path.Combine(dir, "commands.log"), s & vbLf)
    End Sub

    Sub send(ParamArray b As Byte())
        output.Write(b, 0, b.Length)
        output.Flush()
    End Sub

    Sub say(s As String)
        send(Text.Encoding.ASCII.GetBytes(s & ";"))
    End Sub

    Function readByte() As Byte
        Dim b As Integer = input.ReadByte()
        If b < 0 Then End
        Return CByte(b)
    End Function

    Function readAddress() As Integer
        Dim a As Integer = 0
        For i As Integer = 1 To 3
            a = (a << 8) Or readByte()
        Next
        Return a And &HFFFF
    End Function

    ' A two-letter command with digits sets its value; alone it asks for it.
    Sub answer(cmd As String)
        log(cmd & ";")
        Dim name As String = If(cmd.Length >= 2, cmd.Substring(0, 2), cmd)
        Dim arg As String = If(cmd.Length > 2, cmd.Substring(2), "")
        Dim n As Long
        Dim isSet As Boolean = Long.TryParse(arg, n)
        Select Case If(cmd.Length > 3, cmd.Substring(0, 3), cmd)
            Case "PTT" : say(If(File.Exists(Path.Combine(dir, "ptt")), "PTT1", "PTT0")) : Return
            Case "PRG" : tables() : Return
            Case "RPG" : bootloader() : Return
            Case "I2C"
                If arg.Length > 1 Then i2c = arg.Substring(1) Else say("I2C" & i2c)
                Return
        End Select
        Select Case name
            Case "FA" : If isSet Then fa = n Else say("FA" & fa.ToString("00000000000"))
            Case "CP" : If isSet Then cp = CInt(n) Else say("CP" & cp.ToString("000"))
            Case "BN" : If isSet Then bn = CInt(n) Else say("BN" & bn)
            Case "RA" : If isSet Then ra = CInt(n) Else say("RA" & ra.ToString("00"))
            Case "PA" : If isSet Then pa = CInt(n) Else say("PA" & pa)
            Case "AN" : If isSet Then an = CInt(n) Else say("AN" & an)
            Case "CS" : If isSet Then cs = CInt(n) Else say("CS" & cs.ToString("00"))
            Case "BU" : bn = Math.Min(6, bn + 1)
            Case "BD" : bn = Math.Max(0, bn - 1)
        End Select
    End Sub

    Sub saveMemory()
        File.WriteAllBytes(Path.Combine(dir, "memory.bin"), mem)
    End Sub

    ' Stores the next 64 bytes received from address a on; a bad cell keeps the second one's lowest
    ' bit flipped.
    Sub takeBlock(a As Integer)
        For i As Integer = 0 To 63
            mem((a + i) And &HFFFF) = readByte()
        Next
        If File.Exists(Path.Combine(dir, "faulty")) Then mem((a + 1) And &HFFFF) = mem((a + 1) And &HFFFF) Xor CByte(1)
    End Sub

    ' Answers the two bytes stored at address a.
    Sub sendWord(a As Integer)
        send(mem(a), mem((a + 1) And &HFFFF))
    End Sub

    ' The table writer: 2 + address sets it (answer 2), 3 + address takes 64 bytes (answer 33),
    ' 1 + address answers the two bytes there, 12 ends.
    Sub tables()
        Do
            Dim c As Byte = readByte()
            Select Case c
                Case 1
                    Dim a As Integer = readAddress()
                    sendWord(a)
                Case 2
                    readAddress()
                    send(2)
                Case 3
                    Dim a As Integer = readAddress()
                    takeBlock(a)
                    send(33)
                Case 12
                    saveMemory()
                    log("end of tables")
                    Return
            End Select
        Loop
    End Sub

    ' The bootloader: answers 10, takes 0x17, then address + command: 8 erases 64 bytes
    ' (answer 2), 9 takes 64 bytes (answer 0x21), 7 answers the two bytes there, 0x14 ends.
    Sub bootloader()
        send(10)
        If readByte() <> &H17 Then Return
        Do
            Dim a As Integer = readAddress()
            Select Case readByte()
                Case 8
                    For i As Integer = 0 To 63
                        mem((a + i) And &HFFFF) = &HFF
                    Next
                    send(2)
                Case 9
                    takeBlock(a)
                    send(&H21)
                Case 7
                    sendWord(a)
                Case &H14
                    saveMemory()
                    log("end of update")
                    Return
            End Select
        Loop
    End Sub
End Module
