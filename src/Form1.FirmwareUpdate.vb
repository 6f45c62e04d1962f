' Handles the memory Store/Recall/Clear picture buttons, routes several menu items, and runs the
' USB firmware reprogramming sequence. Store and Recall act on the memory slot whose textbox has
' focus, then move focus away and redraw with dspAll. Mouse down and up swap pressed and released
' images from bmpBtnMemON/bmpBtnMemOFF, using index 0 for Clear, 1 for Store and 2 for Recall.
' reprogram checks the address range in DT1 and sets state to Nothing while the device is
' reprogrammed. It does a one-byte handshake, then sends the data through grabaPaquetes, which
' packs its arguments into a grabapack for grabaPaquetes2. Errors in each handler go to
' dlg_Log.logfile instead of propagating.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Threading
Imports System.Data.OleDb
Imports System.Windows


Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    ' PRUEBA
    ' REPROGRAMACION

    Private Sub pbClear_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbClear.MouseUp
        Try
            ' A right-button release leaves the image alone, so only other buttons restore the
            ' released look.
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Exit Sub
            End If
            pbClear.Image = bmpBtnMemOFF(0)
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    Private Sub pbStore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbStore.Click
        Try
            ' With band index 0 the store does nothing and the display is not refreshed.
            If (state.cur_iBand = 0) Then Exit Sub
            Dim i As Integer
            ' The slot number is the index of the focused memory textbox; if none has focus,
            ' nothing is stored but the display still refreshes.
            For i = 0 To vtbTxtMem.Length - 1
                If ((vtbTxtMem(i).Focused)) Then
                    state.STOMem(i)
                    ' recargo el texto de la clase global a la forma:
                    Exit For
                End If
            Next
            ' Moving focus to the dummy box unfocuses the memory textbox, so the next Store or
            ' Recall needs a fresh click on a slot.
            tbMemDummy.Focus()
            dspAll()
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    Private Sub pbStore_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbStore.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                ' A right-click opens the context menu instead of showing the pressed image.
                menuContexto(sender, e)
                Exit Sub
            End If
            pbStore.Image = bmpBtnMemON(1)
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    Private Sub pbStore_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbStore.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Exit Sub
            End If
            pbStore.Image = bmpBtnMemOFF(1)
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    Private Sub pbRecall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbRecall.Click
        Try
            If (state.cur_iBand = 0) Then Exit Sub
            Dim indice As Integer
            ' Leaves indice at the focused textbox, which selects the memory slot to recall.
            For indice = 0 To vtbTxtMem.Length - 1
                If ((vtbTxtMem(indice).Focused)) Then Exit For
            Next
            Dim x As estadoBanda = Nothing
            Try
                If state.memory(indice) Is Nothing Then
                    MsgBox("Please, first click inside the memory's textbox to recall.")
                    Exit Sub
                End If
                ' The slot is serialised with ToString and parsed back into a band state. A parse
                ' failure is swallowed by the empty Catch, leaving x Nothing so the current band
                ' entry is kept.
                x = estadoBanda.parseEstadoBanda(state.memory(indice).ToString, state)
            Catch
            End Try

            If x IsNot Nothing Then
                state.bandas(state.cur_iBand) = x
            End If

            ' me aseguro que TODOS los parámetros de los bits WBPFW queden con los nuevos valores:
            state.curState.setC(state.memory(indice).CVal, True)
            state.curState.Ampl = state.memory(indice).Ampl
            state.curState.Ant = state.memory(indice).Ant
            state.curState.Att = state.memory(indice).Att
            tbMemDummy.Focus()

            dspAll()
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    Private Sub pbRecall_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbRecall.MouseDown
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                menuContexto(sender, e)
                Exit Sub
            End If
            pbRecall.Image = bmpBtnMemON(2)
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    Private Sub pbRecall_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbRecall.MouseUp
        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Exit Sub
            End If
            pbRecall.Image = bmpBtnMemOFF(2) 'imgRecallOFF
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub


    Private Sub ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetFrequencyToolStripMenuItem.Click, I2CSlavesAddressesToolStripMenuItem.Click, WriteTablesIntoHwToolStripMenuItem.Click, LogfileToolStripMenuItem.Click, FirmwareUpdateToolStripMenuItem.Click, mnClient.Click, mnServer.Click, mnCATcmd.Click
        Try
            ' PARA OBTENER EL NOMBRE EN MINÚSCULAS:
            Select Case LCase(sender.name)
                Case "mnclient"
                    ' Polling stops before the check, so it stays stopped even when the window is
                    ' refused.
                    Timer1.Stop()
                    If bSrv Then
                        MsgBox("Server window is already open, close first.")
                        Exit Sub
                    End If

                    bCli = True
                    cli = New RemoteClient
                    cli.Show()
                Case "mnserver"
                    Timer1.Stop()
                    If bCli Then
                        MsgBox("Client window is already open, close first.")
                        Exit Sub
                    End If
                    bSrv = True
                    srv = New RemoteServer
                    srv.frm = Me
                    srv.Show()
                Case Else
                    ' Other items reuse the keyboard handler with a KeyEventArgs built from the
                    ' item's ShortcutKeys, so each item acts exactly like its shortcut.
                    Dim mnI As Windows.Forms.ToolStripMenuItem = sender
                    Dim args As New KeyEventArgs(mnI.ShortcutKeys)
                    Form1_KeyDown(sender, args)
            End Select

        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    '/////////////////////////////////////////////////////////////////
    '///////  FW update


    Public Sub reprogram()

        ' Collects the handshake steps and is written to the log in Finally, whatever the outcome.
        Dim sbLog As New StringBuilder(10000)
        Dim salva_state As estado = Nothing
        Try
            ' 1- comprobar reprogramado
            ' INICIALIZO LA BARRA DE PROGRESO:
            progreso = New progress()
            ' DT1's first column holds addresses as hex text; the first row must be the fixed
            ' entry point &H2000.
            Dim primera_dir As Integer = Int32.Parse(Me.DT1.Rows(0)(0), System.Globalization.NumberStyles.HexNumber)

            ' terminar con 40
            Dim ultima_dir As Integer = Int32.Parse(Me.DT1.Rows(Me.DT1.Rows.Count - 1)(0), Globalization.NumberStyles.HexNumber)
            ' Rounds the last address up to the end of its 64-byte block. Example: &H2F85 Mod 64 =
            ' 5, resto = 59, giving &H2F85 + 58 = &H2FBF. An aligned &H2FC0 gives resto 64 and
            ' becomes &H2FFF, a full block.
            Dim resto As Integer = 64 - (ultima_dir Mod 64)
            ultima_dir += resto - 1
            Dim ENTRY_POINT_fijo As Integer = &H2000 ' el primer dato SIEMPRE debe ir en 2000 !!!!
            ' entry point:
            If primera_dir <> ENTRY_POINT_fijo Then
                MessageBox.Show("Imcompatible file.", "Firmware update", MessageBoxButtons.OK)
                Exit Sub
            End If
            prueba = False
            isReprogram = False

            ' state must exist because its cat1 object sends the device commands below.
            If state Is Nothing Then Exit Sub

            If MessageBox.Show("Do you really want the firmware to be updated?", "Firmware Update", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Dim result As DialogResult = MsgBox("Don't stop the process, wait untill finished !! Continue?", CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, MsgBoxStyle), "Warning!")
                If result <> DialogResult.OK Then
                    Exit Sub
                End If
                ' Buttons stay disabled for the whole update; Finally re-enables them on every
                ' exit.
                EnableDisableBtns(False)

                ' From here on, state stays Nothing while the device is being reprogrammed. The
                ' saved copy is put back on every exit below, an error's too.
                salva_state = state
                state = Nothing
                enUsoBtn = False
                ' DEJAR DE HACER POLL PARA NO INTERFERIR:
                Timer1.Stop()
                ' Both conectar's return value and bIsConnected must be true; each failure puts
                ' the saved state back before leaving.
                If Not conectar(True, False) Then
                    state = salva_state
                    MessageBox.Show("Couldn't find the device")
                    Exit Sub
                Else
                    If Not bIsConnected Then
                        state = salva_state
                        System.Windows.Forms.MessageBox.Show("Couldn't find the device")
                        Exit Sub
                    End If
                End If
                Timer1.Stop()
                'Poner en modo reprogramacion al Hardware:
                Threading.Thread.Sleep(200)
                Application.DoEvents()
                If usb.IsOpen AndAlso salva_state.cat1 IsNot Nothing Then salva_state.cat1.getCmd(False, True)
                Dim bCompleta As Boolean = False
                Dim bytEnvioUSB(0) As Byte
                salva_state.cat1.RPG()
                sbLog.Append("Sent reprogm. cmd" & vbCrLf)

                'Waiteo la respuesta del hardware --> modo reprogramcion

                Dim cantLeida As Integer = usb.Read(bytEnvioUSB)
                If cantLeida = bytEnvioUSB.Length AndAlso bytEnvioUSB(0) = 10 Then
                    sbLog.Append("read 10 ---> passed" & vbCrLf)

                    'comunico al hardware que deseo reprogramar:
                    bytEnvioUSB(0) = &H17
                    ' A write count of 0 means nothing was sent, so packet transfer is skipped and
                    ' bCompleta stays False.
                    If usb.Write(bytEnvioUSB) = 0 Then

                    Else
                        sbLog.Append("sent 23 ---> passed" & vbCrLf)
                        ' Both timers' enabled flags are saved, the timers are stopped during the
                        ' transfer, and each one is restarted only if it was running before.
                        Dim poll1 As Boolean = Timer1.Enabled
                        Dim poll2 As Boolean = Timer2.Enabled
                        Timer1.Enabled = False
                        Timer2.Enabled = False

                        'Comienzo a  llenar los paquetes y enviarlos al hardware
                        bCompleta = grabaPaquetes(String.Format("{000000}", Hex(ENTRY_POINT_fijo)), String.Format("{000000}", Hex(ultima_dir)), False, 0, "", True)
                        If poll1 Then Timer1.Start()
                        If poll2 Then Timer2.Start()
                    End If

                    If bCompleta Then
                        sbLog.Append("written 20 ---> passed" & vbCrLf)
                        sbLog.Append("UPDATE SUCCEEDED" & vbCrLf)
                        MsgBox("UPDATE SUCCEEDED.", MsgBoxStyle.Information, "Firmware Updated")
                        ' If this close command is written, the form stays open with state
                        ' restored, and the user is reminded to reload the frequency tables. If
                        ' the write returns 0, the generic path below closes the form.
                        Dim cmd() As Byte = {&H0, &H12, &H0, &H14} 'Cierra la aplicacion 0x14 -> end by CAT
                        If usb.Write(cmd) <> 0 Then
                            Application.DoEvents()
                            Threading.Thread.Sleep(200)
                            desconectar()
                            state = salva_state

                            MsgBox("Important:" & vbCrLf & _
                            "Remember to upload inmediately the frequency tables!", MsgBoxStyle.Exclamation)
                            Exit Sub
                        End If
                    End If
                End If
                ' Restores state for every remaining path: a failed handshake, a failed transfer,
                ' or a close command that wasn't sent.
                state = salva_state

                Dim cad As String = vbCrLf & "Please, turn hardware's power off."
                If bCompleta = False Then
                    MessageBox.Show("Update has failed.")
                Else
                    MessageBox.Show("Firmware updated." & cad)
                End If
                ' Errors from disconnecting are ignored so the form still closes.
                Try
                    desconectar()
                Catch ex2 As Exception
                End Try
                Me.Close()
            End If

        Catch ex As Exception
            ' salva_state is Nothing if the error came before it was saved; state was not changed
            ' then and is left alone.
            If salva_state IsNot Nothing Then state = salva_state
            dlg_Log.logfile(ex, "")
            MessageBox.Show(ex.ToString)
        Finally
            dlg_Log.logfile(Nothing, sbLog.ToString)

            EnableDisableBtns(True)
            enUsoBtn = False
        End Try

    End Sub

    Public Function grabaPaquetes(ByVal ini As String, ByVal fin As String, ByVal esEEPROM As Boolean, ByVal rdwr As Integer, ByVal datos As String) As Boolean
        ' This overload always passes REPROGRAMAR as False.
        Return grabaPaquetes(ini, fin, esEEPROM, rdwr, datos, False)

    End Function
    ''' <summary>
    ''' Exceptions from grabaPaquetes2 are logged, and the caller only sees grbp.resultado.
    ''' Progress goes to the shared instance mi, not necessarily Me.
    ''' </summary>
    Public Function grabaPaquetes(ByVal ini As String, ByVal fin As String, ByVal esEEPROM As Boolean, ByVal rdwr As Integer, ByVal datos As String, ByVal REPROGRAMAR As Boolean) As Boolean
        ' Packs all six arguments into one object for grabaPaquetes2; the result is read back from
        ' its resultado field.
        Dim grbp As New grabapack
        Try
            With grbp
                .ini = ini : .fin = fin : .datos = datos : .esEEPROM = esEEPROM : .REPROGRAMAR = REPROGRAMAR : .rdwr = rdwr
                .progreso = mi.progreso
            End With
            grabaPaquetes2(grbp)

        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        Finally
        End Try
        Return grbp.resultado
    End Function


End Class
