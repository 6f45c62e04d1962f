Imports System.Threading
''' <summary>
''' Every command goes through the shared sCmd field, so calls must not overlap.
''' </summary>
Public Class CAT
    Private rs As USB
    Private sCmd As String
    Private frm As Form1

    Private Shared ultCmd As String
    Private Shared bUltCmdIgual As Boolean = False

    Private cmdEnCurso As String

    ''' <summary>
    ''' Created signaled so the first sendCmd or getCmd can take it at once.
    ''' </summary>
    Private autoCat As New AutoResetEvent(True) '->thread 1 --> autocat deja iniciado el canal por si hubiera algún envio

    Public Shared verifyLastCmd As Boolean = True
    Public Shared omitCmd As Boolean = False '->si es True, salta la ejecución del comando (p.ej. para "AN2" en FTXR)
    Public Shared bPTTactive As Boolean = False

    Public Sub New(rs As USB, frm As Form1)
        Me.rs = rs
        Me.frm = frm
        ' "zzz" is never a real command, so the first command sent is never treated as a repeat.
        ultCmd = "zzz"
    End Sub

    '''' <summary>
    '''' Envía un comando de texto y, si es una consulta, muestra en pantalla la respuesta
    '''' </summary>
    '''' <param name="CATcmd">un comando enviado por cat, para mostrar su salida (p.ej. FA;)</param>
    Public Sub sendStringCmd(ByRef CATcmd As String, Optional bNoMsg As Boolean = False)
        Try
            Dim cmds() As String = {"FA", "CP", "RA", "PA", "BN", "AN"}
            ' Input is normalised to upper case with a trailing ";". Example: "fa7100000" becomes
            ' "FA7100000;" and calls FA(7100000).
            If Len(CATcmd) > 1 Then
                If Mid(CATcmd, Len(CATcmd)) <> ";" Then CATcmd = CATcmd & ";"
                CATcmd = UCase(CATcmd)
                Dim commCmd As String = Mid(CATcmd, 1, Len(CATcmd) - 1)    'le quito el ;
                Dim ind As Integer = Array.IndexOf(cmds, Mid(commCmd, 1, 2))
                ' Length 3 means a bare two-letter query such as "FA;". The caller's string is
                ' replaced by the answer.
                If (ind >= 0) AndAlso (Len(CATcmd) = 3) Then '>hago un QRY
                    Dim res As String = ""
                    Select Case ind
                        Case 0
                            res = FA()
                        Case 1
                            res = CP()
                        Case 2
                            res = RA()
                        Case 3
                            res = PA()
                        Case 4
                            res = BN()
                        Case 5
                            res = AN()
                    End Select
                    CATcmd = res
                    MsgBox("Response: " & res, MsgBoxStyle.Information, "CAT command")
                ElseIf ind >= 0 Then    '>hago un SET
                    Dim number As Integer = 0
                    ' A SET needs digits after the two letters. Anything that does not parse is
                    ' ignored.
                    If (Len(commCmd) > 2) AndAlso (Integer.TryParse(Mid(commCmd, 3), number)) Then      'envio SET
                        Select Case ind
                            Case 0
                                FA(number)
                            Case 1
                                CP(number)
                            Case 2
                                ' Typed in dB as the device answers it: "RA12" is index 2.
                                RA(number \ 6)
                            Case 3
                                PA(number)
                            Case 4
                                BN(number)
                            Case 5
                                ' Typed as the antenna's number: "AN1" is index 0.
                                AN(number - 1)
                        End Select
                    End If
                Else    '>puede ser BU;/BD;
                    ' BU and BD only match exactly, with no value after them.
                    Dim cmd2() As String = {"BU", "BD"}
                    ind = Array.IndexOf(cmd2, commCmd)
                    If ind = 0 Then
                        BU()
                    ElseIf ind = 1 Then
                        BD()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub PRG()
        ' Only sent on a serial connection. Client mode alone does not allow it.
        If Form1.bIsConnected = False Then Exit Sub
        sCmd = "PRG"
        sendCmd()
        sendCmdEnd()
    End Sub
    Public Sub RPG()
        If Form1.bIsConnected = False Then Exit Sub
        sCmd = "RPG"
        sendCmd()
        sendCmdEnd()
    End Sub
    Public Sub BU()
        If Form1.bIsConnected = False Then Exit Sub
        sCmd = "BU"
        sendCmd()
        sendCmdEnd()
    End Sub
    Public Sub BD()
        If Form1.bIsConnected = False Then Exit Sub
        sCmd = "BD"
        sendCmd()
        sendCmdEnd()
    End Sub

    Public Function xrj(Optional numPTT As Integer = -1) As String
        sCmd = "xr"
        If (Form1.bIsConnected = False) AndAlso (Form1.bCli = False) Then Return ""
        ' Forces the send even when the same command was sent last, so every poll reaches the
        ' device.
        verifyLastCmd = False
        sendCmd()
        sendCmdEnd()
        ' PTT mode returns only the last answer in the reply.
        Dim res As String = getCmd(True)
        Return res
    End Function

    Public Function I2CAddress(Optional sNewI2CAddr As String = " ") As String
        Dim res As String = ""
        Try
            If (Form1.bIsConnected = False) AndAlso (Form1.bCli = False) Then Return ""

            sCmd = "I2C"
            ' The default " " sorts below "0", so it queries. A value starting with "0" is also
            ' treated as a query.
            If (Len(sNewI2CAddr) <> 0) AndAlso (sNewI2CAddr(0) > "0") Then  'envio SET
                sCmd &= sNewI2CAddr
            End If
            sendCmd()
            sendCmdEnd()
            If (Len(sNewI2CAddr) <> 0) AndAlso (sNewI2CAddr(0) > "0") Then Return res       'no espero res
            ' Gives the device time to answer before reading.
            Thread.Sleep(250)   '-> pongo 250 para darle más sync y retardo a la transm '-> lo pongo x miedo a linux que es más lento (o a q se mezcle)
            res = getCmd()
        Catch ex As Exception
        End Try
        Return res
    End Function

    Public Function PTT() As String
        If (Form1.bIsConnected = False) AndAlso (Form1.bCli = False) Then Return ""
        sCmd = "PTT"
        If sendCmd() = False Then
            getCmd()
            Return ""
        End If

        Dim sAckPTTcat As String = ""
        Dim sPTTcatActual As String = ""
        For i As Integer = 0 To 0
            sPTTcatActual = getCmd(True)
            If sPTTcatActual = "" Then Exit For
            sAckPTTcat = sPTTcatActual  '->recojo el último comando, el q me interesa
        Next

        Return sAckPTTcat
    End Function

    Public Function AN(Optional Ant_1_or_2 As Integer = -1) As String       'saco el estado de una antena (1 o 2)
        If (Form1.bIsConnected = False) AndAlso (Form1.bCli = False) Then Return ""
        If (Ant_1_or_2 = -1) Then                   'comando de petición
            sCmd = "AN"
        Else                    '->AN1 o AN2
            ' The antenna index is zero-based: 0 sends "AN1", 1 sends "AN2".
            sCmd = String.Format("AN{0}", Ant_1_or_2 + 1)
        End If

        sendCmd()
        sendCmdEnd()
        If (Ant_1_or_2 > -1) Then Return -1            'no espero res

        Dim res As String
        For i As Integer = 0 To 3   '-> 4 x 50ms para darle más sync, retardo a la transm y al Rx
            Thread.Sleep(50)
        Next
        res = getCmd()

        Dim bError As Boolean = False
        Select Case res
            Case "AN1;"
            Case "AN2;"
            Case Else
                bError = True
        End Select

        If bError Then MsgBox("Error. Received message for antenna=" & res)

        Return res
    End Function

    Public Function CS(Optional newStepValue As Integer = -1) As String     'saco el estado step A/B, o en el futuro el tipo de step F (fast)/S(slow)
        If (Form1.bIsConnected = False) AndAlso (Form1.bCli = False) Then Return ""
        sCmd = "CS"
        If newStepValue > -1 Then
            ' Two digits: 3 sends "CS03".
            sCmd &= String.Format("{0:00}", newStepValue)
        End If
        sendCmd()
        sendCmdEnd()
        If (newStepValue > -1) Then Return ""            'no espero res

        Dim res As String
        For i As Integer = 0 To 3   '-> 4 x 50ms para darle más sync, retardo a la transm y al Rx
            Thread.Sleep(50)
        Next
        res = getCmd()

        Dim bError As Boolean = False
        Select Case Left(res, 2)
            Case "CS"
            Case Else
                bError = True
        End Select

        If bError Then MsgBox("Error. Received message for capacity=" & res)

        Return res
    End Function

    Public Function CP(Optional newCapacityValue As Integer = -1) As String     'saco la capacidad d los 8 tanques
        If (Form1.bIsConnected = False) AndAlso (Form1.bCli = False) Then Return ""
        sCmd = "CP"
        If newCapacityValue > -1 Then
            ' Three digits: 45 sends "CP045".
            sCmd &= String.Format("{0:000}", newCapacityValue)
        End If
        sendCmd()
        sendCmdEnd()
        Dim res As String = ""
        If newCapacityValue > -1 Then
            Return ""
        End If

        For i As Integer = 0 To 3   '-> 4 x 50ms para darle más sync, retardo a la transm y al Rx
            Thread.Sleep(50)
        Next
        res = getCmd()

        Dim bError As Boolean = False
        Select Case Left(res, 2)
            Case "CP"
            Case Else
                bError = True
        End Select

        If bError Then MsgBox("Error. Received message for capacity=" & res)

        Return res
    End Function

    Public Function BN(Optional newBand As Integer = -1) As String    'saco la banda actual
        If (Form1.bIsConnected = False) AndAlso (Form1.bCli = False) Then Return ""
        Dim bError As Boolean = False
        sCmd = "BN"
        If (newBand > -1) Then
            sCmd &= newBand.ToString
        End If
        sendCmd()
        sendCmdEnd()
        If (newBand > -1) Then Return "" 'no espero res
        Dim res As String
        For i As Integer = 0 To 3   '-> 4 x 50ms para darle más sync, retardo a la transm y al Rx
            Thread.Sleep(50)
        Next
        res = getCmd()
        Return res
    End Function

    Public Sub FR(fr As Integer)
        If (Form1.bIsConnected = False) AndAlso (Form1.bCli = False) Then Exit Sub
        ' Eleven digits: 7100000 sends "FA00007100000".
        sCmd = String.Format("FA{0:00000000000}", fr)
        sendCmd()
        sendCmdEnd()
        getCmd()
    End Sub

    Public Function FA(Optional fr As Double = -1) As String 'si entra, es una petición para saber de la que no me he enterado por serial con ENTER
        If (Form1.bIsConnected = False) AndAlso (Form1.bCli = False) Then Return ""       'OJO!
        sCmd = "FA"
        If (fr > -1) Then
            ' The Double is formatted as an integer, so a fractional value is rounded.
            sCmd &= String.Format("{0:00000000000}", fr)
        End If
        sendCmd()
        sendCmdEnd()
        If (fr > -1) Then Return "" 'no espero res

        Dim res As String
        For i As Integer = 0 To 3   '-> 4 x 50ms para darle más sync, retardo a la transm y al Rx
            Thread.Sleep(50)
        Next
        res = getCmd()

        Dim bError As Boolean = False
        Select Case Left(res, 2)
            Case "FA"
                If Not (Integer.TryParse(Mid(res, 3, 11), fr)) Then bError = True
            Case Else
                bError = True
        End Select

        If bError Then MsgBox("Error. Received message for Frequency (FA)=" & res)

        Return res
    End Function

    Public Function PA(Optional OFF_ON As Integer = -1) As String
        If (Form1.bIsConnected = False) AndAlso (Form1.bCli = False) Then Return ""       'OJO!
        If OFF_ON = -1 Then                   'comando de petición
            sCmd = "PA"
        Else                    '->PA0 o PA1
            sCmd = String.Format("PA{0}", OFF_ON)
        End If
        sendCmd()
        sendCmdEnd()
        If (OFF_ON > -1) Then Return -1            'no espero res

        Dim res As String
        For i As Integer = 0 To 3   '-> 4 x 50ms para darle más sync, retardo a la transm y al Rx
            Thread.Sleep(50)
        Next
        res = getCmd()

        Dim bError As Boolean = False
        Select Case res
            Case "PA0;"
            Case "PA1;"
            Case Else
                bError = True
        End Select

        If bError Then MsgBox("Error. Received message for amplifier=" & res)

        Return res
    End Function

    Public Function RA(Optional att As Integer = -1) As String
        If (Form1.bIsConnected = False) AndAlso (Form1.bCli = False) Then Return ""
        Dim valATT As Integer
        ' Index 0 to 3 maps to 0, 6, 12 or 18. For example, 1 sends "RA06".
        Select Case att
            Case 0
                valATT = 0
            Case 1
                valATT = 6
            Case 2
                valATT = 12
            Case 3
                valATT = 18
            Case -1             'pido el valor
            Case Else           'valor no válido
                MsgBox("Error. Attenuator value=" & att.ToString)
                Return ""
        End Select

        If att = -1 Then
            sCmd = "RA"
        Else
            sCmd = String.Format("RA{0:00}", valATT)
        End If
        sendCmd()
        sendCmdEnd()
        If (att > -1) Then Return ""                       'salgo xq no he pdo get el val

        Dim res As String
        For i As Integer = 0 To 3   '-> 4 x 50ms para darle más sync, retardo a la transm y al Rx
            Thread.Sleep(50)
        Next
        res = getCmd()

        Dim bError As Boolean = False
        Select Case res
            Case "RA00;"
            Case "RA06;"
            Case "RA12;"
            Case "RA18;"
            Case Else
                bError = True
        End Select

        If bError Then MsgBox("Error. Received message for attenuator=" & res)

        Return res
    End Function

    ''' <summary>
    ''' Lock order with getCmd on autoCat: take it, release it so getCmd can drain the echo, take it
    ''' again for the write, and release it in Finally. Without the middle Set, getCmd would fail
    ''' its 10 ms wait and leave the echo unread. Every early exit returns False.
    ''' </summary>
    Public Function sendCmd() As Boolean
        Dim bStat As Boolean = True
        Static iCurBand As Integer = -1

        ' One-shot skip: the flag clears itself, so only the next command is dropped.
        If (omitCmd) Then
            omitCmd = False
            Exit Function
        End If

        Dim bIsPTT As Boolean = False
        If (LCase(sCmd) = "ptt") Then bIsPTT = True

        If verifyLastCmd Then
            If LCase(sCmd) = "ptt" Then
                If frm.cli Is Nothing = False Then 'bloqueo PTT en Cliente
                    Exit Function
                End If
            ElseIf (ultCmd = sCmd) AndAlso (Form1.state IsNot Nothing) AndAlso (iCurBand = Form1.state.cur_iBand) Then
                bUltCmdIgual = True         'si ya existe el último comando (sin ENTER), paso de enviarlo
                Exit Function
            Else
                ultCmd = sCmd
            End If
        Else
            ultCmd = sCmd
            iCurBand = Form1.state.cur_iBand
            verifyLastCmd = True
        End If

        Try
            autoCat.WaitOne()
            ' The terminator is added after the repeat check, so ultCmd holds the command without
            ' ";".
            If Len(sCmd) Then
                If sCmd(Len(sCmd) - 1) <> ";" Then sCmd &= ";"
            End If

            bUltCmdIgual = False
            ' In client mode the command goes only to the remote client, and nothing is read back
            ' here. A client exception is rethrown and shown by the outer Catch.
            If Form1.bCli Then
                If frm.cli Is Nothing = False Then
                    Try
                        frm.cli.sendCmd(sCmd)
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
                Return bStat
            End If

            Dim bSended As Boolean = False

            autoCat.Set()       '->thread 1 --> sino no puedo leer

            getCmd(bIsPTT, False)      '->para el eco
            autoCat.WaitOne()   '->otra vez para sacar
            Try
                Dim Buffer() As Byte = System.Text.Encoding.ASCII.GetBytes(sCmd)
                If rs Is Nothing = False Then
                    rs.Write(Buffer)
                    bSended = True
                End If
            Catch ex As Exception
            End Try

            If bSended = False Then
                bStat = False
                ' A failed PTT write returns False without disconnecting, and PTT() then drains
                ' any pending reply. Any other failed write disconnects.
                If UCase(sCmd) = "PTT;" Then Return bStat      ':( PTTrx

                Form1.desconectarDummy2()
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            autoCat.Set()
        End Try
        Return bStat
    End Function

    Public Sub sendCmdEnd()
    End Sub

    '''' <summary>
    '''' Recuperamos la respuesta al comando enviado.
    '''' </summary>
    '''' <returns> Texto con la respuesta</returns>
    Public Function getCmd(Optional bIsPTT As Boolean = False, Optional setAutoCat As Boolean = True) As String
        Dim s(0) As Byte
        Dim r As String = ""
        Static sAux As String = ""
        Static sPTTrx As String = ""

        ' Waits 10 ms at most. If sendCmd holds autoCat, this returns "" instead of blocking.
        If autoCat.WaitOne(10) = False Then Return r    '->thread 2 --> espero por autocat - no me quedo bloqueado, salir
        Try
            Dim bytes As Integer
            ' Reads one byte at a time, at most 45 bytes per call, and stops at the first read
            ' that returns nothing.
            For j As Integer = 1 To 45                  '-> saco texto carácter a carácter hasta que no haya más o hasta 45
                If rs.ErrMsg.Length Then
                End If
                ReDim s(0)
                bytes = rs.Read(s)
                If (bytes) Then
                    r &= System.Text.Encoding.ASCII.GetString(s, 0, bytes)
                Else
                    Exit For
                End If
                If r = "" Then Exit For
            Next
        Catch ex As Exception
        End Try

        Try
            If Len(r) Then
                r = UCase(r)
            Else
                Return r
            End If
            ' Example: "FA00007100000;PTT1;" splits into "FA00007100000", "PTT1" and "". Only the
            ' first is kept in sAux.
            Dim v() As String = Split(r, ";")
            For j As Integer = 0 To v.Length - 1
                If Mid(UCase(v(j)), 1, 2) <> "PT" Then      '->ignoro las respuestas de xr
                    ' sAux is static, so answers gathered during PTT or echo reads are returned by
                    ' the next non-PTT call.
                    If Len(v(j)) Then sAux &= (v(j) & ";")   '->concateno
                End If
            Next

            If bIsPTT Then              '->separo comandos envueltos (p.ej. ACK de acción y respuesta de rxPTT) - para bien o para mal, solo para PTT
                ' A reply ending in ";" leaves an empty last piece, so the one before it is taken.
                ' In the example above that gives "PTT1;".
                If v.Length AndAlso Len(v(v.Length - 1)) Then         'la última la llevo, en el caso de q termine en un ";" (si no, la resta)
                    r = v(v.Length - 1) & ";"
                ElseIf v.Length > 1 Then
                    r = v(v.Length - 2) & ";"
                End If
                If UCase(r) = "PTT1;" Then
                    bPTTactive = True                   '->a ver si traigo aq los comandos x PTT
                    ' Traces only on a state change, not on every repeated PTT answer.
                    If sPTTrx <> r Then
                        sPTTrx = r
                        Trace.WriteLine("PTT active")
                    End If
                ElseIf UCase(r) = "PTT0;" Then
                    bPTTactive = False
                    If sPTTrx <> r Then
                        sPTTrx = r
                        Trace.WriteLine("PTT off")
                    End If
                End If
            Else
                ' Returns everything gathered since the last non-PTT read, not just the current
                ' reply.
                r = sAux
                sAux = ""
            End If
        Catch ex As Exception
        Finally
            autoCat.Set()
        End Try

        Return r
    End Function

End Class
