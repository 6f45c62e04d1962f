' Loads a hex text file into a padded, sorted address/value list and shows it as rows in a
' DataTable; it also looks up address records in an Access database through the Jet OLE DB
' provider. fileOpen reads the file, feeds each line to a HexPic, pads every record's block with
' fill values, sorts, and hands the arrays to fillRows, which packs them into grid rows through
' the H4/H6 formatters. obtFuncion1 borrows a connection from openConn for a single query and
' copies the chosen row's columns into its ByRef arguments and into the fields extra, zona and
' devId. Timer handlers carry out deferred form work, swallowing any exception.
Imports System.Data.OleDb
Imports System.IO
Imports System.Globalization

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Public Enum PTTstatus
        off = 0
        active = 1
    End Enum

    Public Delegate Sub delDSPall()
    Public Delegate Sub delDeviceChange()
    Public Delegate Sub dspDialDel()
    Public Delegate Sub mouseWheel2Del(nVueltas As Integer)
    Public Delegate Sub panel1_refresh_del()

    ''' <summary>
    ''' Bundles a range (ini, fin), data text, flags and a progress object for one call; resultado
    ''' starts False.
    ''' </summary>
    Public Class grabapack
        Public ini As String
        Public fin As String
        Public datos As String
        Public esEEPROM As Boolean
        Public REPROGRAMAR As Boolean
        Public rdwr As Integer
        Public resultado As Boolean = False
        Public progreso As progress
    End Class

    ''' <summary>
    ''' Works on the shared field txt and the flags np1012 and np1216, and replaces the dataset's
    ''' tables with a new DT1; errors are logged and shown in a message box rather than thrown.
    ''' </summary>
    Public Sub fileOpen(fs As System.IO.FileStream)
        Dim firstErrorMsg As String = ""

        Try
            ' An upper bound of Length - 1 gives exactly Length bytes; CInt limits this to files
            ' whose length fits in an Integer.
            Dim data(CInt(fs.Length - 1)) As Byte

            fs.Read(data, 0, CInt(fs.Length))

            txt = System.Text.Encoding.ASCII.GetString(data)
            fs.Close()

            ' Content shorter than four characters is ignored with no message and no change to the
            ' grid.
            If Len(txt) < 4 Then Return
            Dim nuevoPic As New HexPic
            Dim m As Integer
            nuevoPic.confPresent = False
            ' Only CRLF splits lines, so LF-only text arrives as a single line.
            Dim l() As String = Split(txt, vbCrLf)
            Dim linMsg As String = ""
            nuevoPic.initCero = True
            For m = 0 To l.Length - 1
                If Len(l(m)) Then
                    ' The three branches differ only in the fourth and fifth arguments passed to
                    ' Add; the first Add that returns False stops reading.
                    If np1216 Then
                        If Not nuevoPic.Add(l(m), nomPic, np1012, pConfig, pConfig, np1216, linMsg) Then
                            Exit For
                        End If

                    ElseIf np1012 Then
                        If Not nuevoPic.Add(l(m), nomPic, np1012, pConfig, &H1FFE, np1216, linMsg) Then
                            Exit For
                        End If
                    Else
                        If Not nuevoPic.Add(l(m), nomPic, np1012, &H300000, &H300000, np1216, linMsg) Then
                            Exit For
                        End If
                    End If

                End If
                ' Keeps the first message any line produced; later lines overwrite linMsg.
                If firstErrorMsg = "" And linMsg <> "" Then firstErrorMsg = linMsg
            Next m
            ' Exit For skips the check above, so the failing line's own message is picked up here.
            If firstErrorMsg = "" Then firstErrorMsg = linMsg

            If firstErrorMsg <> "" Then
                dlg_Log.logfile(Nothing, firstErrorMsg)
                MsgBox(firstErrorMsg)

            End If



            'Tenemos direcciones y valores con un valor por dirección, no necesariamente ordenados. Se ordenan ahora.
            If nuevoPic.initCero = False Then
                ' When initCero ends False, slot 0 is not a real record: both arrays shift down
                ' one place and shrink by one.
                Array.Copy(nuevoPic.dir, 1, nuevoPic.dir, 0, nuevoPic.dir.Length - 1)
                Array.Copy(nuevoPic.val, 1, nuevoPic.val, 0, nuevoPic.val.Length - 1)
                ReDim Preserve nuevoPic.dir(UBound(nuevoPic.dir) - 1)
                ReDim Preserve nuevoPic.val(UBound(nuevoPic.val) - 1)
            End If
            ' Trailing zero addresses are trimmed from the end.
            Do While nuevoPic.dir(UBound(nuevoPic.dir)) = 0
                ReDim Preserve nuevoPic.dir(UBound(nuevoPic.dir) - 1)
                ReDim Preserve nuevoPic.val(UBound(nuevoPic.val) - 1)
            Loop


            Dim NewDir(nuevoPic.dir.Length - 1) As Integer
            Dim NewVal(nuevoPic.val.Length - 1) As Integer
            m = 0
            Dim q As Integer = 0
            Dim bloqueActual As Integer
            Dim pasoBloque As Integer
            Dim dirFinBloqueActual As Integer
Loop4:
            'Buscamos las líneas ausentes: factor 2 (12F683, con word de configuración)
            ' o factor 4 (itinerario).      (Idem si el PIC está en modo 12 bits.)
            If np1012 Then
                ' Each record's block is aligned: for example, with np1012 and dir 5, the block is
                ' 4 to 7 with step 1; otherwise, for dir 10 (&HA), the block is 8 to 15 with step
                ' 2, holding 8, 10, 12 and 14.
                bloqueActual = CInt(4 * Math.Floor(nuevoPic.dir(m) / 4))
                pasoBloque = 1
                dirFinBloqueActual = bloqueActual + 3
            Else
                pasoBloque = 2
                bloqueActual = CInt(8 * Math.Floor(nuevoPic.dir(m) / 8))
                dirFinBloqueActual = bloqueActual + 7
            End If
            Dim H As Integer = bloqueActual
' Pads from the block start up to the record's address.
Loop1:      If H >= nuevoPic.dir(m) Then GoTo Loop2
            If q >= NewDir.Length Then
                ' The output arrays grow one slot at a time whenever q reaches their length.
                ReDim Preserve NewDir(q), NewVal(q)
            End If
            NewDir(q) = H
            ' Fill-value precedence: &HFFFF, replaced by &H3FFF when np1012 is set, and by 4095
            ' when np1012 is set and np1216 is not.
            NewVal(q) = &HFFFF
            If np1012 Then
                NewVal(q) = &H3FFF
            End If
            If np1012 And Not np1216 Then
                NewVal(q) = 4095
            End If

            H += pasoBloque
            q += 1
            GoTo Loop1
Loop2:
            ' A record is consumed only when H lands exactly on its address inside the current
            ' block, so consecutive records in one block are copied in one pass.
            If m < nuevoPic.dir.Length AndAlso H = nuevoPic.dir(m) And H <= dirFinBloqueActual Then
                If q >= NewDir.Length Then ReDim Preserve NewDir(q), NewVal(q)
                NewDir(q) = nuevoPic.dir(m)
                NewVal(q) = nuevoPic.val(m)
                H += pasoBloque
                q += 1
                m += 1
                GoTo Loop2
            End If

            'rellenamos hasta el final del bloque con FFFF
Loop3:      If H > dirFinBloqueActual Then GoTo buclePpal2
            If q >= NewDir.Length Then ReDim Preserve NewDir(q), NewVal(q)
            NewDir(q) = H
            NewVal(q) = &HFFFF
            If np1012 Then NewVal(q) = &H3FFF
            If np1012 And Not np1216 Then NewVal(q) = 4095
            H += pasoBloque
            q += 1
            GoTo Loop3
' Any record still unconsumed starts a new block from its own address.
buclePpal2: If m < nuevoPic.dir.Length Then GoTo Loop4
            nuevoPic.dir = NewDir
            nuevoPic.val = NewVal

            ' Sorting happens after padding, since the padding walks the records in their existing
            ' array order.
            nuevoPic.sort()

            ds.Tables.Clear()
            fillRows(nuevoPic.dir, nuevoPic.val, nuevoPic.ind, True)
            If Not nuevoPic.confPresent Then
                Dim cnf As Integer = Integer.Parse(DT1.Rows(0)(0), NumberStyles.HexNumber)
            End If


        Catch ex As Exception
            dlg_Log.logfile(ex, "")
            ' Shown unless a line's message was.
            If firstErrorMsg = "" Then MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Builds grid rows: column 0 holds the address as 6 hex digits, columns 1 to 4 hold up to four
    ''' words, and column 5 holds 8 characters of text; nuevaTabla chooses between a new DT1 and
    ''' appending to table 0.
    ''' </summary>
    Sub fillRows(dr1() As Integer, val() As Integer, ind() As Integer, nuevaTabla As Boolean)
        Try
            Dim r, c, r2, c2, i, d As Integer


            If nuevaTabla Then
                ds.Tables.Clear()
                DT1 = New DataTable

                For c = 0 To 5
                    DT1.Columns.Add(New DataColumn(c.ToString, GetType(String)))
                Next c
                ds.Tables.Add(DT1)

            Else
                DT1 = ds.Tables(0)
            End If


            For r = 0 To dr1.Length - 1
                ' Entries share a row only while address \ 8 is unchanged, so 0, 2, 4 and 6 form
                ' one row, while 8 opens another.
                r2 = CInt(Math.Floor(dr1(r) / 8))

                Dim NewRow As DataRow
                NewRow = DT1.NewRow()
                NewRow(5) = ""
                If dr1(r) < &H10000 Then
                    NewRow(0) = H6(dr1(r))
                Else
                    NewRow(0) = H6(dr1(r))
                End If

                ' Unfilled word cells stay FFFF.
                For d = 1 To 4
                    NewRow(d) = H4(&HFFFF)
                    NewRow(5) += Chr(&HFF) + Chr(&HFF)
                Next d
                d = 1
                ' Takes at most four entries, and values are read through ind(i) rather than
                ' straight from val.
                For i = r To r + 3
                    If i = r Then
                        'antes de llenar la línea
                        NewRow(5) = ""
                    End If
                    If Not i < dr1.Length Then Exit For
                    c2 = CInt(Math.Floor(dr1(i) / 8))
                    If c2 <> r2 Then Exit For

                    NewRow(d) = H4(val(ind(i)))
                    'Valores ascii para la columna derecha de la grilla:
                    Dim c1 As Integer = Integer.Parse(Mid(NewRow(d), 3, 2), NumberStyles.HexNumber)
                    Dim c0 As Integer = Integer.Parse(Mid(NewRow(d), 1, 2), NumberStyles.HexNumber)
                    ' Bytes outside 33 to 126 are shown as 43, the "+" character.
                    If c1 < 33 Or c1 > 126 Then c1 = 43
                    If c0 < 33 Or c0 > 126 Then c0 = 43

                    NewRow(5) += Chr(c1) & Chr(c0)
                    d += 1
                Next i
                'rellenamos con Chr(255) los valores no alineados
                Do While Len(NewRow(5)) < 8
                    NewRow(5) += Chr(255)
                Loop
                If Len(NewRow(5)) > 8 Then NewRow(5) = Mid(NewRow(5), 1, 8)

                ' The outer Next then resumes at the first entry not placed in this row.
                r = i - 1

                DT1.Rows.Add(NewRow)

            Next r
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Zero-pads the hex text and keeps its last 4 digits; values above FFFF lose their upper
    ''' digits, and -1 gives "FFFF".
    ''' </summary>
    Public Shared Function H4(dr As Integer) As String
        Dim s As String = "0000" & Hex(dr)
        s = s.Substring(s.Length - 4, 4)
        Return s
    End Function
    ''' <summary>
    ''' Same as H4, but with six digits.
    ''' </summary>
    Public Shared Function H6(dr As Integer) As String
        Dim s As String = "0000000000" & Hex(dr)
        s = s.Substring(s.Length - 6, 6)
        Return s
    End Function
    ''' <summary>
    ''' Accumulates d = d * 16 + digit, for example "1F" gives 1 * 16 + 15 = 31; more than seven hex
    ''' digits overflow Integer.
    ''' </summary>
    Public Shared Function HexToDec(e As String) As Integer
        Dim d As Integer
        Dim i As Integer
        For i = 0 To e.Length - 1
            d = d * 16 + HexToDec1car(e.Substring(i, 1))
        Next i
        Return d
    End Function
    ''' <summary>
    ''' Letters A to F match in either case; any other character goes to Integer.Parse, so a
    ''' non-digit throws.
    ''' </summary>
    Public Shared Function HexToDec1car(e As String) As Integer
        e = e.ToUpper

        Select Case e
            Case "A"
                Return 10
            Case "B"
                Return 11
            Case "C"
                Return 12
            Case "D"
                Return 13
            Case "E"
                Return 14
            Case "F"
                Return 15
        End Select
        Return Integer.Parse(e)
    End Function


    ''' <summary>
    ''' With Addr1 empty, returns the highest address at or below addr; otherwise, the lowest
    ''' address at or above Addr1. The Boolean found flag comes back converted to String.
    ''' </summary>
    Public Function obtFuncion1(addr As String, ByRef rd As Integer, ByRef wr As Integer, ByRef Addr1 As String, ByRef addr2 As String,
                                ByRef extra1 As Object) As String
        Dim cn As Object
        Dim rs As Boolean

        Dim nextFunct As Boolean = False
        ' Decided before padding, because after padding Addr1 is never empty.
        If Addr1 <> "" Then nextFunct = True


        cn = openConn()
        If cn Is Nothing Then Return rs
        Dim cmd As New OleDbCommand

        ' Left-pads to 10 characters so that text comparison in SQL follows numeric order for hex
        ' addresses.
        Dim offs As String = "000000000000" & addr
        offs = Mid(offs, Len(offs) - 9, 10)
        addr = offs

        offs = "000000000000" & Addr1
        offs = Mid(offs, Len(offs) - 9, 10)
        Addr1 = offs


        ' OLE DB placeholders are positional, so parameters must be added in the order pic, then
        ' address.
        Dim s As String = "SELECT * FROM address WHERE pic=? "
        cmd.Parameters.AddWithValue("@pic", If(nomPic, ""))
        If Not nextFunct Then
            s &= " AND address<=? ORDER BY address"
            cmd.Parameters.AddWithValue("@address", addr)
        Else
            s &= " AND address>=? ORDER BY address"
            cmd.Parameters.AddWithValue("@address", Addr1)

        End If
        cmd.CommandText = s
        cmd.Connection = cn

        Dim dr As OleDbDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)

        rs = False
        Try
            ' Ascending order with no early exit leaves the last row read, which is the nearest at
            ' or below addr; nextFunct stops at the first row.
            Do While dr.Read()
                rd = CInt(dr("Read"))
                wr = CInt(dr("Write"))

                Addr1 = CStr(dr("Address"))
                addr2 = CStr(dr("last_Address"))
                extra1 = dr("extra")
                If extra1 Is DBNull.Value Then
                    extra1 = ""
                End If
                ' Also published to the form fields extra, zona and devId, with DBNull turned into
                ' "".
                extra = extra1

                If dr("zona") Is DBNull.Value Then
                    zona = ""
                Else
                    zona = dr("zona")
                End If
                If dr("ID") Is DBNull.Value Then
                    devId = ""
                Else
                    devId = dr("ID")
                End If

                rs = True
                If nextFunct Then Exit Do
            Loop

        Finally
            dr.Close()
            cn.Close()
        End Try
        cn = Nothing
        Return rs

    End Function

    ''' <summary>
    ''' db is appended to the startup path with no separator added; on failure it logs, shows a
    ''' message and returns Nothing, which callers must check for.
    ''' </summary>
    Public Function openConn()

        Try

            Dim cn As OleDbConnection = New OleDbConnection()
            Dim s As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & db

            cn.ConnectionString = s

            cn.Open()

            Return cn
        Catch ex As Exception

            dlg_Log.logfile(ex, db)
            MsgBox("Data base " & db & " not found")
            Return Nothing
        End Try



    End Function
    ''' <summary>
    ''' One-shot: the timer stops itself before showing frm4.
    ''' </summary>
    Private Sub TmrFrm4_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TmrFrm4.Tick
        Try
            TmrFrm4.Stop()

            frm4.Show()
            frm4.mostrar()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the panel on every tick; any exception is ignored.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Try
            panel1_refresh()

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' One-shot: it resumes the layout and marks the form as initiated.
    ''' </summary>
    Private Sub TmrInitialLayout_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TmrInitialLayout.Tick
        Try
            TmrInitialLayout.Stop()

            Me.ResumeLayout()
            initiated = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim salirOK As Boolean = True

        If Not salirOK Then
            e.Cancel = True
        Else
            If usb IsNot Nothing Then

            End If
        End If

    End Sub

End Class
