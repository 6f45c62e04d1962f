Imports System.Text

''' <summary>
''' The rules the panel's jobs rest on: CAT's command forms and reply splitting, the range of C,
''' a band's text, the dial's scale and the memories' text.
''' </summary>
<Collection("app")>
Public Class RuleTests

    <Fact>
    Public Sub CAT_writes_each_setting_in_its_own_form()
        App.ClearLog()
        App.UI(Sub()
                   Dim c As CAT = App.F.state.cat1
                   ' Each call writes at once to the device, in this order.
                   c.CP(45) : c.CS(3) : c.RA(1) : c.AN(0) : c.FA(7100000) : c.BN(4) : c.PA(1)
               End Sub)
        Assert.True(App.Received("PA1;"))
        ' C 45 gives "CP045;", frequency 7100000 gives "FA00007100000;" (11 digits), and RA(1) and
        ' AN(0) send the values shown, not their arguments.
        Assert.Equal({"CP045;", "CS03;", "RA06;", "AN1;", "FA00007100000;", "BN4;", "PA1;"}, App.Commands().ToArray())
    End Sub

    <Fact>
    Public Sub Assigning_the_form_sends_the_current_bands_first_capacitor()
        App.Press(App.F.pbBandF)
        App.ClearLog()
        ' Assigning frm sends the first entry of band F's row (index 5) in tblIniFin.
        App.UI(Sub() App.F.state.frm = App.F)
        Assert.True(App.Received("CP" & CInt(Form1.tblIniFin(5)(0)).ToString("000") & ";"))
    End Sub

    <Fact>
    Public Sub dspAll_from_another_thread_redraws_on_the_UI_thread()
        Dim f As Form1 = App.F
        ' Windows Forms refuses a control's use from a thread other than its own.
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            ' Called from the test thread, not through UI; it passes only if dspAll hands its
            ' drawing to the UI thread, since the check is on. The check is shared, so Finally
            ' turns it off again.
            f.dspAll()
        Finally
            Control.CheckForIllegalCrossThreadCalls = False
        End Try
    End Sub

    <Fact>
    Public Sub getCmd_gives_PTT_its_last_reply_and_keeps_the_others_for_the_next_read()
        Dim r As String() = App.UI(Function()
                                       Dim f As Form1 = App.F
                                       ' The timer is stopped so its polls do not take the replies
                                       ' read below.
                                       f.Timer1.Stop()
                                       f.usb.Write(Encoding.ASCII.GetBytes("FA;PTT;"))
                                       Thread.Sleep(300)
                                       ' The PTT reply comes back at once; the FA reply is kept
                                       ' for the next read.
                                       Dim ptt As String = f.state.cat1.getCmd(True)
                                       f.usb.Write(Encoding.ASCII.GetBytes("CP;"))
                                       Thread.Sleep(300)
                                       ' The kept FA reply and the new CP reply come back
                                       ' together, in that order.
                                       Dim rest As String = f.state.cat1.getCmd()
                                       f.tmr1Start()
                                       Return {ptt, rest}
                                   End Function)
        Assert.Equal("PTT0;", r(0))
        Assert.Matches("^FA\d{11};CP\d{3};$", r(1))
    End Sub

    <Fact>
    Public Sub setC_keeps_C_inside_the_bands_range()
        App.Press(App.F.pbBandD)
        App.UI(Sub() App.F.state.curState.Paso = 2)
        Dim top As Integer = CInt(Form1.tblIniFin(3)(0))
        ' The band's lowest C is its first entry minus its fourth.
        Dim bottom As Integer = CInt(Form1.tblIniFin(3)(0) - Form1.tblIniFin(3)(3))
        App.ClearLog()
        ' 40 above the top is held at the top; 40 below the bottom is held at the bottom and sent.
        App.UI(Sub() App.F.state.curState.setC(top + 40, True))
        Assert.Equal(top, App.UI(Function() App.F.state.curState.CVal))
        App.UI(Sub() App.F.state.curState.setC(bottom - 40, True))
        Assert.Equal(bottom, App.UI(Function() App.F.state.curState.CVal))
        Assert.True(App.Received("CP" & bottom.ToString("000") & ";"))
    End Sub

    <Fact>
    Public Sub A_bands_text_reads_back_as_the_same_band()
        App.Press(App.F.pbBandB)
        App.UI(Sub()
                   Dim st As estado = App.F.state
                   st.curState.txt = "a||b" & vbCrLf & "c"
                   Dim s As String = st.curState.ToString()
                   ' The "||" and the line break are taken out of the text, which ends the line
                   ' after the separator fields.
                   Assert.EndsWith("||2||abc", s)
                   Dim back As estadoBanda = estadoBanda.parseEstadoBanda(s, st)
                   ' Parsing gives back a band that writes the same line; a line too short, like
                   ' "ab", gives Nothing.
                   Assert.Equal(s, back.ToString())
                   Assert.Equal(st.curState.CVal, back.CVal)
                   Assert.Null(estadoBanda.parseEstadoBanda("ab", st))
                   st.curState.txt = ""
               End Sub)
    End Sub

    <Fact>
    Public Sub getFr_interpolates_between_table_rows()
        Dim row0 As Decimal() = Form1.tblFr(0)(0), row1 As Decimal() = Form1.tblFr(0)(1)
        ' Midway between the first two rows of table 0 (CInt rounds a half to even).
        Dim cap As Integer = CInt((row0(0) + row1(0)) / 2)
        ' Straight-line interpolation; for rows (100, 7000000) and (200, 7200000), cap 150 gives
        ' 7100000 Hz, written "7.100 MHz".
        Dim hz As Double = row0(1) + (cap - row0(0)) * (row1(1) - row0(1)) / (row1(0) - row0(0))
        Dim expected As String = String.Format(Globalization.CultureInfo.InvariantCulture, "{0:0.000} MHz", hz / 1000000)
        Assert.Equal(expected, App.UI(Function() App.F.getFr(cap, 1)))
        ' Band 7 has no read-out.
        Assert.Equal("", App.UI(Function() App.F.getFr(cap, 7)))
    End Sub

    <Fact>
    Public Sub Dial_position_and_C_from_the_mouse_are_inverses()
        App.Press(App.F.pbBandC)
        Dim top As Integer = CInt(Form1.tblIniFin(2)(0))
        ' The top of band C sits at position 95.
        Assert.Equal(95, App.UI(Function() App.F.getPosFromCVal(top)))
        For Each cv As Integer In {0, 100, 300, top}
            Dim pos As Integer = App.UI(Function() App.F.getPosFromCVal(cv))
            ' Position to C back to position rounds to whole numbers, so within 1 is allowed.
            Assert.InRange(App.UI(Function() App.F.CValFromMousePos(pos)), cv - 1, cv + 1)
        Next
    End Sub

    <Fact>
    Public Sub Memories_text_cut_short_or_damaged_keeps_what_came_before()
        App.UI(Sub()
                   Dim st As New estado(App.F)
                   st.setBand(2, False)
                   st.curState.txt = "two"
                   st.STOMem(0)
                   ' The memories' text splits on blank lines; only the first three parts are
                   ' kept, with "zz" after them.
                   Dim parts As String() = Split(st.memAllToString(), vbCrLf & vbCrLf)
                   Dim st2 As New estado(App.F)
                   ' The damaged tail is dropped and what came before is still read.
                   st2.parseAllMemories(Join(parts.Take(3).ToArray(), vbCrLf & vbCrLf) & vbCrLf & vbCrLf & "zz")
                   st2.setBand(2, False)
                   Assert.Equal("two", st2.memory(0).txt)
                   ' Text that cannot be read leaves the memories already held.
                   st2.parseAllMemories("x")
                   Assert.Equal("two", st2.memory(0).txt)
                   ' The test's own estado objects share the form; the form's state is put back on
                   ' its band.
                   App.F.state.setBand(App.F.state.cur_iBand, False)
               End Sub)
    End Sub
End Class
