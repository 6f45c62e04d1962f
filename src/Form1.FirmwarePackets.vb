' Writes a hex image to a target's flash over the `usb` link, one 64-byte page at a time, and
' handles two small form chores: turning the visible controls on or off and opening a chosen file.
' `grabaPaquetes2` takes its range and mode from a `grabapack`, reads bytes from the rows of
' `ds.Tables(0)` or from the space-separated `datos` string, and packs them into the `save`
' buffer. In reprogramming mode it then sends each page: a 3-byte address, a command byte, the
' page itself, and a 2-byte read-back check for each address. The method returns to the `LOOP1`
' label until the address reaches &H8000. A progress form and a text log (`buf`) are shared by
' every step, and both are closed and flushed in `Finally`.
Imports System.IO 'para io, ports, trayectorias
Imports System.Threading
Imports System.Threading.Thread
Imports System.Management 'Para encontrar puerto USB CDC de arduino
Imports System.Text
Imports System.Runtime.InteropServices 'Para marshal.ptrtostringuni
Imports Microsoft.VisualBasic.VBMath 'para usar randomize y rnd()
Imports System.ComponentModel
Imports System.Globalization
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Init"
#Region "Funciones prestadas de comun"

    ' Escribe paquetes a la memoria FLASH del target
    Public Function grabaPaquetes2(params As grabapack) As Boolean
        '10000 caracteres para precaución.
        Dim buf As New StringBuilder(10000)
        Dim auxret As Boolean = False
        Dim reprog As progress 'Form para mostrar progreso
        Dim ini As String, fin As String, datos As String
        Dim esEEPROM As Boolean, REPROGRAMAR As Boolean
        Dim rdwr As Integer
        ' The fields are copied into locals because the code below changes `ini`, `fin` and the
        ' other values freely; only `params.resultado` is written back to the caller.
        With params
            ini = .ini
            fin = .fin
            datos = .datos
            esEEPROM = .esEEPROM
            REPROGRAMAR = .REPROGRAMAR
            rdwr = .rdwr
        End With
        ' `Timer1` is stopped before any USB traffic starts, and this method does not start it
        ' again.
        Timer1.[Stop]()
        reprog = New progress()
        reprog.Show()
        Const maxdatos = 200000
        ' `save` holds up to maxdatos+1 bytes and `cSave` is the next free index in it; once a
        ' frame is built, the array is trimmed to the bytes actually used.
        Dim save(maxdatos) As Byte, dowload(-1) As Byte
        Dim cSave, ct, ct0, cm, cmi, cr, lsave, dirini, dirfin, resp2, ch, ci, tlog, cs, pmax As Integer
        Dim dirl, dird, dis, col, d As Integer

        Try
            ' Modes below 100 need either a loaded hex table or an inline `datos` string as the
            ' source of bytes.
            If rdwr < 100 And ds.Tables.Count = 0 And datos = "" Then
                MsgBox("There is no opened hex file.")
                Return False
            End If
            lsave = Integer.Parse(fin, NumberStyles.HexNumber) - Integer.Parse(ini, NumberStyles.HexNumber) + 1
            If rdwr >= 100 And rdwr <= 101 Then
                'rdwr=100 y rdwr=101
                dirfin = Integer.Parse(ini, NumberStyles.HexNumber)
                lsave = 0
            End If
            lsave = Integer.Parse(fin, NumberStyles.HexNumber) - Integer.Parse(ini, NumberStyles.HexNumber) + 1
            'Se prepara valor real de inicio y final
            dirini = Integer.Parse(ini, NumberStyles.HexNumber)
            dirfin = Integer.Parse(fin, NumberStyles.HexNumber)
            ' `ini` and `fin` are left-padded to six hex digits so that they split into three
            ' address bytes, e.g. "800" becomes "000800".
            ini = "000000" & ini
            ini = ini.Substring(Len(ini) - 6, 6)
            fin = "000000" & fin
            ' The end address is pulled back by the size of the trailing block: 7 for modes
            ' 0/10/11, e.g. fin "1F" becomes Hex(31-7) = "18" and then "000018"; for mode 12 it is
            ' pulled back by `Bulk`-1.
            If rdwr = 0 Or rdwr = 10 Or rdwr = 11 Then
                fin = "000000" & Hex(Integer.Parse(fin, Globalization.NumberStyles.HexNumber) - 7) 'Se resta el tamano de la dummy
            ElseIf rdwr = 12 Then
                fin = "000000" & Hex(Integer.Parse(fin, Globalization.NumberStyles.HexNumber) - (Integer.Parse(Bulk) - 1))
            End If
            fin = fin.Substring(Len(fin) - 6, 6)
            cSave = 0
            ' Byte 0 of a frame is the protocol command 3; in reprogramming mode it is later
            ' overwritten, because `LOOP1` resets `cSave` to 0.
            save(cSave) = 3 'command protocol
            cSave += 1

            ' `dowload` is cleared just above, so the Nothing test holds; the code shows `rdwr`
            ' and the padded range, then throws, and the outer Catch logs the error and returns
            ' False.
            If REPROGRAMAR = False Then
                dowload = Nothing
                If dowload Is Nothing Then
                    MsgBox("rdwr=" + rdwr.ToString & " " & ini & " " & fin)
                    Throw New System.Exception("Error in command length.")
                Else
                    ' Length header: below 256 the length goes in one byte followed by &H1;
                    ' otherwise the length minus 256 is stored, followed by &H2.
                    If dowload.Length < 256 Then
                        save(cSave) = dowload.Length
                        cSave += 1
                        save(cSave) = &H1
                        cSave += 1
                    Else
                        save(cSave) = dowload.Length - 256
                        cSave += 1
                        save(cSave) = &H2
                        cSave += 1
                    End If
                End If
                GoTo LOOP2
            End If
            ' `ch` keeps the first address for progress math, and `pmax` keeps the requested end
            ' so the method can step past it when it finishes.
            ch = dirini
            ci = dirfin
            pmax = dirfin

            ' `dirUlt` becomes the address in column 0 of the last hex row; `cm` and `cmi` are the
            ' addresses from which a read-back mismatch ends the page instead of failing.
            Dim dirUlt = ds.Tables(0).Rows.Count()
            dirUlt = Integer.Parse(ds.Tables(0).Rows(dirUlt - 1).Item(0), NumberStyles.HexNumber)
            ' Default limits: the last hex row address plus 15.
            cm = dirUlt + 15
            cmi = cm
            ' When the last row is at 300008, the limits move back to earlier rows; any parse or
            ' index failure is swallowed and leaves the defaults in place.
            If Hex(dirUlt) = "300008" Then
                Try
                    cmi = Integer.Parse(ds.Tables(0).Rows(ds.Tables(0).Rows.Count - 3).Item(0), NumberStyles.HexNumber)
                    cm = Integer.Parse(ds.Tables(0).Rows(dirUlt - 3).Item(0), NumberStyles.HexNumber)
                Catch ex As System.Exception
                End Try
            End If
            If dirUlt < ci Then
                ci = dirUlt + 8
            End If
            ' Pages span 64 addresses, from `dirini` to `dirini`+63, and `ci`=&H8000 is the last
            ' page start that is still advanced to.
            dirfin = dirini + 63
            resp2 = 0
            buf.Append("iiniReprog=" & Hex(ch) & " " & "ifinReprog2=" & Hex(pmax) & vbCrLf)
            ci = &H8000
LOOP1:
            ' Each page starts at index 0 of `save` with 64 expected bytes; `ini` and `fin` are
            ' rebuilt as six-digit hex for this page and logged.
            cSave = 0
            lsave = 64
            ini = Strings.Right("000000" & Hex(dirini), 6)
            fin = Strings.Right("000000" & Hex(dirfin), 6)
            dlg_Log.logfile(Nothing, "ini=" & ini & " fin=" & fin)
            'Crea la trama a enviar al target
LOOP2:
            If REPROGRAMAR = False Then
                'ini= primer dirección, fin=última dirección
                save(cSave) = Integer.Parse(Mid(ini, 1, 2), Globalization.NumberStyles.HexNumber)
                cSave += 1
                save(cSave) = Integer.Parse(Mid(ini, 3, 2), Globalization.NumberStyles.HexNumber)
                cSave += 1
                save(cSave) = Integer.Parse(Mid(ini, 5, 2), Globalization.NumberStyles.HexNumber)
                cSave += 1
                save(cSave) = Integer.Parse(Mid(fin, 1, 2), Globalization.NumberStyles.HexNumber)
                cSave += 1
                save(cSave) = Integer.Parse(Mid(fin, 3, 2), Globalization.NumberStyles.HexNumber)
                cSave += 1
                save(cSave) = Integer.Parse(Mid(fin, 5, 2), Globalization.NumberStyles.HexNumber)
                cSave += 1
            End If
            If REPROGRAMAR = False Then
                ' Mode byte: 8 for modes 0, 10 and 11, `Bulk` for mode 12, and 1 for everything
                ' else, including mode 3.
                If rdwr = 0 Or rdwr = 10 Or rdwr = 11 Then
                    save(cSave) = &H8
                    cSave = cSave + 1
                ElseIf rdwr = 3 Then
                    save(cSave) = &H1
                    cSave = cSave + 1
                ElseIf rdwr = 10 Then
                    save(cSave) = &H8
                    cSave = cSave + 1
                ElseIf rdwr = 12 Then
                    save(cSave) = Integer.Parse(Bulk)
                    cSave = cSave + 1
                Else
                    save(cSave) = &H1
                    cSave = cSave + 1
                End If
                For ct = 0 To dowload.Length - 1
                    save(cSave) = dowload(ct)
                    cSave = cSave + 1
                Next
                ' Modes 100 and 101 carry no data bytes, so the code goes straight to padding with
                ' `lsave`=0.
                If rdwr >= 100 And rdwr <= 101 Then
                    lsave = 0
                    GoTo LOOP5
                ElseIf datos = "" Then
                    ' The first row whose address is within 2 of `dirini` becomes the start row
                    ' `ct` for copying.
                    For ct = 0 To ds.Tables(0).Rows.Count() - 1
                        If Math.Abs(Integer.Parse(ds.Tables(0).Rows(ct).Item(0), Globalization.NumberStyles.HexNumber) - dirini) < 2 Then
                            GoTo LOOP4
                        End If
                    Next
                    ' If no row matches, a "config" zone on np1012 starts at the last row; a
                    ' non-code zone on np1216 sends {4,0,6} once per address and returns True.
                    If np1012 AndAlso InStr(LCase(zona), "config") <> 0 Then
                        ct = ds.Tables(0).Rows.Count - 1
                        GoTo LOOP4
                    ElseIf np1216 AndAlso InStr(LCase(zona), "code") = 0 Then
                        Dim bl2() As Byte = {&H4, &H0, &H6}
                        For ct = dirini To dirfin
                            If usb.Write(bl2) = 0 Then
                                Return False
                            End If
                        Next
                    ElseIf np1216 Then
                        GoTo LOOP4
                    End If
                    params.resultado = True
                    Return True
                End If
            End If
LOOP4:
            ' `ct0` fixes the row where copying starts; `cr` begins one row step (8, or 4 on
            ' np1012) before the page and ends just past the last copied address.
            ct0 = ct
            cr = dirini - 8
            If np1012 Then
                cr = dirini - 4
            End If
            If datos = "" Then
                For ct = ct0 To ds.Tables(0).Rows.Count() - 1
                    'Se lee en el form y se copia en el buffer  "Dirección  00 00 00 00 00 00 00 00"
                    dirl = Integer.Parse(ds.Tables(0).Rows(ct).Item(0), Globalization.NumberStyles.HexNumber)
                    If np1216 Then
                        ' On np1216 the row at &H2006 is skipped unless it is the final row.
                        If dirl = &H2006 AndAlso ct < (ds.Tables(0).Rows.Count - 1) Then
                            Continue For
                        End If
                    End If
                    ' `dis` is the exclusive end of the 8-byte block that holds `dirl`, e.g.
                    ' `dirl`=&H13 gives Floor(27/8)*8 = 24 (&H18); on np1012 the block is 4 bytes.
                    dis = Math.Floor((dirl + 8) / 8) * 8
                    Dim paso As Integer = 8
                    If np1012 Then
                        dis = Math.Floor((dirl + 4) / 4) * 4
                        paso = 4
                    End If
                    dird = dirl
                    Dim i As Integer = 0
                    ' Each row has four 4-hex-digit words in columns 1–4, with the low byte in
                    ' digits 3–4 and the high byte in digits 1–2; `i` counts the byte offset from
                    ' `dirl`.
                    For col = 1 To 4
                        dird = dirl + i
                        'el menos sign.
                        If dirini <= dird And dird <= dirfin And dird < dis Then
                            save(cSave) = Integer.Parse(Mid(ds.Tables(0).Rows(ct).Item(col), 3, 2), Globalization.NumberStyles.HexNumber)
                            ' When not reprogramming on np1012, `i` does not advance after the low
                            ' byte, so the low and high bytes of a word are tested at the same
                            ' address.
                            If Not (REPROGRAMAR = False AndAlso np1012) Then
                                i += 1
                            End If
                            cs = dird
                            cSave += 1
                        ElseIf dird > dirfin Then
                            If REPROGRAMAR And dird > ci Then
                                ci = dirfin
                            End If
                            GoTo LOOP5
                        Else
                            ' An address below `dirini` advances `i` by one and skips the rest of
                            ' this column.
                            i += 1
                            GoTo JMP1
                        End If
                        dird = dirl + i
                        ' Mode 3 sends each byte twice, so the byte just stored is repeated.
                        If rdwr = 3 Then
                            save(cSave) = save(cSave - 1)
                            cSave += 1
                        End If
                        'el mas sgnf/último dato
                        If dirini <= dird And dird <= dirfin And dird < dis Then
                            save(cSave) = Integer.Parse(Mid(ds.Tables(0).Rows(ct).Item(col), 1, 2), Globalization.NumberStyles.HexNumber)
                            cs = dird
                            cSave += 1
                            i += 1
                        ElseIf dird > dirfin Then
                            If REPROGRAMAR And dird > ci Then
                                ci = dirfin
                            End If
                            GoTo LOOP5
                        Else
                            ' A high byte outside the block but not past `dirfin` is filled with
                            ' &HFF.
                            save(cSave) = &HFF
                            cSave += 1
                        End If
                        If rdwr = 3 Then
                            save(cSave) = save(cSave - 1)
                            cSave += 1
                        End If
JMP1:
                    Next
                    cr = dirl + i
                    ' `Sleep(0)` gives up the rest of the time slice between rows of a long copy.
                    System.Threading.Thread.Sleep(0)
                Next
            Else
                ' `datos` is taken as hex bytes with a trailing space, e.g. "0A 0B " splits into
                ' {"0A","0B",""}, so `lsave`=2 and only the first two parts are parsed.
                Dim s() As String = Split(datos, " ")
                lsave = s.Length - 1
                For ct = 0 To s.Length - 2
                    Try
                        save(cSave) = Integer.Parse(s(ct), Globalization.NumberStyles.HexNumber)
                        cSave += 1
                    Catch ex As System.Exception
                        MsgBox("Error in data: " & datos)
                        Return False
                    End Try
                    If rdwr = 3 Then
                        save(cSave) = save(cSave - 1)
                        cSave += 1
                    End If
                Next
                ' In mode 20, `lsave` is halved here and then added twice at `LOOP5`.
                If rdwr = 20 Then lsave /= 2
            End If
LOOP5:
            If REPROGRAMAR = False Then
                'Añade a save bytes de resp o firma del protocolo
                tlog = lsave + 10 + dowload.Length
                If rdwr = 3 Then
                    tlog += lsave
                End If
                If rdwr = 20 Then 'En modo no programador se programa 1 byte de 2, el otro se lee de la posición del buffer menos 1.
                    tlog += lsave
                End If
            Else
                tlog = lsave
            End If
            dird = cs + 1
            ' The frame is padded with &HFF up to `tlog`, so a short page still sends 64 bytes,
            ' e.g. 40 copied bytes get 24 &HFF bytes.
            While cSave < tlog
                save(cSave) = &HFF
                cSave = cSave + 1
                dird += 1
            End While
            ' Padding can only grow the frame, so a frame longer than `tlog` is reported as a
            ' length error.
            If Not (cSave = tlog) Then
                MsgBox("Error in writing length.")
                Return False
            Else
                'Redimensional save a espacios usados
                ReDim Preserve save(cSave - 1)
            End If
            Dim reprogramado As Boolean = False
            If REPROGRAMAR Then
                ' When `prueba` is set, no USB traffic happens and the page addresses are only
                ' stepped through.
                If Not prueba Then
                    ' `a`, `b` and `c` are the high, middle and low bytes of the page start, taken
                    ' from the six-digit `ini`.
                    Dim a As Integer = Integer.Parse(Mid(ini, Len(ini) - 5, 2), Globalization.NumberStyles.HexNumber)
                    Dim b As Integer = Integer.Parse(Mid(ini, Len(ini) - 3, 2), Globalization.NumberStyles.HexNumber)
                    Dim c As Integer = Integer.Parse(Mid(ini, Len(ini) - 1, 2), Globalization.NumberStyles.HexNumber)
                    If c > 255 Then
                        c = 255
                        Stop
                    End If
                    Dim cads As Integer
                    Dim fact As Double, hexB As String, hexC As String
                    fact = 100 / (pmax - ch)
                    hexB = Hex(b)
                    If Len(hexB) < 2 Then
                        hexB = "0" & hexB
                    End If
                    hexC = Hex(c)
                    If Len(hexC) < 2 Then
                        hexC = "0" & hexC
                    End If
                    ' The address shown is the lower 16 bits, each half padded to two hex digits.
                    buf.Append("Updating...   address: " & hexB & hexC & vbCrLf)
                    reprog.Text = "Updating...   address: " & hexB & hexC
                    ' Protocol steps per page: `cads`=0 sends command 8 and expects reply 2;
                    ' `cads`=1 sends 9, then the 64-byte page, and expects &H21; from 2 on, each
                    ' pass sends 7 and reads back two bytes.
                    For cads = 0 To save.Length
                        Dim wr3() As Byte = {a, b, c} 'dirección inicial de los 3 bytes
                        ' Every step starts by sending the current 3-byte address; a write count
                        ' of 0 aborts through the Catch.
                        If usb.Write(wr3) = 0 Then
                            Throw New System.Exception("Error while updating. Parameters UHL")
                        End If
                        d = (a * 256 + b) * 256 + c

                        ' Reprogramming ends once the three-byte address reaches &H8000, the
                        ' limit also set in ci and used by the page loop.
                        If (((a * 256 + b) * 256) + c) >= &H8000 Then
                            'reprogramado hasta el final de lo programable
                            params.resultado = True
                            reprogramado = True
                            Exit For
                        Else
                            'modificar formulario progreso
                            reprog.ProgressBar1.Value = ((a * 65536 + b * 256 + c - ch) * 100) / (ci - ch)
                            Dim wr8() As Byte = {&H8}

                            If cads = 1 Then wr8(0) = 9
                            If cads > 1 Then wr8(0) = 7

                            Dim lbw8 As Integer
                            lbw8 = usb.Write(wr8)
                            ' The write must report exactly one byte sent; otherwise the progress
                            ' form closes and the method returns False.
                            If lbw8 <> wr8.Length Then
                                reprog.Close()
                                MsgBox(String.Format("Error while sending b2. nv1={0} lb2={1}", cads, lbw8))
                                Return False
                            End If
                            If cads = 0 Then
                                Windows.Forms.Application.DoEvents()
                            ElseIf cads = 1 Then
                                Dim lbv As Integer = usb.Write(save)
                                If lbv <> save.Length Then
                                    reprog.Close()
                                    buf.Append(String.Format("Error while trying to write. nv1={0} lbv={1}", cads, lbv) & vbCrLf)
                                    MsgBox(String.Format("Error while trying to write. nv1={0} lbv={1}", cads, lbv))
                                    Return False
                                End If
                                Windows.Forms.Application.DoEvents()
                            ElseIf cads > 1 Then
                                ' Each read-back byte must equal the page byte sent for that
                                ' position: step 2 checks `save(0)` and `save(1)`, and step 4
                                ' checks `save(2)` and `save(3)`.
                                Windows.Forms.Application.DoEvents()
                                Dim cda() As Byte = {0}
                                Dim lda As Integer = 0
                                lda = usb.Read(cda)
                                If lda <> cda.Length Then
                                    reprog.Close()
                                    Dim er As String = String.Format("Error in reading length (a): {0} bytes, a,b,c={1},{2},{3}", lda, Hex(a), Hex(b), Hex(c))
                                    buf.Append(er & vbCrLf)
                                    MsgBox(er)
                                    Return False
                                End If
                                Windows.Forms.Application.DoEvents()
                                ' A mismatch at or beyond `cmi` or `cm` ends the page as done;
                                ' below both, it is an error.
                                If cda(0) <> save(cads - 2) Then
                                    If d >= cmi Then
                                        Exit For
                                    ElseIf d >= cm Then
                                        Exit For
                                    Else
                                        reprog.Close()
                                        Dim er As String = String.Format("Error in reading length (b): {0} bytes, a,b,c={1},{2},{3}", lda, Hex(a), Hex(b), Hex(c))
                                        buf.Append(er & vbCrLf)
                                        MsgBox(er)
                                        Return False
                                    End If
                                End If
                                lda = usb.Read(cda)
                                If lda <> cda.Length Then
                                    reprog.Close()
                                    Dim er As String = String.Format("Error in reading length (c): {0} bytes, a,b,c={1},{2},{3}", lda, Hex(a), Hex(b), Hex(c))
                                    buf.Append(er & vbCrLf)
                                    MsgBox(er)
                                    Return False
                                End If
                                If cda(0) <> save(cads - 1) Then
                                    If d >= cmi Then
                                        Exit For
                                    ElseIf d >= cm Then
                                        Exit For
                                    Else
                                        reprog.Close()
                                        Dim er As String = String.Format("Error in reading length (d): {0} bytes, a,b,c={1},{2},{3}", lda, Hex(a), Hex(b), Hex(c))
                                        buf.Append(er & vbCrLf)
                                        MsgBox(er)
                                        Return False
                                    End If
                                End If
                                ' Together with the For step, `cads` moves by 2 while the address
                                ' moves by 2 with carry into `b` and `a`, e.g. `c`=&HFE becomes 0
                                ' with `b`+1; the last check uses `save(62)` and `save(63)`.
                                cads += 1
                                c += 2
                                If c > 255 Then
                                    c = 0
                                    b += 1
                                    If b > 255 Then
                                        b = 0
                                        a += 1
                                    End If
                                End If
                                Continue For
                            End If
                            ' The one-byte reply read here is checked only for the first two
                            ' steps, the later steps having left through Continue For.
                            Dim rv8(0) As Byte
                            Windows.Forms.Application.DoEvents()
                            usb.Read(rv8)
                            If rv8(0) <> 2 And cads = 0 Then
                                buf.Append("Error while updating. Parameter 2" & vbCrLf)
                                MsgBox("Error while updating. Parameter 2")
                                Return False
                            End If
                            If cads = 1 And rv8(0) <> &H21 Then
                                buf.Append("Error while updating. Parameter 3" & vbCrLf)
                                MsgBox("Error while updating. Parameter 3")
                                Return False
                            End If
                        End If
                    Next
                End If
                ' After reaching &H8000 the range is moved past `pmax`; otherwise the next 64-byte
                ' page is started at `LOOP1` until the start reaches &H8000.
                If reprogramado Then
                    dirini = pmax + 64
                    dirfin = pmax + 64
                    params.resultado = True
                    Return True
                ElseIf dirfin <= ci Then
                    dirini += 64
                    dirfin += 64
                    If dirini >= &H8000 Then
                        params.resultado = True
                        Return True
                    Else
                        GoTo LOOP1
                    End If
                Else
                    params.resultado = True
                    Return True
                End If
            End If
            params.resultado = True
            auxret = True
        Catch ex As System.Exception
            ' Any exception thrown inside, including USB write failures, is logged and turns the
            ' result into False.
            dlg_Log.logfile(ex, "")
            auxret = False
        Finally
            ' The log text is flushed and the progress form closed on every exit path; errors here
            ' are ignored so they cannot hide the result.
            Try
                dlg_Log.logfile(Nothing, buf.ToString)
                reprog.Close()
            Catch ex As System.Exception
            End Try
        End Try
        Return auxret
    End Function

#End Region

    Public Sub EnableDisableBtns(bEnable As Boolean)
        Try
            ' `initiated` follows the same flag, so code that checks it sees the form as busy
            ' while controls are disabled.
            initiated = bEnable
            Dim i As Integer
            For i = 0 To Controls.Count - 1
                ' Hidden controls keep their Enabled state, and only visible ones are switched.
                If Controls(i).Visible Then
                    Controls(i).Enabled = bEnable
                End If
            Next i
            mnContext.Enabled = bEnable
            ' Focus moves to `tbMemDummy` so that no disabled control is left holding it.
            tbMemDummy.Focus()
        Catch ex As System.Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub
#End Region

#Region "aCerrar"
    Private Sub OpenDialog_FileOk(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles OpenDialog.FileOk
        ' The stream opened from the chosen file goes straight to `fileOpen`, which loads it.
        fileOpen(OpenDialog.OpenFile)
    End Sub
#End Region

End Class
