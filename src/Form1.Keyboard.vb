' Handles the main form's keyboard and mouse input and redraws the tuning dial. KeyDown is the
' central dispatcher: arrow keys change the capacitance value or step, function keys open dialogs
' or send commands, and Tab, Down and Enter move through and activate the on-screen controls.
' Several flags are shared across these handlers. enUsoBtn blocks re-entry into KeyDown, setFr and
' pbStep_Click, so any handler that calls one of them clears it first. bError is set on any caught
' failure and closes the form on the next key press. bStopPaso_x_1 is set by Escape, cleared by
' the step and band buttons, and gates the dial redraw.
Imports System.IO
Imports System.Threading
Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Rebuilds the knob image and the frequency and capacitance bitmaps only when CVal or the band
    ''' has changed since the last call.
    ''' </summary>
    Public Sub dspDialFrm()
        ' Static keeps the last drawn band between calls, and -1 forces the first call to draw.
        Static oldTunningBand As Integer = -1
        Try
            ' Both remembered values must match to skip, so a band change with the same CVal still
            ' redraws.
            If oldTunningValue = state.curState.CVal AndAlso oldTunningBand = state.cur_iBand Then Exit Sub
            ' While bStopPaso_x_1 is set the images are left as they are, but the remembered
            ' values below are still updated.
            If Not bStopPaso_x_1 Then
                Dim sngPos() As Single = {getPosFromCVal(oldTunningValue), getPosFromCVal(state.curState.CVal)}
                Dim recA As Rectangle = New Rectangle(CInt(sngPos(0)), 0, 7, Panel1.Height)
                Dim recB As Rectangle = New Rectangle(CInt(sngPos(1)), 0, 7, Panel1.Height)
                ' The knob frame cycles every 65 capacitance units, counted backwards from the
                ' last image; for example CVal 70 gives 70 Mod 65 = 5 and so frame maxKnobImgs -
                ' 6.
                numKnobImg = maxKnobImgs - 1 - state.curState.CVal Mod 65
                ' An index at or beyond the loaded image count falls back to frame 0.
                If Not numKnobImg < ImageKnob.Images.Count Then
                    numKnobImg = 0
                End If
                Me.ctrKnob.BackgroundImage = Me.ImageKnob.Images(numKnobImg)
                ' cur_iBand is an Integer used as a Boolean, so any nonzero band renders text and
                ' band 0 clears both bitmaps.
                If state.cur_iBand Then
                    bmpFr = Images.textToImage(getFr(state.curState.CVal, state.cur_iBand), c_size:=20, w1:=150, sep:=-1, curTab:=curTab)
                    bmpC = Images.textToImage(state.curState.CVal.ToString & "pF", c_size:=20, w1:=80, sep:=-1, curTab:=curTab)
                Else
                    bmpFr = Nothing
                    bmpC = Nothing
                End If
            End If
            ' Runs whether or not the images were rebuilt, so the next call with the same values
            ' returns at once; exceptions are swallowed silently.
            oldTunningValue = state.curState.CVal
            oldTunningBand = state.cur_iBand
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Repaints Panel1 on the UI thread at most once every 50 ms, so callers on any thread may call
    ''' it as often as they like.
    ''' </summary>
    Sub panel1_refresh()
        ' The static timestamp starts at zero, so the first call always repaints.
        Static ts As TimeSpan = New TimeSpan(0)
        Try
            ' Called from a worker thread, it re-invokes itself through the delegate and does the
            ' timing check on the UI thread.
            If Panel1.InvokeRequired Then
                Dim del As panel1_refresh_del = New panel1_refresh_del(AddressOf panel1_refresh)
                Me.Invoke(del)
            Else
                ' Now.Ticks are 100 ns units, so the subtraction gives real elapsed time; a call
                ' 30 ms after the last repaint is dropped and one 60 ms after it repaints.
                Dim ts1 As TimeSpan = New TimeSpan(DateAndTime.Now.Ticks)
                Dim d As TimeSpan = ts1.Subtract(ts)
                If d.TotalMilliseconds > 50 Then
                    ts = ts1
                    Panel1.Refresh()
                End If
            End If
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Main keyboard dispatcher. enUsoBtn is set for the whole handler and cleared in Finally,
    ''' including on every Exit Sub inside the Try, so a key event that arrives during a long
    ''' command is ignored.
    ''' </summary>
    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If enUsoBtn Then Exit Sub
        If Not initiated Then Exit Sub
        Try
            ' A failure recorded by an earlier key press or by setFr closes the form here.
            If bError Then Me.Close() : Exit Sub
            enUsoBtn = True
            ' Setting the dummy box's fore and back colours to the same dark value keeps any text
            ' in it invisible.
            Me.tbMemDummy.BackAlpha = 0
            Me.tbMemDummy.BackColor = Color.FromArgb(43, 43, 45)
            Me.tbMemDummy.ForeColor = Color.FromArgb(43, 43, 45)

            ' Alt+F4 is handled first, so the plain F4 branch further down only sees F4 without
            ' Alt.
            If e.KeyCode = Keys.F4 AndAlso e.Modifiers = Keys.Alt Then
                Me.Close()
                Exit Sub
            ElseIf e.Modifiers = Keys.Alt AndAlso e.KeyCode = Keys.Space Then
                ' Alt+Space toggles between a bordered dialog frame and the borderless window and
                ' flips bCtrlBox to match.
                If Not bCtrlBox Then
                    bCtrlBox = Not bCtrlBox
                    Me.FormBorderStyle = FormBorderStyle.FixedDialog
                Else
                    bCtrlBox = Not bCtrlBox
                    Me.FormBorderStyle = FormBorderStyle.None
                End If
                e.Handled = True
            End If
            ' Right lowers CVal by one step and Left raises it; a failure in setC only sets
            ' bError, which closes the form on the next key.
            If e.KeyCode = Keys.Right Then
                Try
                    state.curState.setC(state.curState.CVal - state.curState.Paso, True)
                Catch ex As Exception
                    bError = True
                End Try
                e.Handled = True
                ts = New TimeSpan(DateAndTime.Now.Ticks)
            ElseIf e.KeyCode = Keys.Left Then
                Try
                    state.curState.setC(state.curState.CVal + state.curState.Paso, True)
                Catch ex As Exception
                    bError = True
                End Try
                e.Handled = True
                ts = New TimeSpan(DateAndTime.Now.Ticks)
            ElseIf e.KeyCode = Keys.Up Then
                ' Up moves to the next entry in vPaso and wraps to the first. vPaso and vpbStep
                ' are parallel arrays, and a Paso not found in vPaso gives IndexOf -1, which
                ' becomes index 0.
                If state.cur_iBand Then
                    Dim ii As Integer
                    ii = state.curState.Paso
                    ii = Array.IndexOf(vPaso, ii)
                    ii = ii + 1
                    If ii > vpbStep.Length - 1 Then ii = 0
                    ' pbStep_Click returns at once while enUsoBtn is set, so the flag is cleared
                    ' before the call.
                    enUsoBtn = False
                    pbStep_Click(vpbStep(ii), Nothing)
                End If
            ElseIf e.KeyCode = Keys.Down Then
                ' Down cycles curTab2 through a set of positions that starts after the 15 fixed
                ' slots and the memory text boxes, plus 0. With 3 memory boxes it moves 0 → 18 →
                ' 19 → 20 → 0, because any value up to 17 jumps to 18 and any value past 20 wraps
                ' to 0.
                If state.cur_iBand = 0 Then
                    curTab2 = 0
                    Exit Sub
                End If
                Dim i1 As Integer = 15
                If curTab2 <= i1 + vtbTxtMem.Length - 1 Then
                    curTab2 = i1 + vtbTxtMem.Length
                Else
                    curTab2 = curTab2 + 1
                    If curTab2 > i1 + vtbTxtMem.Length - 1 + 2 + 1 Then
                        curTab2 = 0
                    End If
                End If
                dspAll()
            ElseIf e.KeyCode = Keys.F5 OrElse e.KeyCode = Keys.W OrElse e.KeyCode = Keys.T Then
                ' The timer is stopped while the tables are written and restarted afterwards
                ' through tmr1Start.
                Timer1.Stop()
                grabarTablas()
                tmr1Start()
            ElseIf e.KeyCode = Keys.F4 Then
                Try
                    Dim dlg2 As dlg_I2C_Addresses = New dlg_I2C_Addresses
                    ' enUsoBtn is cleared only for the duration of conectar and set again after
                    ' it.
                    enUsoBtn = False
                    If Not conectar(False, False) Then Exit Sub
                    enUsoBtn = True
                    If state.cat1 IsNot Nothing Then
                        If Not bError Then
                            Timer1.Stop()
                            Dim ic As Integer = 0
                            Dim I2CAdd As String = ""
                            ' Polls the I2C address up to 4 times, 250 ms apart, and stops early
                            ' on a 5-character reply; DoEvents keeps the form responsive during
                            ' the waits.
                            For ic = 1 To 4
                                CAT.verifyLastCmd = False
                                I2CAdd = state.cat1.I2CAddress(" ")
                                If Len(I2CAdd) = 5 Then Exit For
                                Application.DoEvents()
                                Thread.Sleep(250)
                            Next
                            ' An empty reply restarts the timer and returns; a non-empty reply of
                            ' any length is passed on to the dialog.
                            If Len(I2CAdd) = 0 Then tmr1Start() : Exit Sub
                            ' bDspMsg is off while the addresses are loaded and on again before
                            ' the dialog is shown.
                            dlg2.bDspMsg = False
                            dlg2.setAddresses(I2CAdd, Me)
                            dlg2.bDspMsg = True
                            dlg2.ShowDialog()
                            dlg2.Dispose()
                            tmr1Start()
                        End If
                    End If
                Catch ex As Exception
                    dlg_Log.logfile(ex, "")
                    tmr1Start()
                End Try
            ElseIf e.KeyCode = Keys.F6 Then
                Dim dlg2 As dlg_Log = New dlg_Log
                dlg2.ShowDialog()
                dlg2.Dispose()
            ElseIf e.KeyCode = Keys.F7 Then
                If e.Modifiers = Keys.Alt Then

                Else
                    ' F7 opens the hex file picker only when serviceupdate.txt exists in the
                    ' startup folder; Alt+F7 does nothing.
                    If File.Exists(Application.StartupPath & "\serviceupdate.txt") Then

                        OpenDialog.Filter = "Intel Hex files (*.hex)|*.hex|All files (*.*)|*.*"
                        OpenDialog.FilterIndex = 1
                        Dim dr As DialogResult = OpenDialog.ShowDialog()
                        If dr = Windows.Forms.DialogResult.OK _
                            OrElse dr = Windows.Forms.DialogResult.Yes Then
                            reprogram()
                        End If
                    End If
                End If
            ElseIf e.KeyCode = Keys.F8 Then
                ToolStripMenuItem_Click(Me.mnClient, Nothing)
            ElseIf e.KeyCode = Keys.F9 Then
                ToolStripMenuItem_Click(Me.mnServer, Nothing)
            ElseIf e.KeyCode = Keys.F10 Then
                Try
                    ' Sends the typed text as a raw CAT command, then reads the USB reply one byte
                    ' at a time until Read returns 0 and shows any text it collected.
                    Dim ci As String = InputBox("CAT Cmd=", "Send CAT command")
                    state.cat1.sendStringCmd(ci, False)
                    ci = ""
                    Do
                        Dim ba() As Byte = {0}
                        If usb.Read(ba) = 0 Then Exit Do
                        ci = ci & Chr(ba(0))
                    Loop
                    If Len(ci) Then
                        MsgBox(ci)
                    End If
                Catch ex As Exception
                    bError = True
                End Try

            ElseIf e.KeyCode = Keys.F2 Then
                Dim m As MouseEventArgs
                ' Builds a right-click event at one third of the form width and 50 px down, so the
                ' context menu opens relative to the form as if it had been clicked there.
                m = New MouseEventArgs(Windows.Forms.MouseButtons.Right, 1, CInt(Me.Width / 3), 50, 0)
                Me.menuContexto(sender, m)
            ElseIf e.KeyCode = Keys.F3 Then
                Try
                    ' The frequency is entered in MHz and parsed with the us culture, so the
                    ' decimal separator is a point whatever the system locale.
                    Dim cb As String = InputBox("Frequency (MHz)=", "Freq", "1.800")
                    Dim cc As Double
                    If Double.TryParse(cb, System.Globalization.NumberStyles.Number, us, cc) Then
                        ' Converts MHz to kHz and caps it at 50000 kHz; "14.2" becomes 14200 and
                        ' "60" becomes 50000.
                        cc = cc * 1000
                        If cc > 50000 Then cc = 50000
                        enUsoBtn = False
                        SetFrOLD(cc)
                        dspAll()
                    End If
                Catch ex As Exception
                    bError = True
                End Try
            ElseIf e.KeyCode = Keys.Escape Then
                ' Escape stops the step-by-step tuning and sets the cancel flag on the band
                ' state's setC object.
                bStopPaso_x_1 = True
                estadoBanda.setCobj1.bCancel = True
            ElseIf e.KeyCode = Keys.Enter Then
                Me.tbMemDummy.TabStop = False
                Me.tbMemDummy.Focus()
                ' Enter activates the control chosen by curTab, and curTab 0 does nothing. Values
                ' 1 up to the number of band buttons select a band, then come the attenuator
                ' slots, then the antenna slots (indexed with a fixed offset of 12), then three
                ' values for the preamp, and then Clear and Store; every larger value runs Recall.
                If curTab Then
                    If curTab < vpbBands.Length + 1 Then
                        ' A full press is simulated by calling both MouseDown and MouseUp; e is
                        ' Nothing, which buttons_MouseDown checks for.
                        Me.buttons_MouseDown(vpbBands(curTab - 1), Nothing)
                        Me.buttons_MouseUp(vpbBands(curTab - 1), Nothing)
                    ElseIf curTab < vpbBands.Length + vpbAtt.Length + 1 Then
                        Me.buttons_MouseDown(vpbAtt(curTab - 1 - vpbBands.Length), Nothing)
                        Me.buttons_MouseUp(vpbAtt(curTab - 1 - vpbBands.Length), Nothing)

                    ElseIf curTab < vpbBands.Length + vpbAtt.Length + vpbAnt.Length + 1 Then
                        Me.buttons_MouseDown(vpbAnt(curTab - 12), Nothing)
                        Me.buttons_MouseUp(vpbAnt(curTab - 12), Nothing)
                    ElseIf curTab < vpbBands.Length + vpbAtt.Length + vpbAnt.Length + 4 Then
                        Me.buttons_MouseDown(Me.pbPreAmpl, Nothing)
                        Me.buttons_MouseUp(Me.pbPreAmpl, Nothing)
                    ElseIf curTab < vpbBands.Length + vpbAtt.Length + vpbAnt.Length + 4 + 1 Then
                        pbClear_Click(Me.pbClear, Nothing)
                    ElseIf curTab < vpbBands.Length + vpbAtt.Length + vpbAnt.Length + 4 + 2 Then
                        pbStore_Click(Me.pbClear, Nothing)
                    Else
                        pbRecall_Click(Me.pbClear, Nothing)
                    End If

                    Exit Sub
                End If
            ElseIf e.KeyCode = Keys.Tab Then
                ' Tab cycles curTab from 0 through the 15 fixed slots and then one slot per memory
                ' text box; Shift+Tab goes backwards and wraps from 0 to the last box.
                Static i0 As Integer = 15  '+1 tbDummy
                Dim i As Integer
                ' TabStop is cleared on every memory box so the form's own Tab handling does not
                ' move focus on its own.
                For i = 0 To vtbTxtMem.Length - 1
                    vtbTxtMem(i).TabStop = False
                Next
                If e.Modifiers = Keys.Shift OrElse e.Modifiers = Keys.LShiftKey Then
                    If curTab > 0 Then
                        curTab = curTab - 1
                    Else
                        curTab = i0 + vtbTxtMem.Length - 1
                    End If
                Else
                    curTab = curTab + 1
                    ' With 3 memory boxes the last slot is 17, so Tab from 17 wraps to 0 and focus
                    ' returns to the hidden dummy box.
                    If curTab > i0 + vtbTxtMem.Length - 1 Then
                        Me.tbMemDummy.TabStop = False
                        Me.tbMemDummy.Focus()
                        curTab = 0
                    End If
                End If
                ' Slots from 15 upward focus the matching memory box, so 15 focuses vtbTxtMem(0);
                ' lower slots park focus on the dummy box.
                If curTab > i0 - 1 Then
                    If curTab > i0 + vtbTxtMem.Length - 1 + 2 Then

                    ElseIf curTab > i0 + vtbTxtMem.Length - 1 + 1 Then

                    ElseIf curTab > i0 + vtbTxtMem.Length - 1 + 0 Then

                    Else
                        vtbTxtMem(curTab - i0).Focus()
                    End If
                Else
                    Me.tbMemDummy.TabStop = False
                    Me.tbMemDummy.Focus()
                End If
                dspAll()
            End If
        Catch ex As Exception
            bError = True
        Finally
            enUsoBtn = False
        End Try
    End Sub

    ''' <summary>
    ''' Tunes the radio to a frequency given in kHz over CAT and then reads back the capacitance and
    ''' band to update the local state. Each group of CAT calls is wrapped in conectar and
    ''' desconectarDummy.
    ''' </summary>
    Sub setFr(frEnKHz As Double)
        If enUsoBtn Then Exit Sub
        Try
            ' Formats the label in MHz with the us culture; 14200 kHz shows as "14.200 MHz".
            Dim cb As String = String.Format(us, "{0:##.##0 MHz}", (frEnKHz / 1000))
            conectar(False, False)
            ' FA is given hertz, so the kHz value is multiplied by 1000; it is then called again
            ' with -1.
            state.cat1.FA(frEnKHz * 1000)
            state.cat1.FA(-1)
            desconectarDummy()
            lblFr.Text = cb
            Dim v As String = ""
            conectar(False, False)
            Dim m As String = state.cat1.CP(-1)
            desconectarDummy()
            Dim iv As Integer
            ' The CP reply's characters 3 to 5 are read as the capacitance, so a reply whose third
            ' to fifth characters are 123 gives iv = 123. Non-numeric text there skips the band
            ' update.
            If Integer.TryParse(Mid(m, 3, 3), iv) Then
                v = state.cat1.BN(-1)
                Dim ib As Integer
                ' The third character of the BN reply is the band index used to select both the
                ' band and its state in bandas.
                If Integer.TryParse(Mid(v, 3, 1), ib) Then
                    conectar(False, False)
                    state.setBand(ib, False)
                    desconectarDummy()
                    conectar(False, False)
                    ' Paso is set to 2 before setC is called on the band state.
                    state.curState.Paso = 2
                    state.bandas(ib).setC(iv, False)
                    desconectarDummy()
                End If

            End If
        Catch ex As Exception
            ' A failure is shown in full and sets bError; Finally always clears enUsoBtn.
            bError = True
            MsgBox(ex.ToString)
        Finally
            enUsoBtn = False
        End Try

    End Sub
    ''' <summary>
    ''' Shows the context menu at the click point in screen coordinates; anything other than a right
    ''' button is ignored.
    ''' </summary>
    Sub menuContexto(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' sender is accessed late-bound, so any control with Location and Name properties
                ' works here.
                Dim p As Point = sender.location
                Dim c As Point = Point.Add(p, New Size(e.X, e.Y))
                ' A child control's location is relative to the form, so the form's own Left and
                ' Top are added; for the form itself its location is already on the screen.
                If LCase(sender.name) <> LCase(Me.Name) Then
                    c = Point.Add(c, New Size(Me.Left, Me.Top))
                End If
                mnContext.Show(c)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Starts a window drag when the left button is pressed within the top 15 px of the form; a
    ''' right click opens the context menu instead.
    ''' </summary>
    Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, ctrKnob.MouseDown
        ' No input is taken while bPTT is set.
        If bPTT Then Exit Sub
        If Not initiated Then Exit Sub
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Me.menuContexto(sender, e)
                Exit Sub
            End If
            If state.cur_iBand = 0 Then
            End If
            ' The knob shares this handler only for the right-click menu; a left click on it
            ' starts no drag.
            If LCase(sender.name) = "ctrknob" Then
                Exit Sub
            End If
            enUso = -1
            ' coordMouseOld (-1, -1) means no drag is in progress, and resetting the sign memory
            ' stops the first move of a new drag from being taken as a reversal.
            If e.Y < 15 Then
                coordMouseOld = New Point(e.X, e.Y)
            Else
                coordMouseOld = New Point(-1, -1)
                coordSgnYOld = 0 : coordSgnXOld = 0
            End If
        Catch ex As Exception
        Finally
            enUso = 0
        End Try

    End Sub
    ''' <summary>
    ''' Releasing the button ends any drag.
    ''' </summary>
    Private Sub Form1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If Not initiated Then Exit Sub
        coordMouseOld = New Point(-1, -1)
    End Sub

    Private Sub Form1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        If Not initiated Then Exit Sub
        coordMouseOld = New Point(-1, -1)
    End Sub

    ''' <summary>
    ''' While a drag is active, moves the form by the mouse delta since the last sample. enUso makes
    ''' the handler skip events that arrive while it is still running.
    ''' </summary>
    Private Sub Form1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If Not initiated Then Exit Sub
        If coordMouseOld.X <> -1 Then
            If enUso Then Exit Sub
            Dim coordNew As Point = e.Location
            enUso = 1
            Dim coordOld As Point = Me.DesktopLocation
            ' e.Location is in form coordinates and is re-read on every sample, so coordDif is the
            ' step since the previous event, not since the drag started.
            coordDif = New Point(coordNew.X - coordMouseOld.X, coordNew.Y - coordMouseOld.Y)
            ' If the step reverses the sign of the previous step on either axis (for example +3
            ' then -2 in Y), the form is not moved, the sign memory is cleared and only the
            ' reference point is updated.
            If coordSgnYOld Then
                If Math.Sign(coordDif.Y) = -coordSgnYOld Then
                    'Low pass filtering Y
                    coordSgnYOld = 0 : coordSgnXOld = 0 : GoTo SetCFromCoord
                End If
            End If
            If coordSgnXOld Then
                If Math.Sign(coordDif.X) = -coordSgnXOld Then
                    'Low pass filtering X
                    coordSgnYOld = 0 : coordSgnXOld = 0 : GoTo SetCFromCoord
                End If
            End If
            coordSgnYOld = Math.Sign(coordDif.Y)
            coordSgnXOld = Math.Sign(coordDif.X)
            Dim coordNew1 As Point = New Point(coordOld.X + coordDif.X, coordOld.Y + coordDif.Y)
            ' If the form has drifted off the working area (less than 50 px showing on the right,
            ' 100 px on the left, or top outside the screen), it is placed at (100, 100) and the
            ' drag ends.
            If Me.Left + 50 > Screen.GetWorkingArea(coordOld).Right Then
                Me.Location = New Point(100, 100)
                coordMouseOld = New Point(-1, -1)
                Exit Sub
            ElseIf Me.Top + 10 > Screen.GetWorkingArea(coordOld).Bottom Then
                Me.Location = New Point(100, 100)
                coordMouseOld = New Point(-1, -1)
                Exit Sub
            ElseIf Me.Right - 100 < 0 Then
                Me.Location = New Point(100, 100)
                coordMouseOld = New Point(-1, -1)
                Exit Sub
            ElseIf Me.Top < 0 Then
                Me.Location = New Point(100, 100)
                coordMouseOld = New Point(-1, -1)
                Exit Sub
            Else
                Me.DesktopLocation = coordNew1
            End If
SetCFromCoord:
            ' The reference point becomes the current sample whether or not the form moved.
            coordMouseOld = New Point(coordNew.X, coordNew.Y)
        End If
        enUso = 0
    End Sub

    Private Sub Form1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick


    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub btnMinimize_Click(sender As System.Object, e As System.EventArgs) Handles btnMinimize.Click
        ' Minimizes through the native ShowWindow call and then gives the form a 3D border.
        MiDll.ShowWindow(Me.Handle, SW_SHOWMINIMIZED)
        Me.FormBorderStyle = FormBorderStyle.Fixed3D
    End Sub

    ''' <summary>
    ''' Sets the tuning step from the clicked step button, using the button's position in vpbStep as
    ''' the index into vPaso.
    ''' </summary>
    Sub pbStep_Click(sender As System.Object, e As System.EventArgs) Handles pbStep10.Click, pbStep5.Click, pbStep2.Click, pbStep1.Click
        If enUsoBtn Then Exit Sub
        Try
            Dim i As Integer
            For i = 0 To Me.vpbStep.Length - 1
                If vpbStep(i).Name = CType(sender, PictureBox).Name Then Exit For
            Next
            ' A failed connection leaves the step unchanged.
            If Not conectar(False, True) Then Exit Sub
            bStopPaso_x_1 = False
            ' Clearing bStopPaso_x_1 lets dspDialFrm redraw again after an Escape.
            state.curState.Paso = vPaso(i)
            dspAll()
            Exit Sub
        Catch ex As Exception
            bError = True
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Shows the pressed image for a band, attenuator, antenna or preamp button. Clicks less than
    ''' 200 ms after the previous one are ignored.
    ''' </summary>
    Public Sub buttons_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pbBandA.MouseDown, _
    pbBandB.MouseDown, pbBandC.MouseDown, pbBandD.MouseDown, pbBandE.MouseDown, pbBandF.MouseDown, pbBandByPass.MouseDown, _
    pbAtt0.MouseDown, pbAtt6.MouseDown, pbAtt12.MouseDown, pbAtt18.MouseDown, pbAnt1.MouseDown, pbAnt2.MouseDown, _
    pbPreAmpl.MouseDown
        ' Static keeps the time of the last accepted press; while it is still zero, as on the
        ' first press, there is no debounce.
        Static ts As TimeSpan = New TimeSpan(0)
        If enUsoBtns Then Exit Sub
        ' For example, a press 150 ms after the last accepted one returns here, while one 250 ms
        ' later is handled and becomes the new reference.
        Dim ts1 As TimeSpan = New TimeSpan(DateAndTime.Now.Ticks - ts.Ticks)
        If ts.Ticks Then
            If ts1.TotalMilliseconds < 200 Then Exit Sub
        End If
        ts = New TimeSpan(DateAndTime.Now.Ticks)
        Try
            enUsoBtns = True
            bStopPaso_x_1 = False
            ' e is Nothing when Enter simulates the press, so only real mouse events can open the
            ' context menu.
            If e IsNot Nothing Then
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    Me.menuContexto(sender, e)
                    Exit Sub
                End If
            End If
            Dim b As PictureBox = CType(sender, PictureBox), j As Integer
            ' The first five characters of the control name select the group, and the matching
            ' index picks the ON bitmap from the parallel image array.
            Select Case Mid(sender.name, 1, 5)
                Case "pbBan"
                    For j = 0 To vpbBands.Length - 1
                        If vpbBands(j).Name = b.Name Then
                            Exit For
                        End If
                    Next
                    vpbBands(j).Image = bmpBtnBandON(j)

                Case "pbAtt"
                    For j = 0 To vpbAtt.Length - 1
                        If vpbAtt(j).Name = b.Name Then
                            Exit For
                        End If
                    Next
                    vpbAtt(j).Image = Me.bmpBtnAttON(j)
                Case "pbAnt"
                    For j = 0 To vpbAnt.Length - 1
                        If vpbAnt(j).Name = b.Name Then
                            Exit For
                        End If
                    Next
                    vpbAnt(j).Image = Me.bmpBtnAntON(j)
                Case "pbPre"
                    pbPreAmpl.Image = bmpBtnAmpON(0)
            End Select
        Catch ex As Exception
            bError = True
        Finally
            enUsoBtns = False
        End Try
    End Sub
End Class
