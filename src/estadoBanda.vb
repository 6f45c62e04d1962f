' Holds one band's settings (att1, ant1, paso1, ampl1 and the value Cval1), turns them into a
' "||"-separated line and back, and pushes changes through parent.cat1 while keeping the form's
' display current. Changes go through verifyC_and_Dsp, which clamps Cval1 to the current band's
' range from Form1.tblIniFin, reconnects if needed, sends the value and redraws. setC fills the
' shared setCobj1 and calls setC2. setC2 moves Cval1 to the target in one jump, or one unit at a
' time when Paso is 1, pumping UI events so a stop flag or bCancel can end the sweep.
Imports System.Threading
Public Class estadoBanda

    ''' <summary>
    ''' Parameters for setC2; setC refills the one shared instance setCobj1 on each call, and
    ''' setting bCancel while a sweep is pumping events ends that sweep early.
    ''' </summary>
    Public Class setCObj
        Public val As Integer
        Public sendCATcmd As Boolean = True
        Public bCancel As Boolean
    End Class
    Delegate Sub setC2Del(ByVal o As setCObj)


    ''' <summary>
    ''' Cached band settings that the public properties write and forward to parent.cat1.
    ''' </summary>
    Private att1 As Integer
    Private ant1 As Integer = 0
    Private paso1 As Integer
    Private ampl1 As Integer
    Private Cval1 As Integer

    Private iBanda As Integer
    Private parent As estado

    Private ts As New TimeSpan(Now.Ticks)
    Public txt As String
    Private t As Thread
    Private rs As USB
    ''' <summary>
    ''' Shared by all instances: while it is signaled, setC2's WaitOne returns at once and the move
    ''' is skipped.
    ''' </summary>
    Public Shared mtxEB As New ManualResetEvent(False)
    Public Shared setCobj1 As New setCObj
    ''' <summary>
    ''' Caches parent.rs, so parent must already hold it. Paso starts at 2; band 0 gets -1 in every
    ''' setting except Cval1, which stays 0.
    ''' </summary>
    Public Sub New(ByVal iBanda As Integer, ByVal parent As estado)
        Me.iBanda = iBanda
        Me.parent = parent
        rs = parent.rs
        paso1 = 2
        If iBanda = 0 Then
            att1 = -1
            ant1 = -1
            paso1 = -1
            ampl1 = -1
        End If
    End Sub


    ''' <summary>
    ''' Builds seven fields in the order parseEstadoBanda reads them, e.g. att1 3, ant1 1, Paso 2,
    ''' ampl1 0, Cval1 120, iBanda 4, txt "a" gives "3||1||2||0||120||4||a". On an exception it
    ''' tries desconectarDummy2. If that also throws, it sets bError, logs both exceptions and
    ''' closes Form1. Either way it returns an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim buf As String()
        Try
            ' Len as a condition is True for non-empty text; Nothing has length 0 and becomes "".
            ' Stripping "||", CR and LF keeps txt one last field on one line.
            If Len(txt) Then
                txt = Replace(txt, "||", "")
                txt = Replace(txt, vbCr, "")
                txt = Replace(txt, vbLf, "")
            Else
                txt = ""
            End If
            buf = {att1.ToString, ant1.ToString, Paso.ToString, ampl1.ToString, Cval1.ToString, iBanda.ToString, txt}
        Catch ex As Exception
            Try
                parent.frm.desconectarDummy2()
            Catch ex2 As Exception
                Form1.bError = True
                dlg_Log.logfile(ex, "")
                dlg_Log.logfile(ex2, "")
                Form1.Close()
            End Try
            Return ""
        End Try
        Return Join(buf, "||")
    End Function
    ''' <summary>
    ''' Inverse of ToString. Text under three characters returns Nothing, and fields that fail
    ''' Integer.TryParse become 0. With fewer than six fields the indexing throws before any object
    ''' exists, so Nothing is returned. With exactly six fields the object is built before dat(6)
    ''' throws, so it comes back with txt unset. Exceptions go to desconectarDummy2 and the log, and
    ''' Form1 is closed if that also fails.
    ''' </summary>
    Public Shared Function parseEstadoBanda(ByVal txt As String, ByVal parent As estado) As estadoBanda

        Dim eb1 As estadoBanda = Nothing
        Try
            If Len(txt) < 3 Then
                GoTo out
            End If

            Dim dat() As String = Split(txt, "||")
            Dim att1, ant1, paso1, ampl1, Cval1, iBanda As Integer

            Integer.TryParse(dat(0), att1)
            Integer.TryParse(dat(1), ant1)
            Integer.TryParse(dat(2), paso1)
            Integer.TryParse(dat(3), ampl1)
            Integer.TryParse(dat(4), Cval1)
            Integer.TryParse(dat(5), iBanda)
            eb1 = New estadoBanda(iBanda, parent)
            eb1.att1 = att1
            eb1.ant1 = ant1
            eb1.paso1 = paso1
            eb1.ampl1 = ampl1
            eb1.Cval1 = Cval1
            eb1.txt = dat(6)
        Catch ex As Exception
            Try
                parent.frm.desconectarDummy2()
                dlg_Log.logfile(ex, "")
            Catch ex2 As Exception
                Form1.bError = True
                dlg_Log.logfile(ex, "")
                dlg_Log.logfile(ex2, "")
                Form1.Close()
            End Try
        End Try
out:
        Return eb1
    End Function

    Public ReadOnly Property CVal As Integer
        Get
            Return Cval1
        End Get
    End Property
    ''' <summary>
    ''' Ignored for band 0. With bUseStep only +1 and -1 move Cval1, by paso1 (Cval1 100, paso1 2,
    ''' incr -1 gives 98). Any other incr leaves Cval1 unchanged but still verifies and redraws.
    ''' Without bUseStep, incr is added as is.
    ''' </summary>
    Public Sub AddToC(ByVal incr As Integer, Optional ByVal bUseStep As Boolean = True)
        If iBanda = 0 Then
            Exit Sub
        End If
        If bUseStep Then
            If incr = 1 Then
                Cval1 += paso1
            ElseIf incr = -1 Then
                Cval1 -= paso1
            End If
        Else
            Cval1 += incr
        End If
        verifyC_and_Dsp()

    End Sub

    ''' <summary>
    ''' Returns True without side effects when the current band is 0, and False when the form has no
    ''' state. Otherwise it clamps Cval1, ensures the link is up, sends through cat1.CP and redraws;
    ''' True means this completed. With sendCATcmd False it only clamps and redraws.
    ''' </summary>
    Public Function verifyC_and_Dsp(Optional ByVal sendCATcmd As Boolean = True) As Boolean
        Dim bOk As Boolean
        Dim bRet As Boolean
        bOk = False
        If parent.cur_iBand = 0 Then
            bRet = True
        ElseIf parent.frm.state Is Nothing Then
            bRet = False
        Else
            Try
                ' Range comes from row cur_iBand-1 of tblIniFin: the upper bound is column 0 and
                ' the lower bound is column 0 minus column 3. Row (200, ., ., 150) allows 50 to
                ' 200, so a Cval1 of 230 beeps and becomes 200.
                Dim minC As Integer = Form1.tblIniFin(parent.frm.state.cur_iBand - 1)(0) - Form1.tblIniFin(parent.frm.state.cur_iBand - 1)(3)
                If Cval1 > Form1.tblIniFin(parent.frm.state.cur_iBand - 1)(0) Then
                    Beep()
                    Cval1 = Form1.tblIniFin(parent.frm.state.cur_iBand - 1)(0)
                ElseIf Cval1 < minC Then
                    Beep()
                    Cval1 = minC
                End If
                If parent.frm IsNot Nothing Then
                    ' A failed reconnect returns False and skips the send and the redraw, except
                    ' in prueba or bCli mode. An exception from conectar also sets Form1.bError.
                    If sendCATcmd AndAlso Not Form1.bIsConnected Then
                        Try
                            If Not parent.frm.conectar(False, True) Then
                                If Not Form1.prueba AndAlso Not Form1.bCli Then
                                    bRet = False
                                    GoTo fin
                                End If
                            End If

                        Catch ex As Exception
                            Form1.bError = True
                            bRet = False
                            GoTo fin
                        End Try

                    End If
                    If sendCATcmd AndAlso parent.cat1 IsNot Nothing Then
                        If Not Form1.prueba OrElse Form1.bCli Then
                            parent.cat1.CP(Cval1)
                        End If

                    End If
                    parent.frm.dspDial()
                    parent.frm.panel1_refresh()
                End If
                bOk = True

            Catch ex As Exception
                Try
                    parent.frm.desconectarDummy2()
                Catch ex2 As Exception
                    Form1.bError = True
                    dlg_Log.logfile(ex, "")
                    dlg_Log.logfile(ex2, "")
                    Form1.Close()
                End Try
            End Try
            bRet = bOk
        End If
fin:
        Return bRet
    End Function

    ''' <summary>
    ''' Bands above 5 are always driven to 0. When Paso is 1, buttons are disabled for the move and
    ''' re-enabled in Finally. Exceptions from the move are swallowed.
    ''' </summary>
    Public Sub setC(ByVal val As Integer, Optional ByVal sendCATcmd As Boolean = True)
        Try
            Try


                If iBanda > 5 Then
                    val = 0
                End If
                setCobj1.val = val
                setCobj1.bCancel = False
                setCobj1.sendCATcmd = sendCATcmd
                If Paso = 1 Then
                    Form1.mi.EnableDisableBtns(False)
                End If
                ' Timer1 is paused during the move and restarted only if it was running before.
                Dim bTimer1Enabled As Boolean = Form1.mi.Timer1.Enabled
                Form1.Timer1.Stop()
                setC2(setCobj1)
                If bTimer1Enabled Then
                    Form1.mi.Timer1.Start()
                End If
                ' maxValCmouseWheel is lowered to val and minValCmouseWheel raised to val: with
                ' max 500, min 0 and val 300, both end at 300.
                If parent.frm.maxValCmouseWheel > val Then
                    parent.frm.maxValCmouseWheel = val
                End If
                If parent.frm.minValCmouseWheel < val Then
                    parent.frm.minValCmouseWheel = val
                End If


            Catch ex As Exception

            End Try
        Finally
            If Paso = 1 Then
                Form1.mi.EnableDisableBtns(True)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Static locals here have one copy per instance. bBussy makes calls arriving mid-move, such as
    ''' those from events pumped by DoEvents, return at once, and Finally clears it even after an
    ''' exception. Band 0 only re-verifies the current Cval1.
    ''' </summary>
    Public Sub setC2(ByVal o As setCObj)
        Static bBussy As Boolean
        Static vALOld As Integer = -1
        Static iBandaOld As Integer = -1
        If bBussy Then
            Exit Sub
        End If
        Dim val As Integer = o.val
        Dim sendCATcmd As Boolean = o.sendCATcmd
        Try
            bBussy = True
            Try
            Catch ex As Exception
                Form1.bError = True
            End Try
            If parent.frm IsNot Nothing Then
            End If
            If iBanda <> 0 Then
                Dim CvalIni As Integer = Cval1

                ' Same clamp as verifyC_and_Dsp, but applied to the target using Form1.state's
                ' band, and skipped when the table or state is missing.
                If Form1.tblIniFin IsNot Nothing AndAlso Not Form1.state Is Nothing Then
                    Dim minVal As Integer = Form1.tblIniFin(Form1.state.cur_iBand - 1)(0) - Form1.tblIniFin(Form1.state.cur_iBand - 1)(3)
                    If val > Form1.tblIniFin(Form1.state.cur_iBand - 1)(0) Then
                        Beep()
                        val = Form1.tblIniFin(Form1.state.cur_iBand - 1)(0) 'No te pases...
                    ElseIf val < minVal Then
                        Beep()
                        val = minVal 'No te pases...
                    End If
                End If
                If vALOld = val AndAlso iBandaOld = iBanda Then
                End If

                vALOld = val
                iBandaOld = iBanda

                ' WaitOne(39) returns False after 39 ms when mtxEB is not signaled, which is the
                ' only case that moves.
                If Not mtxEB.WaitOne(39) Then
                    Form1.bStopPaso_x_1 = False
                    Dim i As Integer
                    ' Target at or below the current value. With Paso 1 it walks down one unit per
                    ' step; otherwise it jumps straight to val below.
                    If Cval1 >= val Then
                        If Paso = 1 Then
                            For i = (CvalIni) To (val) Step -Paso
                                ' Skips i equal to the start value, so 105 down to 100 sends 104,
                                ' 103, 102, 101 and 100. Each value is clamped, sent and drawn,
                                ' and a failed verify triggers desconectarDummy2.
                                If i < Cval1 Then
                                    Cval1 = i
                                    If parent.frm IsNot Nothing Then
                                        If Not verifyC_and_Dsp() Then
                                            Try
                                                parent.frm.desconectarDummy2()
                                            Catch ex As Exception
                                                Form1.bError = True
                                                dlg_Log.logfile(ex, "")
                                                Form1.Close()
                                            End Try
                                        End If
                                    Else
                                        If Not verifyC_and_Dsp() Then
                                            Try
                                                parent.frm.desconectarDummy2()
                                            Catch ex As Exception
                                                Form1.bError = True
                                                dlg_Log.logfile(ex, "")
                                                Form1.Close()
                                            End Try
                                        End If
                                    End If
                                    Thread.Sleep(0)
                                    ' Lets the display repaint and lets handlers set bStopPaso_x_1
                                    ' or bCancel mid-sweep.
                                    Application.DoEvents()
                                    ' AndAlso binds tighter than OrElse: it stops when the form
                                    ' exists and bStopPaso_x_1 is set, or whenever bCancel is set.
                                    ' The interim val+1 is drawn but not sent.
                                    If parent.frm IsNot Nothing AndAlso Form1.bStopPaso_x_1 OrElse setCobj1.bCancel Then
                                        Cval1 = val + 1
                                        verifyC_and_Dsp(False)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        ' Whether the sweep finished, stopped or never ran, Cval1 ends at val and
                        ' is verified with the caller's sendCATcmd.
                        Cval1 = val
                        verifyC_and_Dsp(sendCATcmd)
                    Else
                        If Cval1 < val Then

                            If Paso = 1 Then
                                For i = (CvalIni) To (val) Step Paso
                                    If i > Cval1 Then
                                        Cval1 = i
                                        If parent.frm IsNot Nothing Then
                                            If Not verifyC_and_Dsp() Then
                                                Try
                                                    parent.frm.desconectarDummy2()
                                                Catch ex As Exception
                                                    Form1.bError = True
                                                    dlg_Log.logfile(ex, "")
                                                    Form1.Close()
                                                End Try
                                            End If
                                        Else
                                            If Not verifyC_and_Dsp() Then
                                                Try
                                                    parent.frm.desconectarDummy2()
                                                Catch ex As Exception
                                                    Form1.bError = True
                                                    dlg_Log.logfile(ex, "")
                                                    Form1.Close()
                                                End Try
                                            End If
                                        End If
                                        Thread.Sleep(0)
                                        Application.DoEvents()

                                    End If
                                    ' This check runs on every iteration, and the interim val-1 is
                                    ' verified with sending enabled.
                                    If parent.frm IsNot Nothing AndAlso Form1.bStopPaso_x_1 OrElse setCobj1.bCancel Then
                                        Cval1 = val - 1
                                        verifyC_and_Dsp()
                                        Exit For
                                    End If
                                Next
                            End If
                            Cval1 = val
                            verifyC_and_Dsp(sendCATcmd)
                        End If
                    End If
                End If
                ' Clears the event so the next call's WaitOne times out and moves again, unless
                ' mtxEB is signaled anew.
                mtxEB.Reset()
            Else
                verifyC_and_Dsp(sendCATcmd)

            End If

        Catch tae As Threading.ThreadAbortException
        Catch ex As Exception


            dlg_Log.logfile(ex, "")
            Try
            Catch ex2 As Exception
                Form1.bError = True
                dlg_Log.logfile(ex, "")
                dlg_Log.logfile(ex2, "")
                Form1.Close()
            End Try
        Finally
            bBussy = False
        End Try


    End Sub


    ''' <summary>
    ''' Ignored for band 0. It sends through cat1.RA unless in prueba mode without bCli,
    ''' reconnecting first if rs is closed. It then re-verifies Cval1 and redraws. Exceptions reach
    ''' the caller.
    ''' </summary>
    Public Property Att As Integer
        Get
            Return att1

        End Get
        Set(ByVal value As Integer)
            If iBanda = 0 Then
                Exit Property
            End If
            att1 = value

            If parent.cat1 IsNot Nothing AndAlso (Not Form1.prueba OrElse Form1.bCli) Then

                If Not rs.IsOpen Then
                    parent.frm.conectar(False, True)
                End If

                parent.cat1.RA(att1)
            End If
            verifyC_and_Dsp()

            parent.frm.dspAll()
        End Set
    End Property

    Public Property Ant As Integer
        Get
            Return ant1
        End Get
        Set(ByVal value As Integer)
            Try


                ' This test has no body, so ant1 is stored and sent for every band, band 0
                ' included.
                If iBanda = 0 Then
                End If
                ant1 = value

                If parent.cat1 IsNot Nothing AndAlso (Not Form1.prueba OrElse Form1.bCli) Then
                    If Not parent.rs.IsOpen Then
                        parent.frm.conectar(False, True)
                    End If

                    parent.cat1.AN(ant1)
                End If
                verifyC_and_Dsp()

                parent.frm.dspAll()
            Catch ex As Exception
                Try
                    parent.frm.desconectarDummy2()
                    dlg_Log.logfile(ex, "")
                Catch ex2 As Exception
                    Form1.bError = True
                    dlg_Log.logfile(ex, "")
                    dlg_Log.logfile(ex2, "")
                    Form1.Close()
                End Try
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Paso 1 selects unit-by-unit sweeps in setC2. With the link closed, cat1.CS is sent only if
    ''' conectar succeeds, and the redraw requires frm.state.
    ''' </summary>
    Public Property Paso As Integer
        Get
            Return paso1
        End Get
        Set(ByVal value As Integer)
            Try


                If iBanda = 0 Then
                    Exit Property
                End If
                paso1 = value
                If parent.cat1 IsNot Nothing AndAlso (Not Form1.prueba OrElse Form1.bCli) Then
                    If Not parent.rs.IsOpen Then
                        If parent.frm.conectar(False, True) Then
                            parent.cat1.CS(value)
                        End If
                    Else
                        parent.cat1.CS(value)

                    End If
                End If
                verifyC_and_Dsp()
                If parent.frm.state IsNot Nothing Then
                    parent.frm.dspAll()

                End If

            Catch ex As Exception
                Try
                    parent.frm.desconectarDummy2()
                    dlg_Log.logfile(ex, "")
                Catch ex2 As Exception
                    Form1.bError = True
                    dlg_Log.logfile(ex, "")
                    dlg_Log.logfile(ex2, "")
                    Form1.Close()
                End Try
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Same flow as Ant but sends through cat1.PA and ignores band 0.
    ''' </summary>
    Public Property Ampl As Integer
        Get
            Return ampl1
        End Get
        Set(ByVal value As Integer)
            Try


                If iBanda = 0 Then
                    Exit Property
                End If
                ampl1 = value

                If parent.cat1 IsNot Nothing AndAlso (Not Form1.prueba OrElse Form1.bCli) Then
                    If Not parent.rs.IsOpen Then
                        parent.frm.conectar(False, True)
                    End If
                    parent.cat1.PA(ampl1)
                End If
                verifyC_and_Dsp()
                parent.frm.dspAll()
            Catch ex As Exception
                Try
                    parent.frm.desconectarDummy2()
                    dlg_Log.logfile(ex, "")
                Catch ex2 As Exception
                    Form1.bError = True
                    dlg_Log.logfile(ex, "")
                    dlg_Log.logfile(ex2, "")
                    Form1.Close()
                End Try
            End Try
        End Set
    End Property

End Class
