' Loads six two-column text tables of up to 64 entries each, writes them to a device over a USB
' link, then reads every word back to confirm it. grabar wraps grabar2. grabar2 loads all files
' through prepararDatos and open_and_getTable into the C and Fr arrays, then streams each table as
' big-endian 16-bit words into its own 256-byte page, starting at initialPosPIC. A verify pass and
' a closing command byte follow. The arrays are state shared between loading and writing, so
' prepararDatos must run first, and grabar2 calls it itself. Failures come back as a numeric code.
Imports System.IO
Imports System.Threading
Imports System.Globalization

Public Class Tablas
    ''' <summary>
    ''' Table file names; an entry's index is its table number and so decides the device page it
    ''' goes to (initialPosPIC + index).
    ''' </summary>
    Dim nomFiles() As String = {"table_BAND_A.txt", "table_BAND_B.txt", "table_BAND_C.txt", "table_BAND_D.txt", _
    "table_BAND_E.txt", "table_BAND_F.txt"}
    ''' <summary>
    ''' Fixed culture so numbers parse with a period as decimal separator whatever the machine's
    ''' regional settings.
    ''' </summary>
    Dim us As New CultureInfo("en-US")
    Dim frm As Form1
    Dim rs As USB
    ''' <summary>
    ''' One row per table, 64 entries each, holding the file's first column.
    ''' </summary>
    Dim C()() As UInt16 = {}
    ''' <summary>
    ''' Second column per table, scaled by 1000 and truncated; rows line up with C entry for entry.
    ''' </summary>
    Dim Fr()() As UInt16 = {}

    ''' <summary>
    ''' Entries per table; also reused as the byte count after which the device must acknowledge
    ''' during writing.
    ''' </summary>
    Const maxNLn As Integer = 64
    ''' <summary>
    ''' Device page of table 0; table n goes to page initialPosPIC + n, so initialPosPIC + 5 must
    ''' still fit in a byte.
    ''' </summary>
    Dim initialPosPIC As Byte

    ''' <summary>
    ''' initialPos is converted to Byte here, so a value outside 0..255 throws; the port comes from
    ''' the shared Form1.usb.
    ''' </summary>
    Sub New(ByVal frm As Form1, ByVal initialPos As Integer)
        initialPosPIC = initialPos
        Me.frm = frm
        rs = Form1.usb
    End Sub

    ''' <summary>
    ''' Parses file nom into row numFile of C and Fr; returns False after a message when the file
    ''' cannot be read, a value overflows, or the user declines truncation.
    ''' </summary>
    Private Function open_and_getTable(ByVal numFile As Integer, ByVal nom As String) As Boolean
        Dim i As Integer
        Dim lin As Integer
        Try
            Dim fs = New FileStream(Form1.getNomPath(nom), FileMode.Open, FileAccess.Read)
            Dim sr As New StreamReader(fs)
            Dim strTabla As String = sr.ReadToEnd()
            sr.Close()
            ' Splits on CR LF; every line is trimmed and blank ones skipped.
            Dim lns() As String = Split(strTabla, vbNewLine)
            i = 0

            ' Grows the outer arrays to numFile + 1 rows and sizes this row to 64 entries, which
            ' relies on prepararDatos loading tables in ascending index order.
            ReDim Preserve C(numFile)
            ReDim Preserve Fr(numFile)
            ReDim Preserve C(numFile)(maxNLn - 1)
            ReDim Preserve Fr(numFile)(maxNLn - 1)
            For lin = 0 To lns.Length - 1
                lns(lin) = Trim(lns(lin))
                If Len(lns(lin)) = 0 Then Continue For
                Dim sPair() As String = Split(lns(lin), vbTab)
                ' Lines with no tab, or whose fields do not parse, are skipped without taking a
                ' slot, so i counts only accepted entries.
                If sPair.Length <= 1 Then Continue For
                Dim val1 As Short
                Dim val2 As Double
                If Short.TryParse(sPair(0), NumberStyles.Integer, us, val1) Then
                    ' AllowDecimalPoint alone rejects a sign, surrounding spaces, exponents and
                    ' thousands separators in the second column.
                    If Double.TryParse(sPair(1), NumberStyles.AllowDecimalPoint, us, val2) Then
                        ' Shown when a 65th value is found. Yes keeps the first 64, No fails the
                        ' load.
                        If i > maxNLn - 1 Then
                            Dim resp As DialogResult = MsgBox( _
                                String.Format("More than " & maxNLn.ToString() & " lines (maximum allowed) in File={0}. " & vbNewLine & "Further lines will be ignored. Continue?", nom, lin), _
                                MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo)
                            If resp = Windows.Forms.DialogResult.No Then Return False
                            Exit For
                        End If
                        ' Example: 3.0017 becomes 3001.7, floors to 3001 and is stored as 3001;
                        ' digits past thousandths are dropped. A result above 65535, or a negative
                        ' first column, cannot convert to UInt16 and ends in the Catch.
                        val2 *= 1000
                        val2 = Math.Floor(val2)
                        C(numFile)(i) = val1
                        Fr(numFile)(i) = Math.Round(val2)
                        i += 1
                    End If
                End If
            Next
        Catch ex As Exception
            ' lin is the zero-based index of the split line being processed when the exception
            ' occurred.
            MsgBox(String.Format("Error in File={0} line number={1}", nom, lin) & vbNewLine & ex.ToString())
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Loads the six tables in order and stops at the first one that fails.
    ''' </summary>
    Private Function prepararDatos() As Boolean
        Try
            Dim i As Integer
            For i = 0 To nomFiles.Length - 1
                If Not open_and_getTable(i, nomFiles(i)) Then Return False
            Next
        Catch ex As Exception
            dlg_Log.logfile(ex, "prepararDatos")
            MsgBox(ex.ToString)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs the whole load, write and verify sequence and passes grabar2's error code back through
    ''' nErr.
    ''' </summary>
    Public Function grabar(ByRef nErr As Integer) As Boolean
        Dim o As New oGraba
        o.rs = Me.rs
        Dim bRes As Boolean = grabar2(o)
        nErr = o.nErr
        Return bRes
    End Function

    ''' <summary>
    ''' Carries the port into grabar2 and the error code back out.
    ''' </summary>
    Public Class oGraba
        Public nErr As Integer
        Public rs As USB
    End Class

    ''' <summary>
    ''' Each Exit Function leaves nErr set to a code marking the failing step: 1 for loading, 3 to
    ''' 21 and 1007, 1010, 1011 for the write and read exchanges, 22 for a readback mismatch, 23 for
    ''' an exception. The Finally block copies it to o1.
    ''' </summary>
    Public Function grabar2(ByVal o1 As oGraba) As Boolean
        Dim progreso As progress = Form1.mi.progreso
        Dim nErr As Integer = 0
        Dim bRes As Boolean = False
        Dim strlog As New Text.StringBuilder(10000)
        Try
            Dim rs As USB = o1.rs

            If Not rs.IsOpen Then
            End If

            ' Progress window for this run; it is closed in the Finally block on every exit.
            progreso = New progress
            'A- inicializar grabador
            progreso.Show()
            nErr = 0
            ' Tables must be loaded before anything is sent, since the loops below read C and Fr.
            If Not prepararDatos() Then
                nErr = 1
                Exit Function
            End If

            strlog.Append("Wr.tables: 1" + vbNewLine)
            Dim nTabla As Integer
            Dim bTrace As Boolean = False
            frm.state.cat1.PRG()
            Dim rtaByte(0) As Byte
            strlog.Append("Wr.tables: 1002" + vbNewLine)

            Dim cANT As Integer = 0
            ' Three-byte device address: byte 1 is the page and byte 2 the offset within it; byte
            ' 0 stays 0.
            Dim pos() As Byte = New Byte() {0, initialPosPIC, 0}
            ' Total entries across six tables, the denominator for the progress percentage.
            Dim nEl As Integer = 6 * maxNLn
            For nTabla = 0 To 5
                Dim nTabName As String = nomFiles(nTabla)
                Dim part() As String = Split(nTabName, ".")
                nTabName = part(0)

                progreso.Text = "Writting: " + nTabName

                ' Command 2 with an address must be echoed as 2 before command 3 with the same
                ' address starts the data.
                rtaByte(0) = 2
                rs.Write(rtaByte)
                ' Each table starts at offset 0 of its own page; initialPosPIC 10 puts table 3 at
                ' page 13.
                pos = New Byte() {0, initialPosPIC + nTabla, 0}
                rs.Write(pos)

                rs.Read(rtaByte)

                If rtaByte(0) <> 2 Then
                    nErr = 3
                    If bTrace Then Trace.WriteLine("error")
                    Exit Function
                End If
                strlog.Append("Wr.tables (2). nTabla=" & nTabla & vbNewLine)

                rtaByte(0) = 3
                rs.Write(rtaByte)
                rs.Write(pos)

                For i As Integer = 0 To maxNLn - 1
                    ' Example: table 2, entry 10 gives (128 + 10) * 100 / 384 = 35.9, shown as 36.
                    progreso.ProgressBar1.Value = (nTabla * maxNLn + i) * 100 / nEl
                    Dim buffer(1) As Byte
                    ' Word sent high byte first; a C value of 300 goes out as 1, 44.
                    buffer(0) = Math.Floor(C(nTabla)(i) / 256)
                    buffer(1) = C(nTabla)(i) Mod 256
                    Dim cEscritos As Integer = rs.Write(buffer)
                    If cEscritos <> buffer.Length Then
                        nErr = 4
                        Exit Function
                    Else
                        strlog.Append("Wr.tables (4). nTabla=" & nTabla & " i=" & i & vbNewLine)

                        ' cANT counts bytes in the current 64-byte block; each entry adds 4 bytes,
                        ' C then Fr.
                        cANT += 2
                        If cANT = maxNLn Then
                            cANT = 0
                            rs.Read(rtaByte)
                            If rtaByte(0) <> 33 Then
                                nErr = 5
                                If bTrace Then Trace.WriteLine("error")
                                Exit Function
                            End If
                            strlog.Append("Wr.tables (33). nTabla=" & nTabla & " i=" & i & vbNewLine)
                            If i < maxNLn - 1 Then

                                If pos(2) + maxNLn < 256 Then
                                    pos(2) += maxNLn
                                Else
                                    pos(2) = 0
                                    pos(1) += 1
                                End If

                                rtaByte(0) = 2
                                If rs.Write(rtaByte) <> rtaByte.Length Then
                                    nErr = 6
                                    Exit Function
                                End If
                                If rs.Write(pos) = 0 Then
                                    nErr = 7
                                    Exit Function
                                End If
                                strlog.Append("Wr.tables (7). nTabla=" & nTabla & " i=" & i & vbNewLine)

                                If rs.Read(rtaByte) = 0 Then nErr = 20 : Exit Function
                                If rtaByte(0) <> 2 Then
                                    If bTrace Then Trace.WriteLine("error")
                                    nErr = 1007
                                    Exit Function
                                End If
                                rtaByte(0) = 3
                                If rs.Write(rtaByte) <> rtaByte.Length Then
                                    nErr = 7
                                    Exit Function
                                End If
                                strlog.Append("Wr.tables (7). nTabla=" & nTabla & " i=" & i & vbNewLine)
                                If Not rs.Write(pos) Then
                                    nErr = 8
                                    Exit Function
                                End If

                            End If
                        End If
                    End If


                    ' Fr word, in the same big-endian layout as C.
                    buffer(0) = Math.Floor(Fr(nTabla)(i) / 256)
                    buffer(1) = (Fr(nTabla)(i)) Mod 256
                    rs.Write(buffer)
                    cANT += 2
                    ' After every 64 bytes, that is after entries 15, 31, 47 and 63, the device
                    ' must answer 33 before more data is sent.
                    If cANT = maxNLn Then
                        cANT = 0
                        If rs.Read(rtaByte) = 0 Then
                            nErr = 9
                            Exit Function
                        End If
                        If rtaByte(0) <> 33 Then
                            nErr = 10
                            If bTrace Then Trace.WriteLine("error")
                            Exit Function
                        End If
                        strlog.Append("Wr.tables (10). nTabla=" & nTabla & " i=" & i & vbNewLine)
                        ' After the table's last block no new address is needed. Otherwise the
                        ' offset advances 64 and the 2, echo, 3 address handshake repeats, so a
                        ' table's blocks land at offsets 0, 64, 128 and 192 of its page.
                        If i < maxNLn - 1 Then
                            If pos(2) + maxNLn < 256 Then
                                pos(2) += maxNLn
                            Else
                                pos(2) = 0
                                pos(1) += 1
                            End If
                            rtaByte(0) = 2
                            If rs.Write(rtaByte) <> rtaByte.Length Then
                                nErr = 1010
                                Exit Function
                            End If
                            strlog.Append("Wr.tables (1010). nTabla=" & nTabla & " i=" & i & vbNewLine)
                            If rs.Write(pos) <> pos.Length Then
                                nErr = 11
                                Exit Function
                            End If

                            If rs.Read(rtaByte) = 0 Then nErr = 21 : Exit Function
                            If rtaByte(0) <> 2 Then
                                If bTrace Then Trace.WriteLine("error")
                                nErr = 1011
                                Exit Function
                            End If
                            rtaByte(0) = 3
                            If rs.Write(rtaByte) <> rtaByte.Length Then
                                nErr = 12
                                Exit Function
                            End If
                            strlog.Append("Wr.tables (12). nTabla=" & nTabla & " i=" & i & vbNewLine)
                            If rs.Write(pos) <> pos.Length Then
                                nErr = 13
                                Exit Function
                            End If
                        End If
                    End If

                Next
            Next

            'verificar
            rtaByte = New Byte() {1}
            ' Two-byte buffer for each word read back.
            Dim val(1) As Byte
            ' Verification restarts at table 0 and walks the same memory two bytes per word.
            pos = New Byte() {0, initialPosPIC, 0}
            If bTrace Then Trace.WriteLine("")
            nEl = 6 * maxNLn
            For nTabla = 0 To 5
                Dim nTabName As String = nomFiles(nTabla)
                Dim part() As String = Split(nTabName, ".")
                nTabName = part(0)
                progreso.Text = "Verifying: " + nTabName

                ' For each entry, sends read command 1 with the address of the C word, then of the
                ' Fr word, and rebuilds each from its high and low bytes.
                For i As Integer = 1 To maxNLn
                    If rs.Write(rtaByte) = 0 Then
                        nErr = 14
                        Exit Function
                    End If
                    strlog.Append("Wr.tables (14). nTabla=" & nTabla & " i=" & i & vbNewLine)
                    If rs.Write(pos) <> pos.Length Then
                        nErr = 15
                        Exit Function
                    End If
                    strlog.Append("Wr.tables (15). nTabla=" & nTabla & " i=" & i & vbNewLine)
                    If rs.Read(val) = 0 Then
                        nErr = 16
                        Exit Function
                    End If
                    strlog.Append("Wr.tables (16). nTabla=" & nTabla & " i=" & i & vbNewLine)
                    Dim cVal As Integer = val(0) * 256 + val(1)
                    If bTrace Then Trace.Write(cVal.ToString() + " ")

                    ' A 256-byte page holds exactly one table (64 entries of 4 bytes), so stepping
                    ' past offset 254 moves to offset 0 of the next page, which is the next
                    ' table's start.
                    If pos(2) + 2 < 256 Then
                        pos(2) += 2
                    Else
                        pos(2) = 0
                        pos(1) += 1
                    End If

                    If rs.Write(rtaByte) <> rtaByte.Length Then
                        nErr = 17
                        Exit Function
                    End If
                    strlog.Append("Wr.tables (17). nTabla=" & nTabla & " i=" & i & vbNewLine)
                    If rs.Write(pos) <> pos.Length Then
                        nErr = 18
                        Exit Function
                    End If
                    strlog.Append("Wr.tables (18). nTabla=" & nTabla & " i=" & i & vbNewLine)
                    If rs.Read(val) = 0 Then
                        nErr = 19
                        Exit Function
                    End If
                    strlog.Append("Wr.tables (19). nTabla=" & nTabla & " i=" & i & vbNewLine)
                    Dim frVal As Integer = val(0) * 256 + val(1)
                    If bTrace Then Trace.Write(frVal.ToString() + vbNewLine)
                    ' Each word read back must be the one written.
                    If cVal <> C(nTabla)(i - 1) OrElse frVal <> Fr(nTabla)(i - 1) Then
                        nErr = 22
                        Exit Function
                    End If

                    If pos(2) + 2 < 256 Then
                        pos(2) += 2
                    Else
                        pos(2) = 0
                        pos(1) += 1
                    End If
                    ' Updates the bar only when the whole percentage changes.
                    Dim valor As Integer = (nTabla * maxNLn + i) * 100 / nEl
                    If valor <> progreso.ProgressBar1.Value Then
                        progreso.ProgressBar1.Value = (nTabla * maxNLn + i) * 100 / nEl
                    End If

                Next
            Next

            ' Closing command 12 after all tables verify; if it cannot be sent, the function
            ' returns False with nErr still 0 and Form1.bError set.
            If rs.Write(New Byte() {12}) = 0 Then
                Form1.bError = True
                Exit Function
            End If
            strlog.Append("Write Tables succeeded.")
            bRes = True
        Catch ex As Exception
            dlg_Log.logfile(ex, "err in 'grabar2()'")
            nErr = 23
        Finally
            ' Runs on every exit, including the Exit Function paths, so the step trace in strlog
            ' always reaches the log.
            dlg_Log.logfile(Nothing, strlog.ToString())
            progreso.Close()
            o1.nErr = nErr
        End Try
        Return bRes
    End Function
End Class
