' Handles the main window's chrome, loads per-band frequency tables from text files, converts
' between capacitor values and frequencies by linear interpolation, and runs the shutdown
' sequence. setFrTable fills tblFr with rows of (capacitor value, frequency in Hz) for each file
' in tblFrNoms, plus a tblIniFin summary per band. getFr, getPosFromFreq and SetFrOLD read those
' rows. SetFrOLD also pushes the chosen band and capacitor value to state between conectar and
' desconectarDummy. Failures set the shared bError flag, which decides on closing whether memories
' and ArchivoGuardar are written.
Option Explicit On
Imports System
Imports System.IO.MemoryStream
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Threading
Imports System.Globalization
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'USB
    Public ReadOnly Property bIsConnected As Boolean
        Get
            ' True only when a usb object exists and reports itself open; a missing object counts
            ' as disconnected.
            If (usb IsNot Nothing) Then Return usb.IsOpen Else Return False
        End Get
    End Property

    ''' <summary>
    ''' Shared failure flag backed by bError1, set by many handlers and read in Form1_FormClosing to
    ''' pick between saving and showing an error message.
    ''' </summary>
    Public Shared Property bError As Boolean
        Get
            Return bError1
        End Get
        Set(value As Boolean)
            bError1 = value
        End Set
    End Property


    Private Sub ArchivoGuardar()
        Try
        Catch ex As Exception
            bError = True
            MessageBox.Show(ex.ToString())
        End Try
    End Sub

    Private Sub ArchivoLeer()
        Try
        Catch ex As Exception
            bError = True
        End Try
    End Sub

    Private Sub btnAbout_MouseDown(sender As Object, e As MouseEventArgs) Handles btnAbout.MouseDown
        ' A right click opens the context menu and returns before the pressed image is set, so the
        ' button keeps its current image.
        If e.Button = Windows.Forms.MouseButtons.Right Then Call menuContexto(sender, e) : Exit Sub
        sender.image = My.Resources.Boton_INTERR_ON
    End Sub

    Private Sub btnAbout_MouseHover(sender As Object, e As EventArgs) Handles btnAbout.MouseHover
        sender.Image = My.Resources.Boton_INTERR_OVER
    End Sub

    Private Sub btnAbout_MouseLeave(sender As Object, e As EventArgs) Handles btnAbout.MouseLeave
        sender.Image = My.Resources.Boton_INTERR_OFF
    End Sub

    Private Sub btnMinimize_MouseDown(sender As Object, e As MouseEventArgs) Handles btnMinimize.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then Call menuContexto(sender, e) : Exit Sub
        sender.image = My.Resources.Boton_ON
    End Sub

    Private Sub btnMinimize_MouseHover(sender As Object, e As EventArgs) Handles btnMinimize.MouseHover
        sender.Image = My.Resources.Boton_OVER
    End Sub

    Private Sub btnMinimize_MouseLeave(sender As Object, e As EventArgs) Handles btnMinimize.MouseLeave
        sender.Image = My.Resources.Boton_OFF
    End Sub

    Private Sub btnClose_MouseDown(sender As Object, e As MouseEventArgs) Handles btnClose.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then Call menuContexto(sender, e) : Exit Sub
            sender.Image = My.Resources.Boton_X_OFF
        Catch ex As Exception
            bError = True
        End Try
    End Sub

    Private Sub btnClose_MouseHover(sender As Object, e As EventArgs) Handles btnClose.MouseHover
        Try
            sender.Image = My.Resources.Boton_X_ON
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
            bError = True
        End Try
    End Sub

    Private Sub btnClose_MouseLeave(sender As Object, e As EventArgs) Handles btnClose.MouseLeave
        Try
            sender.Image = My.Resources.Boton_X_OVER
        Catch ex As Exception
            bError = True
        End Try
    End Sub

    Private Sub btnAbout_Click(sender As Object, e As EventArgs) Handles btnAbout.Click
        Dim f As New Form3
        f.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Maximized windows get a fixed single border; in any other state the form is borderless and
    ''' snapped back to the size of the Background resource.
    ''' </summary>
    Protected Overrides Sub OnResize(e As EventArgs)
        Try
            If Me.WindowState = FormWindowState.Maximized Then
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
            Else
                Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                Me.Width = My.Resources.Background.Width
                Me.Height = My.Resources.Background.Height
            End If
            ' The base call comes after the size change, so Resize subscribers see the final
            ' dimensions.
            MyBase.OnResize(e)

        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try

    End Sub

    'devuelve la frecuencia para el capacitor
    Function getFr(capacity As Integer, iBand As Integer) As String
        ' Returns "" when the band is out of range or any step fails, because the inner Catch
        ' swallows the exception without logging.
        Dim strFr As String = ""
        Try
            Try
                Dim i As Integer = iBand - 1
                If (i >= tblFr.Length) Then Return ""
                Dim iFound As Integer, iCap1 As Integer, iCap2 As Integer
                Dim fRes As Double
                ' Rows are expected in falling capacitor order: the scan stops at the first row
                ' after row 0 whose value is below capacity. If none is found, iFound ends at the
                ' last row, so the last segment is extrapolated.
                For iFound = 0 To tblFr(i).Length - 2
                    If (iFound <> 0) AndAlso tblFr(i)(iFound)(0) < capacity Then Exit For
                Next
                ' Mirroring with 511 - x and then undoing it leaves iCap1 and iCap2 equal to the
                ' raw table values. A table with a single row leaves iFound at 0, and the index -1
                ' throws inside the inner Try.
                iCap1 = CType((511 - tblFr(i)(iFound - 1)(0)), Integer)
                iCap2 = CType((511 - tblFr(i)(iFound)(0)), Integer)
                iCap2 = 511 - iCap2
                iCap1 = 511 - iCap1
                'nota: y=511-x
                fRes = CType((tblFr(i)(iFound - 1)(1) + (capacity - iCap1) * (tblFr(i)(iFound)(1) - tblFr(i)(iFound - 1)(1)) / (iCap2 - iCap1)), Double)
                ' Example: rows (400, 3,000,000) and (300, 4,000,000) with capacity 350 give 3e6 +
                ' (350-400)*1e6/(300-400) = 3,500,000 Hz, shown as "3.500 MHz" using the us
                ' culture.
                strFr = String.Format(us, "{0:##0.000} MHz", fRes / 1000000)
            Catch ex As Exception

            End Try
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
            bError = True
        End Try
        Return strFr
    End Function

    ''' <summary>
    ''' Maps a frequency in kHz to a band and capacitor value, sends both to state and updates
    ''' lblFr. Returns False while enUsoBtn is set, above 30 MHz on the fixed-range path, when
    ''' conectar fails, or on error.
    ''' </summary>
    Function SetFrOLD(ByRef freqKHz As Double) As Boolean
        If (enUsoBtn) Then Return False
        Dim b As Boolean = False
        Try
            Dim freq As Double = freqKHz * 1000
            Dim iFound As Integer, iBand As Integer = 0
            Dim iCap As Integer = 0

            ' Tables are loaded lazily here; with fewer than five bands loaded, the fixed ranges
            ' below are used instead.
            If (tblFr.GetLength(0) < 5) Then
                setFrTable()
            End If
            If (tblFr.GetLength(0) < 5) Then
                If freq < 3000000 Then
                    iBand = 1
                    If freq < 1700000 Then
                        freq = 0 : iCap = 0
                    Else
                        ' Each fixed band is spread linearly over 0..511. For example, 4 MHz in
                        ' band 2 gives (1e6/2e6)*511 = 255.5, which CType rounds to 256. Below 1.7
                        ' MHz, both the frequency and the value are zeroed.
                        iCap = CType(((freq - 1700000) / (3000000 - 1700000) * 511), Integer)
                    End If
                ElseIf freq < 5000000 Then
                    iBand = 2
                    iCap = CType(((freq - 3000000) / (5000000 - 3000000) * 511), Integer)
                ElseIf freq < 9000000 Then
                    iBand = 3
                    iCap = CType(((freq - 5000000) / (9000000 - 5000000) * 511), Integer)
                ElseIf freq < 15000000 Then
                    iBand = 4
                    iCap = CType(((freq - 9000000) / (15000000 - 9000000) * 511), Integer)
                ElseIf freq < 30000000 Then
                    iBand = 5
                    iCap = CType(((freq - 15000000) / (30000000 - 15000000) * 511), Integer)
                Else
                    b = False
                    Exit Try
                End If
            Else
                ' Picks the first band whose last row reaches the target frequency. If no band
                ' reaches it, the loop leaves iFound one past the end.
                For iFound = 0 To tblFr.Length - 1
                    If tblFr(iFound)(tblFr(iFound).Length - 1)(1) >= freq Then Exit For
                Next
                ' Frequencies above every table fall into the last band with capacitor value 0.
                If (iFound > tblFr.Length - 1) Then
                    iFound = tblFr.Length - 1
                    iBand = iFound + 1
                    iCap = 0
                Else
                    iBand = iFound + 1
                    If iFound < 0 Then iFound = 0
                    If iFound > 5 Then iFound = 5
                    ' Frequencies below the first band's first row are raised to that row, so the
                    ' interpolation never starts left of the table.
                    If freq < tblFr(0)(0)(1) Then freq = tblFr(0)(0)(1)
                    Dim iBandEnc As Integer = iFound
                    Const iGrade As Byte = 1

                    Dim i As Integer, fr As Double, iCap1 As Integer, iCap2 As Integer
                    ' Finds the first row from index 1 whose frequency exceeds the target; past
                    ' the end, i is clamped to the last row so the last segment is used.
                    For i = iGrade To tblFr(iFound).Length - 1
                        If tblFr(iBandEnc)(i)(1) > freq Then Exit For
                    Next
                    If i >= tblFr(iBandEnc).Length Then i = tblFr(iBandEnc).Length - 1
                    iCap1 = CType(tblFr(iBandEnc)(i - 1)(0), Integer)
                    iCap2 = CType(tblFr(iBandEnc)(i)(0), Integer)

                    ' Interpolates the capacitor value between rows i-1 and i. For example, (400,
                    ' 3e6) and (300, 4e6) at 3.25e6 give 400 - 0.25e6*100/1e6 = 375.
                    fr = (iCap1 - (((freq - tblFr(iBandEnc)(i - 1)(1))) * (iCap1 - iCap2)) / (tblFr(iBandEnc)(i)(1) - tblFr(iBandEnc)(i - 1)(1)))
                    iCap = CType(fr, Integer)
                    iBand = iBandEnc + 1
                End If

            End If
            ' Negative results from extrapolation are clamped to 0 before being sent.
            bSetFr = True
            If iCap < 0 Then iCap = 0
            Try
                enUsoBtn = False

                ' A failed connection jumps to Salir, so b stays False, but the Finally below
                ' still runs desconectarDummy.
                If (conectar(False, True) = False) Then GoTo salir

                state.setBand(iBand, True)
                state.curState.Paso = 2 'para que no lo resetee el thread, ver stop paso=1.

                state.curState.setC(iCap, True)
                lblFr.Text = String.Format(us, "{0:##.##0 MHz}", freq / 1000000)
                b = True
            Catch ex As Exception
                dlg_Log.logfile(ex, "")
                bError = True
            Finally
                desconectarDummy()
            End Try
Salir:
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
            bError = True
            bSetFr = False
            Return False
        Finally
            enUsoBtn = False
        End Try
        Return b

    End Function
    ''' <summary>
    ''' Inverse of getFr: scans rows for the first one after row 0 whose frequency exceeds freq,
    ''' interpolates a capacitor value and converts it with getPosFromCVal. On an exception it logs,
    ''' sets bError and returns 0, the function's default value.
    ''' </summary>
    Function getPosFromFreq(ByRef freq As Double, iBand As Integer) As Integer
        Dim iFound As Integer, iCap1 As Integer, iCap2 As Integer
        Dim fRes As Double

        Try
            Try
                Dim i As Integer = iBand - 1
                If (i >= tblFr.Length) Then Return ""
                For iFound = 0 To tblFr(i).Length - 2
                    If (iFound <> 0) AndAlso tblFr(i)(iFound)(1) > freq Then Exit For
                Next
                iCap1 = tblFr(i)(iFound - 1)(0)
                iCap2 = tblFr(i)(iFound)(0)
                ' Same linear form as in getFr, with the axes swapped: the capacitor value is
                ' interpolated along frequency.
                fRes = CType((iCap1 + (freq - tblFr(i)(iFound - 1)(1)) * (iCap2 - iCap1) / (tblFr(i)(iFound)(1) - tblFr(i)(iFound - 1)(1))), Double)
                Return getPosFromCVal(CType(fRes, Integer), iBand)

            Catch ex As Exception
                dlg_Log.logfile(ex, "")
                bError = True
            End Try
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
            bError = True
        End Try

    End Function
    ''' <summary>
    ''' Looks for nom first beside the executable, then in each immediate subdirectory of the
    ''' current directory. If the file is not found, it returns the last path tried rather than "".
    ''' </summary>
    Public Shared Function getNomPath(nom As String) As String
        Dim s As String = ""
        Try
            Dim [aS] As String() = Split(Application.ExecutablePath, "\")
            ' Dropping the last path element removes the executable's file name and leaves its
            ' folder.
            ReDim Preserve [aS]([aS].Length - 2)
            Dim p As String = Join([aS], "\")
            s = p + "\" + nom
            If (System.IO.File.Exists(s)) Then Return s
            For Each sD As String In System.IO.Directory.GetDirectories(System.IO.Directory.GetCurrentDirectory)
                s = sD + "\" + nom
                If (System.IO.File.Exists(s)) Then Return s
            Next
        Catch ex As Exception

        End Try
        Return s
    End Function
    ''' <summary>
    ''' Builds tblFr and tblIniFin for every file in tblFrNoms. Each band must be complete before
    ''' its tblIniFin pairs are filled, because that step reads the band back through
    ''' getPosFromFreq.
    ''' </summary>
    Public Sub setFrTable()
        Try
            Dim i As Integer, j As Integer
            Dim iLine As Integer = 0

            For i = 0 To tblFrNoms.Length - 1
                Dim st As New IO.FileStream(getNomPath(tblFrNoms(i)), IO.FileMode.Open, IO.FileAccess.Read)
                Dim r As New IO.StreamReader(st)
                Dim s0 As String = r.ReadToEnd()
                r.Close()
                Dim ss0() As String = Split(s0, vbCrLf)
                ReDim Preserve tblFr(0 To i)
                ReDim Preserve tblIniFin(0 To i)
                iLine = 0
                ReDim Preserve tblFr(i)(0 To iLine)
                ' The first five slots hold the first capacitor value, the first frequency in MHz,
                ' the position of the first value, the step count, and the position of the latest
                ' value.
                ReDim Preserve tblIniFin(i)(0 To 5 - 1)
                Dim freq1 As Double = 0, a() As String, iCap As Integer, fr As Double

                For j = 0 To ss0.Length - 1
                    ss0(j) = Trim(ss0(j))
                    If ss0(j) = "" Then Continue For
                    ' Lines are split on runs of whitespace; lines with fewer than two fields are
                    ' skipped without error.
                    a = System.Text.RegularExpressions.Regex.Split(ss0(j), "\s+")
                    If a.Length > 1 Then
                        ' A bad field shows its 1-based line number and asks the form to close;
                        ' the loop itself keeps going.
                        If Integer.TryParse(a(0), iCap) = False Then
                            MsgBox("Found error for capacity in line " + (1 + j).ToString() + vbCrLf + "in " + tblFrNoms(i) + ": " + a(0))
                            Me.Close()
                        End If
                        If Double.TryParse(a(1), NumberStyles.Number, us, fr) = False Then
                            MsgBox("Found error for frequency in line " + (1 + j).ToString() + vbCrLf + "in " + tblFrNoms(i) + ": " + a(1))
                            Me.Close()
                        End If
                        ReDim Preserve tblFr(i)(0 To iLine)
                        ReDim Preserve tblFr(i)(iLine)(0 To 1)
                        tblFr(i)(iLine)(0) = CType(iCap, Decimal)
                        ' Frequencies in the files are in MHz and are stored here in Hz.
                        tblFr(i)(iLine)(1) = CType(fr * 1000000, Decimal) 'en Hz
                        If iLine = 0 Then
                            tblIniFin(i)(0) = iCap
                            tblIniFin(i)(1) = fr
                            tblIniFin(i)(2) = getPosFromCVal(iCap, -1)
                        End If
                        ' Recomputed on every row, so after the last row it holds the first value
                        ' minus the last value.
                        tblIniFin(i)(3) = tblIniFin(i)(0) - iCap 'cantidad steps
                        tblIniFin(i)(4) = getPosFromCVal(iCap, -1)

                        iLine += 1
                        ' From the second row on, each change in whole MHz appends two slots. For
                        ' example, rows at 3.8 and 4.1 MHz append 4 and an empty slot.
                        If iLine > 1 Then
                            If Math.Floor(fr) <> Math.Floor(freq1) Then
                                ReDim Preserve tblIniFin(i)(0 To tblIniFin(i).Length + 1)
                                tblIniFin(i)(tblIniFin(i).Length - 2) = Math.Floor(fr)
                            End If
                        End If
                        freq1 = fr
                    End If
                Next
                ' Fills each empty slot after index 5 with the position of the preceding whole-MHz
                ' value, converted to Hz.
                For j = 5 To tblIniFin(i).Length - 1 Step 2
                    freq1 = tblIniFin(i)(j) : tblIniFin(i)(j + 1) = getPosFromFreq(freq1 * 1000000, i + 1)
                Next
            Next
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
            bError = True
        End Try
    End Sub


    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The static guard is never reset, so the closing sequence runs at most once even if Close
        ' is requested again.
        Static bInProgress As Boolean = False
        If (bInProgress) Then Exit Sub
        Try
            bInProgress = True

            conectar(False, False) 'aca desconect
            state.setBand(0, True)
            bNeedsToClose = True
            Call tareasClose()
            If Not (formDevStatus Is Nothing) Then formDevStatus.Close() 'nuevo 15/2/21 RENREVEL 2021

        Catch ex As Exception
        End Try
        ' Each stage has its own Try, so a failure in one still lets the later stages run.
        Try
            If (bError = False) Then
                If Not (state Is Nothing) Then Memories.writeMemoriesString(state.memAllToString())
            Else
                MsgBox("There has been an error. Application is about to close.")
            End If
            If (Len(PTTmsg) <> 0) Then
                dlg_Log.logfile(Nothing, PTTmsg)
                MsgBox(PTTmsg)
                MsgBox("There has been an error. Application is about to close.")
            End If

        Catch ex As Exception
        End Try
        ' The exit line is written in Finally, so it is logged even if ArchivoGuardar fails.
        Try
            If (bError = False) Then ArchivoGuardar()

        Catch
        Finally
            Try
                Dim dT As New Date(DateAndTime.Now.Ticks)
                Call dlg_Log.logfile(Nothing, "------------- EXIT ------------" & dT.ToLongDateString() & " " & dT.ToLongTimeString())
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Stops the timer, raises bStopPaso_x_1 and disconnects. The guard is cleared in Finally, so
    ''' it only blocks re-entry while a call is still running.
    ''' </summary>
    Public Sub tareasClose()
        Static bInProgress As Boolean = False
        If (bInProgress) Then Exit Sub
        Try
            bInProgress = True

            Timer1.Stop()
            bStopPaso_x_1 = True
            Try
                Call desconectar()
            Catch ex As Exception

            End Try

        Catch e1 As Exception
        Finally
            bInProgress = False
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing until initiated is set; after that, every activation moves focus to tbMemDummy.
    ''' </summary>
    Private Sub Form1_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Not (initiated) Then Exit Sub
        tbMemDummy.Focus()
    End Sub


End Class
