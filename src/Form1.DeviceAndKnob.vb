' Builds the main window on load and drives the device connection, the tuning knob, the mouse
' wheel and clicks on the dial panel. Load creates the memory text boxes and picture-box arrays,
' probes the USB serial device, creates the shared state, swaps in the custom dial panel, loads
' settings and stored memories, then draws everything and starts the timers. registerHandlers
' searches for the port on a worker thread and routes to device_Attached or device_Detached, which
' open or close the port, show the status form through TmrFrm4 and restart or stop Timer1. Knob
' drags, wheel turns and panel clicks all change the C value through state.curState and then
' redraw. The shared flag enUsoBtn, together with Static guard flags, stops these handlers from
' re-entering one another.
Option Explicit On
Option Infer Off

#Const en_GpsTime = False


Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Threading
Imports System.IO

Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FirmwareUpdateToolStripMenuItem.Enabled = False
        FirmwareUpdateToolStripMenuItem.Visible = False
        ' The firmware update menu is hidden unless a serviceupdate.txt file sits in the startup
        ' folder.
        If IO.File.Exists(Application.StartupPath & "\serviceupdate.txt") Then
            FirmwareUpdateToolStripMenuItem.Enabled = True
            FirmwareUpdateToolStripMenuItem.Visible = True
        End If

        ' mi keeps this form so device_Attached can reach frm4 and TmrFrm4 through it.
        mi = Me

        Me.SuspendLayout()

        'pendiente de remove de Panel1 en DISEÑO
        Dim StartT As New DateTime(Now.Ticks)   ' constructor with a ticks value = number of 100-ns intervals since 0001-01-01
        dlg_Log.logfile(Nothing, "------------- START ------------" & StartT.ToLongDateString & " " & StartT.ToLongTimeString)

        ' Panel1 is only taken off the form here; its size and location are still read further
        ' down to build its C_Panel replacement.
        Me.Controls.Remove(Panel1)

        '' cajas de texto de las memorias

        Dim x As Integer = 545                  'coordinada X de izquierda
        Dim Y As Integer = 276
        Dim wMarco As Integer = 26
        '-----------------
        Dim i As Integer

        ' create a dummy TextBox control to capture focus
        tbMemDummy = New AlphaBlendTextboxVB(False)
        ' Text and background share the colour (43,43,45), so the dummy box stays invisible; both
        ' KeyDown and TextChanged are routed to tbMemDummy_KeyDown.
        tbMemDummy.Location = New System.Drawing.Point(x + 100, Y - 30)
        tbMemDummy.BackAlpha = 0
        tbMemDummy.BackColor = Color.FromArgb(43, 43, 45)
        tbMemDummy.ForeColor = Color.FromArgb(43, 43, 45)
        tbMemDummy.BorderStyle = BorderStyle.None
        tbMemDummy.TabStop = False
        Me.Controls.Add(tbMemDummy)
        AddHandler tbMemDummy.KeyDown, AddressOf tbMemDummy_KeyDown
        AddHandler tbMemDummy.TextChanged, AddressOf tbMemDummy_KeyDown
        ' -----
        Dim vdY As Integer() = {-1, 2, 0, 1, 2}
        For i = 0 To vtbTxtMem.Length - 1
            vtbTxtMem(i) = New AlphaBlendTextboxVB(True)
            With vtbTxtMem(i)
                .Location = New System.Drawing.Point(x, Y + vdY(i))
                .TabStop = False
                .BorderStyle = BorderStyle.None
                .BackAlpha = 0
                .BackColor = Color.White
                .ForeColor = Color.Black
                .Font = New System.Drawing.Font("Arial Black", 12.0F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
                .Width += 25
                Y += wMarco

                Me.Controls.Add(vtbTxtMem(i))
                AddHandler vtbTxtMem(i).KeyDown, AddressOf tbMem1_KeyDown
                AddHandler vtbTxtMem(i).TextChanged, AddressOf tbMem1_TextChanged
            End With
            ' Each generated box is also kept in its named field, tbMem1 to tbMem5, in array
            ' order.
            Select Case i
                Case 0 : tbMem1 = vtbTxtMem(i)
                Case 1 : tbMem2 = vtbTxtMem(i)
                Case 2 : tbMem3 = vtbTxtMem(i)
                Case 3 : tbMem4 = vtbTxtMem(i)
                Case 4 : tbMem5 = vtbTxtMem(i)
            End Select

            Me.Controls.Add(vtbTxtMem(i))
        Next

        ' The order inside these arrays fixes the index mapping used by dspPictBoxes. For example,
        ' band index 0 is the bypass picture and attenuator index 0 is pbAtt0.
        vpbBands = New PictureBox() {pbBandByPass, pbBandA, pbBandB, pbBandC, pbBandD, pbBandE, pbBandF}
        vpbAtt = New PictureBox() {pbAtt0, pbAtt6, pbAtt12, pbAtt18}
        vpbStep = New PictureBox() {pbStep1, pbStep2, pbStep5, pbStep10}
        vpbMem = New PictureBox() {pbMem1, pbMem2, pbMem3, pbMem4, pbMem5}
        vpbAnt = New PictureBox() {pbAnt1, pbAnt2}
        maxKnobImgs = ImageKnob.Images.Count
        pbKnob = ctrKnob
        ' initiated is True only while setFrTable runs.
        initiated = True

        setFrTable()
        initiated = False

        ' registerHandlers runs before state exists, so device_Attached can fire while state is
        ' still Nothing; its Nothing check and Try blocks absorb that.
        registerHandlers()
        state = New estado(Me)

        Panel2 = New C_Panel(Me, Panel1.Width, Panel1.Height, Panel1.Location)
        ' Panel1 appears in a Handles clause, so it is WithEvents. Assigning Panel2 to it
        ' therefore moves Panel1_MouseClick onto the new C_Panel.
        Panel1 = Panel2

        '-----
        vpbTxt = New PictureBox() {pbBA, pbBB, pbBC, pbBD, pbBC, pbBD, pbBE, pbBF}
        ' Each LED sits 7 px in from the left edge of the first picture in its group, aligned with
        ' that picture's bottom.
        pbLedBand.Location = New Point(vpbBands(0).Location.X + 7, vpbBands(0).Bottom - pbLedBand.Height)
        pbLedAtt.Location = New Point(vpbAtt(0).Location.X + 7, vpbAtt(0).Bottom - pbLedBand.Height - 2)
        pbLedAnt.Location = New Point(vpbAnt(0).Location.X + 7, vpbAnt(0).Bottom - pbLedAnt.Height - 2)

        state.frm = Me

        ' The amplifier and attenuator LEDs are shown only when the current band is not 0.
        Dim bAtt As Boolean = False
        If state.cur_iBand = 0 Then
            bAtt = False
        Else
            bAtt = True
        End If

        pbLedAmp.Visible = bAtt
        pbLedAnt.Visible = True
        pbLedAtt.Visible = bAtt

        '***************  inicializa estado ************** True ó False

        state.setBand(0, True)

        ' If reading the memories fails, the text is empty and none are parsed; parse errors are
        ' ignored as well, so startup always goes on.
        ArchivoLeer()

        Dim memoriasTxt As String
        Try
            memoriasTxt = Memories.readMemoriesString()
        Catch ex As Exception
            memoriasTxt = ""
        End Try
        If memoriasTxt.Length <> 0 Then
            Try
                state.parseAllMemories(memoriasTxt)
            Catch ex2 As Exception
            End Try
        End If


        dspAll()
        tmr1Start()                     ' arranca timer1 que toma iteraciones de usb2Serial (tx de datos serie sin wait)
        ' TmrInitialLayout fires after 2000 ms and Timer2 every 300 ms.
        TmrInitialLayout.Interval = 2000
        TmrInitialLayout.Start()
        Timer2.Interval = 300
        Timer2.Start()
    End Sub
    '=====================================================================================================
    ''' <summary>
    ''' conectar usb
    ''' </summary>
    ''' <returns>
    ''' Return code
    ''' </returns>
    ''' <remarks></remarks>
    Function conectar(bDspMsg As Boolean, Optional ByVal bStart_Timer1 As Boolean = True) As Boolean
        Static ini As Boolean = True
        Dim rt As Boolean = False
        Dim estadoInicial As Boolean = enUsoBtn
        ' enUsoBtn doubles as a busy flag: when it is already set, the call is refused with False
        ' before the Try, so the Finally block does not run.
        If enUsoBtn Then
            Return False
        End If

        Try
            enUsoBtn = True
            ' True comes back only when bIsConnected is already set. Otherwise Timer1 is stopped
            ' and rt, still False, is returned.
            If bIsConnected Then
                Return True
            End If

            Try
                Timer1.Stop()
            Catch ex As Exception
                dlg_Log.logfile(ex, "")
                bError = True
            End Try
        Finally
            ' This restores the flag to its value on entry, which here is always False because a
            ' set flag returns earlier.
            enUsoBtn = estadoInicial
        End Try

        Return rt
    End Function
    Sub desconectar()
        Try
            ' The timer is stopped first and given 10 ms, so no Timer1 tick works on the port
            ' while it closes.
            Timer1.Stop()
            System.Threading.Thread.Sleep(10)

            Try
                If usb.IsOpen Then
                    ' The lock is taken on a string literal, and .NET interns literals, so this
                    ' and desconectarDummy2 lock the same object.
                    SyncLock "desconDummy2"
                        usb.Close()
                    End SyncLock
                End If
                tareasClose()

            Catch ex As Exception
            End Try

            ' An error while closing is swallowed by the inner Catch, so band 0 is still reset
            ' afterwards.
            If state IsNot Nothing Then
                state.setBand(0, False)
            End If
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
            bError = True
        End Try
    End Sub

    Sub desconectarDummy2()
        Try
            Timer1.Stop()
            ' Same close as desconectar, but without tareasClose or resetting the band.
            If usb.IsOpen Then
                SyncLock "desconDummy2"
                    usb.Close()
                End SyncLock
            End If
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' This has no body, so the calls to it after each wheel step in mouseWheel2 do nothing.
    ''' </summary>
    Sub desconectarDummy()
    End Sub

    Sub grabarTablas()
        Dim nErr As Integer
        Timer1.Stop()
        ' The flag is cleared so that conectar does not refuse the call. The write then goes ahead
        ' only if conectar returns True, which means only when already connected.
        enUsoBtn = False

        If conectar(False, False) = False Then
            MsgBox("There is no conection to the device.")
            Return
        End If
        ' The flag is set here, which blocks the knob and panel handlers while the confirmation
        ' dialogs are open.
        enUsoBtn = True
        Dim dlgr As DialogResult
        dlgr = MsgBox("Write tables?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If dlgr <> Windows.Forms.DialogResult.Yes Then
            Return
        End If

        dlgr = MsgBox("Don't stop the process, wait untill finished !! Continue?", MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, "Warning!")
        If dlgr <> Windows.Forms.DialogResult.OK Then
            Return
        End If

        ' From this point on, the Finally block always re-enables the buttons, whether the write
        ' succeeds, fails or throws.
        EnableDisableBtns(False)
        Dim initialPos As Integer = 120
        Dim oTablas As New Tablas(Me, initialPos)

        Try
            Me.Cursor = Cursors.WaitCursor
            nErr = 0
            Timer1.Stop()

            ' The 200 ms pause and DoEvents let the stopped timer and pending UI messages settle
            ' before Tablas.grabar talks to the device.
            Threading.Thread.Sleep(200)
            Application.DoEvents()
            enUsoBtn = False
            ' On failure, nErr as reported by grabar is logged, the port is closed and bError is
            ' set; Timer1 is restarted only on success.
            If oTablas.grabar(nErr) Then
                Me.Cursor = Cursors.Default
                MsgBox("Write tables succeeded.", MsgBoxStyle.Information)
                tmr1Start()
                enUsoBtn = False
            Else
                dlg_Log.logfile(Nothing, "Error while writting tables, nErr=" & nErr.ToString)

                Me.Cursor = Cursors.Default
                MsgBox("Error while writting tables.")
                desconectarDummy2()
                bError = True
            End If
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
            MsgBox("Error while writting tables.")
            desconectarDummy2()
            bError = True
        Finally
            EnableDisableBtns(True)
        End Try
    End Sub

    Public Sub registerHandlers()
        ' The Static flag blocks nested calls and is cleared in Finally, so a later call can
        ' search again.
        Static bCerroja As Boolean = False
        If bCerroja Then Return
        bCerroja = True

        Try
            Dim objParam As New FenmeLin.USB.sComObj
            objParam.VID = VID
            objParam.PID = PID
            objParam.usb1 = usb
            ' SearchComPort gets the VID, PID and usb object in sComObj. Join blocks the UI thread
            ' until the search ends, and only then is sCom read.
            Dim th As New Thread(AddressOf FenmeLin.USB.SearchComPort)
            th.Start(objParam)
            th.Join()                   ' wait thread to be finished. repeat if many devices are to be detected

            ' A non-zero sCom length counts as attached. If sCom is Nothing, reading Length
            ' throws, the empty Catch swallows it and neither handler runs.
            If objParam.sCom.Length Then device_Attached() Else device_Detached()

        Catch ex As Exception

        Finally
            bCerroja = False
        End Try
    End Sub
    '==============================================================================
    Private Sub device_Attached() Handles usb.Attached
        Try

            If bIsConnected Then
            End If


            ' The connection state is captured before opening, so the status form and band reset
            ' appear only on a fresh connection.
            Dim bWasConnected As Boolean = bIsConnected
            If usb.IsOpen = False Then usb.FindDeviceAndOpen()


            If usb.IsOpen Then
                Dim bDspMsg As Boolean = False
                ' bConnLost is set by device_Detached, so the message flag passed to conectar is
                ' True only after a previous detach.
                If bConnLost Then
                    bDspMsg = True
                End If
                If bWasConnected = False Then
                    ' The status form is created with an empty label, and TmrFrm4 handles it 50 ms
                    ' later.
                    mi.frm4 = New formDevStatus
                    mi.frm4.lbltxt = ""
                    mi.TmrFrm4.Interval = 50
                    mi.TmrFrm4.Start()
                    prueba = False
                    If state IsNot Nothing Then
                        state.setBand(0, True)
                    End If
                End If
                ' Only on success is bStopPaso_x_1 cleared, which re-enables knob moves, and
                ' Timer1 restarted; errors in either step are ignored.
                If conectar(bDspMsg) Then
                    Try
                        bStopPaso_x_1 = False
                        state.setBand(0, True)
                    Catch ex As Exception
                    End Try

                    Try
                        Application.DoEvents()
                        tmr1Start()
                    Catch ex As Exception
                    End Try
                End If

            End If
        Catch ex2 As Exception
        End Try
    End Sub
    '------------------------------------------------------ usb
    Private Sub device_Detached() Handles usb.Detached
        ' The Static flag makes a second detach event arriving during handling return at once.
        Static bCerroja As Boolean = False
        If bCerroja Then Return
        Try
            bCerroja = True
            ' This marks the loss so that the next attach passes True for bDspMsg.
            bConnLost = True
            Timer1.Stop()
            desconectar()
            Try
            Catch ex As Exception

            End Try

            ' The status form is shown with label "off" through TmrFrm4, the same way attach shows
            ' it.
            frm4 = New formDevStatus
            frm4.lbltxt = "off"
            TmrFrm4.Interval = 50
            TmrFrm4.Start()
            Application.DoEvents()

        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        Finally
            bCerroja = False
        End Try
    End Sub
    Sub dspPictBoxes()
        Try
            Dim i As Integer
            ' The loop runs over the band pictures, the largest group, and each inner check keeps
            ' its index inside the smaller step, memory and text-box arrays.
            For i = 0 To vpbBands.Length - 1
                If i < vpbStep.Length Then
                    Dim paso As Integer = -1
                    ' Step index i maps to steps 1, 2, 5 and 10; only the picture whose value
                    ' equals curState.Paso gets step_on.
                    Select Case i
                        Case 0 : paso = 1
                        Case 1 : paso = 2
                        Case 2 : paso = 5
                        Case 3 : paso = 10
                    End Select
                    If state.curState.Paso <> paso Then
                        vpbStep(i).Image = My.Resources.step_off
                    Else
                        vpbStep(i).Image = My.Resources.step_on
                    End If

                End If
                If i < vpbMem.Length Then
                    ' Image 0 marks an empty memory slot and image 1 a stored one.
                    If ImageMemBand.Images.Count Then
                        If state.memory(i) Is Nothing Then
                            vpbMem(i).Image = ImageMemBand.Images(0)
                        Else
                            vpbMem(i).Image = ImageMemBand.Images(1)
                        End If
                    End If
                End If
                If i < vtbTxtMem.Length AndAlso state IsNot Nothing AndAlso state.memory(i) IsNot Nothing Then
                    vtbTxtMem(i).Text = state.memory(i).txt
                ElseIf i < vtbTxtMem.Length AndAlso oldBand <> state.cur_iBand Then
                    vtbTxtMem(i).Text = ""
                End If

            Next

            ' resalta banda actual
            i = state.cur_iBand
            ' alinea el led a la banda actual
            pbLedBand.Location = New Point(vpbBands(i).Location.X + 7, vpbBands(i).Bottom - pbLedBand.Height)

            ' Band 0 hides the amplifier and attenuator LEDs and drops bmpFr and bmpC.
            If state.cur_iBand = 0 Then
                pbLedAmp.Visible = False
                pbLedAtt.Visible = False
                bmpFr = Nothing
                bmpC = Nothing
            Else
                pbLedAmp.Visible = True
                pbLedAtt.Visible = True
                '
                ' encendido del led de attenuador
                '
                i = state.bandas(state.cur_iBand).Att
                ' alinea el led del Att a la banda actual
                pbLedAtt.Location = New Point(vpbAtt(i).Location.X + 7, vpbAtt(i).Bottom - pbLedBand.Height)

                '
                ' encendido del led de amplificador
                '
                If state.bandas(state.cur_iBand).Ampl Then
                    pbLedAmp.Visible = True
                Else
                    pbLedAmp.Visible = False
                End If
            End If

            '                                - - - Led ANT '
            i = state.bandas(state.cur_iBand).Ant
            ' An antenna index of -1 leaves the antenna LED where it was.
            If i > -1 Then
                pbLedAnt.Location = New Point(vpbAnt(i).Location.X + 7, vpbAnt(i).Bottom - pbLedAnt.Height - 2)
            End If

        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    Private Sub Form1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Dim nVueltas As Integer
        ' Only the sign of Delta is used, so each event is one step whatever its size. For
        ' example, with Paso 5, CVal 100 and the wheel turned up, setC gets 105.
        nVueltas = IIf(e.Delta > 0, 1, -1)

        Try
            state.curState.setC(state.curState.CVal + state.curState.Paso * nVueltas, True)
        Catch ex As Exception
            bError = True
        End Try
        ' ts records the time of the last wheel event.
        ts = New TimeSpan(Now.Ticks)
    End Sub
    Public Sub mouseWheel2(ByVal nVueltas As Integer)
        Dim nNotches As Integer = 0

        Try
            ' Direction is the opposite of Form1_MouseWheel: a positive delta lowers C and a
            ' negative one raises it.
            If nVueltas > 0 Then
                Try
                    conectar(False)
                    ' CInt rounds half to even, so 180/120 gives 2 notches, while 60/120 gives 0
                    ' and is forced to 1.
                    nNotches = CInt(nVueltas / 120)
                    If nNotches = 0 Then
                        nNotches = 1
                    End If
                    ' Steps count from the stored minimum, not from CVal, unless CVal is lower.
                    ' Traced: min 100, CVal 120, Paso 2 and delta 240 give min 96 and setC(96).
                    If state.curState.CVal < minValCmouseWheel Then
                        minValCmouseWheel = state.curState.CVal
                    End If
                    minValCmouseWheel -= (state.curState.Paso * nNotches)
                    state.curState.setC(minValCmouseWheel, True)
                    desconectarDummy()
                Catch ex As Exception
                    bError = True
                End Try
            ElseIf nVueltas < 0 Then
                Try
                    conectar(False)
                    nNotches = CInt((-nVueltas) / 120)
                    If nNotches = 0 Then
                        nNotches = 1
                    End If
                    ' This mirrors the minimum case, with maxValCmouseWheel only ever moving up.
                    If state.curState.CVal > maxValCmouseWheel Then
                        maxValCmouseWheel = state.curState.CVal
                    End If
                    maxValCmouseWheel += (state.curState.Paso * nNotches)
                    state.curState.setC(maxValCmouseWheel, True)
                    desconectarDummy()
                Catch ex As Exception
                    bError = True
                End Try
            End If
            panel1_refresh()
        Catch ex As Exception
            bError = True
        Finally
            ' The flag is cleared on every exit, whatever its value was on entry.
            enUsoBtn = False
        End Try
    End Sub

    Private Sub Step_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbStep1.Paint, pbStep2.Paint, pbStep5.Paint, pbStep10.Paint
        '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - 

        Dim pb As PictureBox = DirectCast(sender, PictureBox)

        '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
        Dim i As Integer
        For i = 0 To vpbStep.Length - 1
            ' When no name matches, i ends at vpbStep.Length.
            If (vpbStep(i).Name = pb.Name) Then Exit For
        Next

        Dim f As New Font("Arial", 10, FontStyle.Bold)
        ' The last vPaso entry is drawn 3 px further left than the others.
        If i = vPaso.Length - 1 Then
            e.Graphics.DrawString("x" & vPaso(i).ToString, f, Brushes.White, New Point(2, 7))
        Else
            e.Graphics.DrawString("x" & vPaso(i).ToString, f, Brushes.White, New Point(5, 7))
        End If
        f.Dispose()
    End Sub
    Private Sub MemBand_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbMem1.Paint, pbMem2.Paint, pbMem3.Paint, pbMem4.Paint, pbMem5.Paint
        '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -

        Dim pb As PictureBox = DirectCast(sender, PictureBox)
        '- - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - - -
        Dim n As Integer = Integer.Parse(Strings.Right(pb.Name, 1))

        Dim f As New Font("Arial", 10, FontStyle.Bold)
        e.Graphics.DrawString(n.ToString, f, Brushes.White, New Point(3, -2))
        f.Dispose()
    End Sub

    Private Sub ctrKnob_MouseDown(sender As Object, e As MouseEventArgs) Handles ctrKnob.MouseDown
        ' A right click opens the context menu. A left click starts a drag from the current screen
        ' position of the pointer.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            menuContexto(sender, e)
        Else
            bKnobDrag = True
            KnobPos = New Point(MousePosition)
        End If
    End Sub

    Private Sub ctrKnob_MouseLeave(sender As Object, e As EventArgs) Handles ctrKnob.MouseLeave
        bKnobDrag = False
    End Sub

    Private Sub ctrKnob_MouseMove(sender As Object, e As MouseEventArgs) Handles ctrKnob.MouseMove
        Static b As Boolean = False

        ' b blocks re-entry into this handler, and enUsoBtn or bStopPaso_x_1 suppresses knob moves
        ' entirely.
        If b Then Return
        If enUsoBtn OrElse bStopPaso_x_1 Then Return

        Try
            enUsoBtn = True
            b = True
            If bKnobDrag Then
                Dim xHalf As Integer = IIf(e.Location.X < ctrKnob.Width / 2, 0, 1)         ' si puntero en mitad izda de pbKnob
                Dim yHalf As Integer = IIf(e.Location.Y < ctrKnob.Height / 2, 0, 1)     ' si puntero en mitad sup de pbKnob
                ' Both deltas are in screen coordinates against KnobPos and are clamped to -1..1.
                ' For example, a 4 px move to the right counts as 1, so each event changes C by at
                ' most 1.
                Dim vueltas As Integer = MousePosition.X - KnobPos.X                            ' número de vueltas a avanzar ó retroceder
                Dim vueltas_h As Integer = MousePosition.Y - KnobPos.Y                          ' número de vueltas a avanzar ó retroceder

                If vueltas > 1 Then vueltas = 1
                If vueltas < -1 Then vueltas = -1
                If vueltas_h > 1 Then vueltas_h = 1
                If vueltas_h < -1 Then vueltas_h = -1
                ' The pointer's quadrant inside the knob sets the sign, and horizontal movement
                ' wins over vertical. In the top-left quadrant, moving right lowers C and moving
                ' down raises it.
                If xHalf = 0 AndAlso yHalf = 0 Then
                    If vueltas Then
                        state.curState.setC(state.curState.CVal - vueltas, True)
                        KnobPos.X += vueltas

                    ElseIf vueltas_h Then
                        state.curState.setC(state.curState.CVal + vueltas_h, True)
                        KnobPos.Y += vueltas_h
                    End If
                ElseIf xHalf = 0 Then
                    If vueltas Then
                        state.curState.setC(state.curState.CVal + vueltas, True)
                        KnobPos.X += vueltas

                    ElseIf vueltas_h Then
                        state.curState.setC(state.curState.CVal + vueltas_h, True)
                        KnobPos.Y += vueltas_h
                    End If
                ElseIf yHalf = 0 Then
                    If vueltas Then
                        state.curState.setC(state.curState.CVal - vueltas, True)
                        KnobPos.X += vueltas

                    ElseIf vueltas_h Then
                        state.curState.AddToC(0 - vueltas_h, False)               ' sin DSP
                        KnobPos.Y += vueltas_h
                    End If
                Else ' derecha abajo
                    ' In the bottom-right quadrant, moving right raises C and moving down lowers
                    ' it.
                    If vueltas Then
                        state.curState.setC(state.curState.CVal + vueltas, True)
                        KnobPos.X += vueltas

                    ElseIf vueltas_h Then
                        state.curState.setC(state.curState.CVal - vueltas_h, True)
                        KnobPos.Y += vueltas_h
                    End If
                End If
                ' The reference point is reset to the pointer, so the next event measures only new
                ' movement.
                KnobPos = New Point(MousePosition)
                If Not bStopPaso_x_1 Then dspAll()
            End If
        Catch ex As Exception
            bError = True
        Finally
            b = False
            enUsoBtn = False
        End Try
    End Sub

    Private Sub ctrKnob_MouseUp(sender As Object, e As MouseEventArgs) Handles ctrKnob.MouseUp
        bKnobDrag = False
    End Sub


    Private Sub ctrKnob_Paint(sender As Object, e As PaintEventArgs) Handles ctrKnob.Paint

    End Sub

    Public Function CValFromMousePos(ByVal pos As Integer) As Double
        ' Band 0 has no row in tblIniFin, so bands are looked up at index band-1; band 0, or no
        ' state at all, gives 0.
        If state Is Nothing OrElse state.cur_iBand = 0 Then Return 0
        ' The mapping is linear, taking column 0 as the value at scaleIni and column 3 as the span
        ' across scaleW, and C falls as pos grows. Traced: start 1000, span 500, scaleIni 20,
        ' scaleW 250 and pos 145 give 1000 - 125*500/250 = 750.
        Dim d As Double = tblIniFin(state.cur_iBand - 1)(0) - CDbl(((pos - scaleIni) * tblIniFin(state.cur_iBand - 1)(3)) / scaleW)
        Return d
    End Function
    ' 
    Public Function getPosFromCVal(ByVal CVal As Integer, Optional ByVal iBand As Integer = -1) As Integer
        Dim pos As Double = CDbl(scaleFin)
        If state Is Nothing AndAlso iBand = -1 Then Return pos
        ' The default of -1 selects the current band, so callers can place another band's value
        ' without switching state.
        If iBand = -1 Then iBand = state.cur_iBand
        If iBand = 0 Then Return pos
        ' This is the inverse of CValFromMousePos: with the same numbers, CVal 750 gives 20 +
        ' 250*250/500 = 145. The Double is rounded to Integer on return, and band 0, or no band
        ' with a missing state, gives scaleFin.
        pos = scaleIni + CDbl(((tblIniFin(iBand - 1)(0) - CVal) * scaleW) / tblIniFin(iBand - 1)(3))
        Return pos
    End Function

    ' changes frequency on click over panel1
    Private Sub Panel1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseClick
        ' A click is ignored while another handler holds enUsoBtn; afterwards the flag is cleared
        ' in Finally.
        If enUsoBtn Then
            Return
        End If

        Try
            ' The click's X coordinate becomes the new C through CValFromMousePos.
            state.curState.setC(CValFromMousePos(e.Location.X), True)

            dspAll()
        Catch ex As Exception
            bError = True
        Finally
            enUsoBtn = False
        End Try
    End Sub
    '=========================================================================
    Public Sub dspDial()
        ' When called from another thread, this re-enters itself on the UI thread through Invoke,
        ' which blocks until dspDialFrm has finished.
        If Panel1.InvokeRequired = True Then
            Dim x As New dspDialDel(AddressOf dspDial)
            Me.Invoke(x)

        Else
            dspDialFrm()

        End If
    End Sub

End Class
