' Drives the radio front panel: picture-box buttons for band, attenuator, antenna, preamp and
' memory slots; the bitmaps those buttons show; a timer that polls the transmit (PTT) state; and
' custom window messages. Click handlers write into the shared state object (per-band entries in
' state.bandas, the current entry via state.curState) and then call dspAll, which redraws buttons,
' picture boxes and dial on the UI thread. The flags enUsoBtns and enUsoBtn stop handlers from
' running again while they are busy. bError, set by most handlers on an exception, makes the next
' Timer1 tick stop the timer and close the form. bStopPaso_x_1 makes dspAll skip the redraw while
' transmitting. The ON/OFF bitmaps the handlers swap in are built by dspButtons.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the button group from the first five characters of the sender's name. It puts that
    ''' button's OFF bitmap back, updates the current band's entry in state, and redraws through
    ''' dspAll. Right-button releases change nothing.
    ''' </summary>
    Sub buttons_MouseUp(sender As Object, e As MouseEventArgs) Handles pbBandA.MouseUp, pbBandB.MouseUp, pbBandC.MouseUp, pbBandD.MouseUp, pbBandE.MouseUp, pbBandF.MouseUp, pbBandByPass.MouseUp, _
    pbPreAmpl.MouseUp, pbAnt1.MouseUp, pbAnt2.MouseUp, pbAtt0.MouseUp, pbAtt6.MouseUp, pbAtt12.MouseUp, pbAtt18.MouseUp 'handles the event of a click on a button image
        If enUsoBtns Then Return
        ' Static, so it keeps its value between calls; zero ticks means no click has been seen
        ' yet.
        Static lastClick As TimeSpan = New TimeSpan(0)
        If enUsoBtns Then Return
        ' Ticks are 100 ns units. A release 1,500,000 ticks after the previous one gives 150 ms,
        ' which is under the 200 ms limit below, so it is ignored as a bounce.
        Dim t As New TimeSpan(Now.Ticks - lastClick.Ticks)
        Dim i As Integer
        If lastClick.Ticks <> 0 AndAlso t.TotalMilliseconds < 200 Then Return
        lastClick = New TimeSpan(Now.Ticks)
        Try
            ' Set before the right-button check, so the Finally block clears the flag even on that
            ' early Return.
            enUsoBtns = True
            If e IsNot Nothing AndAlso e.Button = Windows.Forms.MouseButtons.Right Then Return
            Dim pBox As PictureBox = sender
            ' For example "pbBandC" and "pbBandByPass" both give "pbBan", and "pbAtt12" gives
            ' "pbAtt".
            Select Case Mid(sender.name, 1, 5)
                Case "pbBan"
                    ' The loop leaves i at the index of the clicked box; that index is then used
                    ' as the band number.
                    For i = 0 To vpbBands.Length - 1
                        If vpbBands(i).Name = pBox.Name Then Exit For
                    Next
                    vpbBands(i).Image = bmpBtnBandOFF(i)
                    ' The previous band is captured before setBand, so the Att write-back below
                    ' only happens on a real band change.
                    Dim oldStoredBand = state.cur_iBand
                    state.setBand(i, True)
                    If i <> oldStoredBand Then state.curState.Att = state.curState.Att
                    ' Brings back the antenna last chosen on the newly selected band, as
                    ' remembered in iLastAntenna.
                    state.bandas(state.cur_iBand).Ant = iLastAntenna(state.cur_iBand)
                Case "pbAtt"
                    For i = 0 To vpbAtt.Length - 1
                        If vpbAtt(i).Name = pBox.Name Then Exit For
                    Next
                    vpbAtt(i).Image = bmpBtnAttOFF(i)
                    ' The attenuator setting is stored as the button index, 0–3, matching the
                    ' Att.0/6/12/18 labels; Att.12 stores 2.
                    state.bandas(state.cur_iBand).Att = i
                Case "pbAnt"
                    For i = 0 To vpbAnt.Length - 1
                        If vpbAnt(i).Name = pBox.Name Then Exit For
                    Next
                    vpbAnt(i).Image = bmpBtnAntOFF(i)
                    state.bandas(state.cur_iBand).Ant = i
                    ' Remembered per band so that a later band switch restores it.
                    iLastAntenna(state.cur_iBand) = i
                Case "pbPre"
                    ' 1 − Ampl flips between 0 and 1.
                    state.bandas(state.cur_iBand).Ampl = 1 - state.bandas(state.cur_iBand).Ampl
                    pbPreAmpl.Image = bmpBtnAmpOFF(0)
            End Select
            dspAll()
        Catch ex As Exception
            ' Only flags the error; Timer1_Tick sees bError and closes the form.
            bError = True
        Finally
            enUsoBtns = False
        End Try
    End Sub
    ''' <summary>
    ''' WinForms raises Click before MouseUp, so cur_iBand here is still the band selected before
    ''' this click. The attenuator LED is hidden when that band is 0 (By-Pass). Ignored while
    ''' transmitting and when conectar fails.
    ''' </summary>
    Private Sub pbBand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbBandA.Click, pbBandB.Click, pbBandC.Click, pbBandD.Click, pbBandE.Click, pbBandF.Click, pbBandByPass.Click 'handles the event of a click on the buttons images
        If bPTT Then Return
        Try
            If Not conectar(False, True) Then Return
            enUsoBtn = True
            Dim i As Integer
            For i = 0 To vpbBands.Length - 1
                If vpbBands(i).Name = DirectCast(sender, Windows.Forms.PictureBox).Name Then Exit For
            Next
            Dim hasAtt As Boolean = False
            If state.cur_iBand = 0 Then hasAtt = False Else hasAtt = True
            pbLedAnt.Visible = True
            pbLedAtt.Visible = hasAtt
            desconectarDummy()
        Catch ex As Exception
            bError = True
        Finally
            enUsoBtn = False
        End Try
    End Sub
    ''' <summary>
    ''' Any Ampl value other than 1 becomes 1, and 1 becomes 0, so 2 becomes 1.
    ''' </summary>
    Private Sub pbPreAmpl_Click(ByVal sender As Object, ByVal e As System.EventArgs) 'handles the event of a click on the buttons images
        If enUsoBtn Then Return
        Try
            If Not conectar(False, True) Then Return
            enUsoBtn = True
            If state.curState.Ampl <> 1 Then state.curState.Ampl = 1 Else state.curState.Ampl = 0
            desconectarDummy()
        Catch ex As Exception
            bError = True
        Finally
            enUsoBtn = False
        End Try
    End Sub
    Private Sub pbAnt_Click(ByVal sender As Object, ByVal e As System.EventArgs) 'handles the event of a click on the buttons images
        If enUsoBtn Then Return
        Try
            Dim i As Integer
            For i = 0 To vpbAnt.Length - 1
                If vpbAnt(i).Name = DirectCast(sender, Windows.Forms.PictureBox).Name Then Exit For
            Next
            ' The antenna index is found before connecting, and is written only when conectar
            ' succeeds.
            If Not conectar(False, True) Then Return
            enUsoBtn = True
            state.curState.Ant = i
            desconectarDummy()
            enUsoBtn = False
        Catch ex As Exception
            bError = True
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Plays a light chase over the memory slots: each one on, then each one off, then the same in
    ''' reverse. Each step repaints with Refresh and sleeps on the UI thread, so for n slots the
    ''' form blocks for (4n+2)×60 ms, which is 1320 ms for n=5. It then arms store mode.
    ''' </summary>
    Private Sub ctrMem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctrMem.Click
        Try
            ' Band 0 (By-Pass) has no memories.
            If state.cur_iBand = 0 Then Return
            Dim i As Integer
            Dim tim As Integer = 60
            For i = 0 To vpbMem.Length - 1
                vpbMem(i).Image = ImageMemBand.Images(1)
                vpbMem(i).Refresh()
                Thread.Sleep(tim)
            Next
            For i = 0 To vpbMem.Length - 1
                vpbMem(i).Image = ImageMemBand.Images(0)
                vpbMem(i).Refresh()
                Thread.Sleep(tim)
            Next
            Thread.Sleep(tim)
            For i = vpbMem.Length - 1 To 0 Step -1
                vpbMem(i).Image = ImageMemBand.Images(1)
                vpbMem(i).Refresh()
                Thread.Sleep(tim)
            Next
            For i = vpbMem.Length - 1 To 0 Step -1
                vpbMem(i).Image = ImageMemBand.Images(0)
                vpbMem(i).Refresh()
                Thread.Sleep(tim)
            Next
            Thread.Sleep(tim)
            ' Redraws with dspPictBoxes instead of dspAll, because dspAll clears bAllowStockMem,
            ' which is set only after this line.
            dspPictBoxes()
            bAllowStockMem = True
        Catch ex As Exception
            bError = True
        End Try
    End Sub
    Private Sub pbMem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbMem1.Click, pbMem2.Click, pbMem3.Click, pbMem4.Click, pbMem5.Click
        Try
            If state.cur_iBand = 0 Then Return
            Dim i As Integer
            For i = 0 To vpbMem.Length - 1
                ' There is no Exit For, so the last matching name wins; if none matches, iCurMem
                ' keeps its previous value.
                If vpbMem(i).Name = DirectCast(sender, Windows.Forms.PictureBox).Name Then iCurMem = i
            Next
            ' Store mode, armed by ctrMem_Click, saves the current band to the slot; otherwise the
            ' slot is recalled.
            If bAllowStockMem Then
                state.STOMem(iCurMem)
            Else
                Dim txt As String = state(iCurMem)
                ' Len is nonzero only for non-empty text, so an empty or Nothing slot leaves the
                ' band unchanged.
                If Len(txt) Then
                    ' The parsed text replaces the whole entry for the current band.
                    state.bandas(state.cur_iBand) = estadoBanda.parseEstadoBanda(txt, state)
                    dspAll()
                End If
            End If
        Catch ex As Exception
            bError = True
        Finally
            ' Store mode applies to a single slot click and is cleared whatever happens.
            bAllowStockMem = False
        End Try
    End Sub
    ''' <summary>
    ''' Click is raised before DoubleClick, so pbMem_Click has already run for the first click
    ''' before this clears the slot.
    ''' </summary>
    Private Sub pbMem_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbMem1.DoubleClick, pbMem2.DoubleClick, pbMem3.DoubleClick, pbMem4.DoubleClick, pbMem5.DoubleClick
        Try
            If state.cur_iBand = 0 Then Return
            Dim i As Integer
            For i = 0 To vpbMem.Length - 1
                If vpbMem(i).Name = DirectCast(sender, Windows.Forms.PictureBox).Name Then Exit For
            Next
            state.memory(i) = Nothing
        Catch ex As Exception
            bError = True
        End Try
    End Sub

    ''' <summary>
    ''' Redraws everything on the UI thread. A call from another thread re-enters itself through
    ''' Invoke and does no redraw or resizing on the calling thread. The static counter bb makes
    ''' nested calls on the UI thread return at once. An early Return for bStopPaso_x_1 still passes
    ''' through Finally, so bb is decremented.
    ''' </summary>
    Public Sub dspAll() 're-display frequency on dials and controls on keypress
        Static bb As Integer = 0
        If bb <> 0 Then Return
        Try
            If Me.InvokeRequired Then
                Dim oo As New delDSPall(AddressOf dspAll)
                Invoke(oo)
            Else
                bb += 1
                If bStopPaso_x_1 Then Return
                dspButtons()
                dspPictBoxes()
                dspDial()
                bAllowStockMem = False
            End If
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        Finally
            ' The form size is forced back to the background bitmap after every redraw attempt, on
            ' the UI thread.
            If Not Me.InvokeRequired Then
                Me.Width = My.Resources.Background.Width
                Me.Height = My.Resources.Background.Height
                ' Keeps the guard counter from going below zero.
                If bb > 0 Then bb -= 1 Else bb = 0
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Builds the bitmaps for i = 0 to 6. Band buttons get "By-Pass" for i = 0, then "BandA" to
    ''' "BandF" (Chr(65+i−1)). The top labels pbBA to pbBF get "Band A" to "Band F", and i = 5 gets
    ''' "Band F  50 MHz"; i = 6 builds a label that no box receives. Only i &lt; 4 also builds the
    ''' attenuator (0–3), memory (0–2), antenna (0–1) and LNA (0) bitmaps.
    ''' </summary>
    Public Sub dspButtons() 'bitmap for the buttons
        Try
            Dim i As Integer
            Dim strBmp As String = ""
            For i = 0 To 6
                strBmp = "Band " & Chr(65 + i)
                If i = 5 Then strBmp = strBmp & "  50 MHz"
                Dim transp As Bitmap = Images.textToImage(strBmp, pbBA.Height, pbBF.Width, Nothing, 0, 0, -1, curTab)
                Select Case i
                    Case 0
                        pbBA.BackgroundImage = transp
                    Case 1
                        pbBB.BackgroundImage = transp
                    Case 2
                        pbBC.BackgroundImage = transp
                    Case 3
                        pbBD.BackgroundImage = transp
                    Case 4
                        pbBE.BackgroundImage = transp
                    Case 5
                        pbBF.BackgroundImage = transp
                End Select
                Dim by As Integer = 7 'set the coordinate y of the text on the button buttons
                strBmp = "Band" & Chr(65 + i - 1)
                If i = 0 Then strBmp = "By-Pass" : by = 6
                ' The argument before curTab is a running index per button: bands 1–7, attenuators
                ' 8–11, antennas 12–13, LNA 14, memory buttons 20–22.
                bmpBtnBandOFF(i) = Images.textToImage(strBmp, pbBandA.Height, pbBandA.Width, My.Resources.Boton_COMUN_OFF, by, 8, 1 + i, curTab)
                vpbBands(i).Image = bmpBtnBandOFF(i)
                bmpBtnBandON(i) = Images.textToImage(strBmp, pbBandA.Height, pbBandA.Width, My.Resources.Boton_COMUN_ON, by, 7, 1 + i, curTab)
                Dim bcx As Integer = 8
                If i < 4 Then
                    If i < 3 Then
                        Dim bcp As Integer = 0
                        Select Case i
                            Case 0
                                strBmp = "Clear"
                                bcp = 3
                            Case 1
                                strBmp = "Store"
                                bcp = 2
                            Case 2
                                strBmp = "Recall"
                                bcp = 2
                        End Select
                        ' With bcx = 8 this gives 20, 21 and 22 for Clear, Store and Recall. These
                        ' are the curTab2 values tbMem1_KeyDown compares against when Enter is
                        ' pressed.
                        bmpBtnMemOFF(i) = Images.textToImage(strBmp, pbBandA.Height, pbBandA.Width, My.Resources.Boton_COMUN_OFF, by + bcp, 7, bcx + 4 + 2 + 1 + 5 + i, curTab2)
                        bmpBtnMemON(i) = Images.textToImage(strBmp, pbBandA.Height, pbBandA.Width, My.Resources.Boton_COMUN_ON, by + bcp, 7, bcx + 4 + 2 + 1 + 5 + i, curTab2)

                        Select Case i
                            Case 0
                                pbClear.Image = bmpBtnMemOFF(i)
                            Case 1
                                pbStore.Image = bmpBtnMemOFF(i)
                            Case 2
                                pbRecall.Image = bmpBtnMemOFF(i)
                        End Select
                    End If
                    ' Reset so the antenna, LNA and attenuator indices below start from 8 again.
                    bcx = 8
                    If i < 2 Then
                        If i = 0 Then
                            strBmp = "LNA"
                            bmpBtnAmpOFF(i) = Images.textToImage(strBmp, pbBandA.Height, pbBandA.Width, My.Resources.Boton_COMUN_OFF, 14, bcx, bcx + 4 + 2 + i, curTab)
                            pbPreAmpl.Image = bmpBtnAmpOFF(i)
                            bmpBtnAmpON(i) = Images.textToImage(strBmp, pbBandA.Height, pbBandA.Width, My.Resources.Boton_COMUN_ON, 14, 7, bcx + 4 + 2 + i, curTab)
                        End If
                        Select Case i
                            Case 0
                                strBmp = "Ant 1"
                            Case 1
                                strBmp = "Ant 2"
                        End Select
                        bmpBtnAntOFF(i) = Images.textToImage(strBmp, pbBandA.Height, pbBandA.Width, My.Resources.Boton_COMUN_OFF, 12, bcx, bcx + 4 + i, curTab)
                        vpbAnt(i).Image = bmpBtnAntOFF(i)
                        bmpBtnAntON(i) = Images.textToImage(strBmp, pbBandA.Height, pbBandA.Width, My.Resources.Boton_COMUN_ON, 12, 7, bcx + 4 + i, curTab)
                    End If
                    Select Case i
                        Case 0
                            strBmp = "Att.0"
                        Case 1
                            strBmp = "Att.6"
                        Case 2
                            strBmp = "Att.12"
                        Case 3
                            strBmp = "Att.18"
                    End Select
                    bmpBtnAttOFF(i) = Images.textToImage(strBmp, pbBandA.Height, pbBandA.Width, My.Resources.Boton_COMUN_OFF, 12, bcx, bcx + i, curTab)
                    vpbAtt(i).Image = bmpBtnAttOFF(i)
                    bmpBtnAttON(i) = Images.textToImage(strBmp, pbBandA.Height, pbBandA.Width, My.Resources.Boton_COMUN_ON, 12, 7, bcx + i, curTab)
                End If
            Next
        Catch ex As Exception
            bError = True
        End Try
    End Sub

    Sub tmr1Start()
        Try
            ' The first tick waits 500 ms; Timer1_Tick then switches the interval to 400 ms.
            Timer1.Interval = 500 'delay until the saved settings are loaded
            Timer1.Start()
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Each tick pumps messages and exits early if there is no state, no CAT object or no USB link,
    ''' or if a button handler is busy. It then polls PTT and, on a PTT1/PTT0 change, switches to
    ''' band 0 or back to the saved band, and finally redraws.
    ''' </summary>
    Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim bup As Boolean = False
        Dim bdown As Boolean = False
        Try
            Timer1.Interval = 400 'restore the interval in 0.4 sec
            For ii As Integer = 1 To 10
                Application.DoEvents() 'propagate the keypress
            Next
            If state Is Nothing Then Return
            ' bError set by any handler ends the program here.
            If bError Then Timer1.Stop() : Me.Close() : Return
            If state.cat1 Is Nothing Then Return
            If usb Is Nothing Then Return 'we are connected ?
            If enUsoBtns Then Return 'is not operating the buttons?
        Catch ex As Exception
        End Try

        ' autoTimer1 is released in the Finally block below, including on the Returns inside the
        ' Try, so ticks cannot overlap. A tick that cannot get it within 10 ms logs the timeout
        ' and skips this cycle.
        If Not autoTimer1.WaitOne(10) Then dlg_Log.logfile(Nothing, "tmr1 timeout") : Return
        Try
            Dim s1 As String = ""
            ' String literals are interned, so every SyncLock "timer1" in the program shares this
            ' one lock.
            SyncLock "timer1"
                If Not bIsConnected Then Return
                ' PTT is queried only when the port is open and reports no error; otherwise s1
                ' stays empty and neither branch below runs.
                If usb.ErrMsg.Length = 0 AndAlso usb.IsOpen Then 'check if in the meantime connection has been broken
                    s1 = UCase(state.PTT())
                Else
                End If
            End SyncLock
            ' The reply is upper-cased first, so "ptt1;" also matches.
            If s1 = "PTT1" & ";" Then
                ' Acts only on the edge from receive to transmit; repeated PTT1 replies do
                ' nothing.
                If Not bPTT Then
                    bPTT = True
                    ' Band, C value and attenuator are saved here; the band is restored on PTT0.
                    oldBand = state.cur_iBand
                    oldCValue = state.curState.CVal
                    oldAttValue = state.curState.Att
                    dlg_Log.logfile(Nothing, String.Format("store band={0} PTT1", oldBand))
                    Try
                        bStopPaso_x_1 = False
                        state.setBand(0, False)
                        bup = True
                        enUsoBtn = True
                    Catch ex As Exception
                    End Try
                    ' From here on dspAll does not redraw until PTT0 or the Finally block lifts
                    ' bStopPaso_x_1.
                    bStopPaso_x_1 = True
                    EnableDisableBtns(False)
                    Me.Panel1.Refresh()
                End If
            ElseIf s1 = "PTT0" & ";" Then
                If bPTT Then
                    EnableDisableBtns(True)
                    Try
                        bPTT = False
                        enUsoBtn = False
                        bStopPaso_x_1 = False
                        enUso = 0
                        state.setBand(oldBand, False)
                        bdown = True
                        Me.Panel1.Refresh()
                    Catch ex As Exception
                    End Try
                End If
            End If
            ' The CAT command poll runs on every tick, transmitting or not.
            state.cat1.getCmd(True, True)
            If Not bIsConnected Then Return
        Catch ex As Exception
            ' Any failure disconnects and stops the timer for good.
            desconectarDummy2()
            Timer1.Stop()
            dlg_Log.logfile(ex, "timer1_tick() err")
        Finally
            ' The lock flags are lifted just long enough for dspAll to draw band 0, then set again
            ' (enUso = -1) for the rest of the transmit.
            If bup Then
                Try
                    enUsoBtn = False
                    bStopPaso_x_1 = False
                    enUso = 0
                    dspAll()
                    enUsoBtn = True
                    bStopPaso_x_1 = True
                    enUso = -1
                Catch ex1 As Exception
                End Try
            ElseIf bdown Then
                Try
                    enUsoBtn = False
                    bStopPaso_x_1 = False
                    enUso = 0
                    dspAll()
                Catch ex1 As Exception
                End Try
            End If
            ' Releases the tick guard taken by WaitOne.
            autoTimer1.Set()
        End Try
    End Sub


    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            ' This exact LParam/WParam pair is handled as an Escape keypress and also marks the
            ' form as initiated.
            If m.LParam.ToInt64 = 65537 AndAlso m.WParam.ToInt64 = 27 Then
                initiated = True '<------- needed because for some reason the form1_load is not called on a two-monitor setup
                Form1_KeyDown(Nothing, New System.Windows.Forms.KeyEventArgs(Keys.Escape))
            End If
            ' Messages at or above WM_USER carry a command in WParam: 273 sets the frequency from
            ' LParam, 274 closes the form, 275 makes it topmost.
            If m.Msg >= WM_USER Then
                If m.WParam = CType(273, IntPtr) Then
                    setFr(m.LParam.ToInt64)
                ElseIf m.WParam = CType(274, IntPtr) Then
                    bNeedsToClose = True
                    nCloseMe = Nothing
                    Me.Close()
                ElseIf m.WParam = CType(275, IntPtr) Then
                    Me.TopMost = True
                Else

                End If
            ElseIf m.Msg = WM_DEVICECHANGE Then
                ' The delegate runs synchronously on the message thread.
                Dim d As New delDeviceChange(AddressOf mi.deviceChanged)
                d.Invoke()
            End If
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
            bError = True
        End Try
        ' A separate Try, so default message processing still happens after a failure in the
        ' custom handling above.
        Try
            MyBase.WndProc(m)
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub


    Sub deviceChanged()
        Try
            dlg_Log.logfile(Nothing, "device change")
            ' Errors while re-registering are swallowed, so a device event never propagates out of
            ' WndProc.
            registerHandlers()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' While TabStop is on, a key only drops focus. Otherwise Tab goes to the form handler and
    ''' turns TabStop off, Enter runs Clear, Store or Recall according to curTab2 (20, 21, 22), and
    ''' arrow keys go to the form handler.
    ''' </summary>
    Private Sub tbMem1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If sender.tabstop = True Then
            sender.lostfocus()
            e.Handled = True
        Else
            If e.KeyCode = Keys.Tab Then
                Form1_KeyDown(sender, e)
                Dim tb As AlphaBlendTextboxVB = sender
                tb.TabStop = False
                e.Handled = True
            ElseIf e.KeyCode = Keys.Enter Then
                ' cur_iBand is an Integer, so comparing with Nothing means comparing with 0, the
                ' By-Pass band.
                If curTab2 = 0 OrElse state.cur_iBand = Nothing Then Return
                If curTab2 = 20 Then
                    pbClear_Click(pbClear, Nothing)
                ElseIf curTab2 = 21 Then
                    pbStore_Click(pbClear, Nothing)
                ElseIf curTab2 = 22 Then
                    pbRecall_Click(pbClear, Nothing)
                End If
            End If
            If e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right OrElse e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down Then
                Form1_KeyDown(sender, e)
            End If
        End If
    End Sub
    Private Sub tbMem1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer
        For i = 0 To vtbTxtMem.Length - 1
            If vtbTxtMem(i).Name = DirectCast(sender, AlphaBlendTextboxVB).Name Then Exit For
        Next
        ' Whatever is typed becomes the current band's txt field.
        state.bandas(state.cur_iBand).txt = sender.text
    End Sub
    ''' <summary>
    ''' Forwards the key to the form, then turns TabStop off and marks the key handled.
    ''' </summary>
    Private Sub tbMemDummy_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            Form1_KeyDown(sender, e)
            Dim tb As AlphaBlendTextboxVB = sender
            tb.TabStop = False
            e.Handled = True
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the memory slot of the focused memory textbox to a fresh estadoBanda for the current
    ''' band. Focus then moves to tbMemDummy so that textbox loses focus, and the panel is redrawn.
    ''' </summary>
    Private Sub pbClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbClear.Click
        Try
            If state.cur_iBand = 0 Then Return
            Dim i As Integer = 0
            For i = 0 To vtbTxtMem.Length - 1
                If vtbTxtMem(i).Focused Then Exit For
            Next
            state.memory(i) = New estadoBanda(state.cur_iBand, state)
            tbMemDummy.Focus()
            dspAll()
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    Private Sub pbClear_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbClear.MouseDown
        Try
            ' The right button opens the context menu; any other button shows the pressed Clear
            ' bitmap.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                menuContexto(sender, e)
            Else
                pbClear.Image = bmpBtnMemON(0)
            End If
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

End Class
