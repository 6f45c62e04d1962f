''' <summary>
''' Jobs 2 to 7 and 17: each click reaches the stand-in as its command, through Form1 as the
''' program joins it.
''' </summary>
<Collection("app")>
Public Class PanelTests

    ''' <summary>
    ''' Presses the button, then waits up to 3 s for the current band to match the button's place in
    ''' vpbBands.
    ''' </summary>
    Private Shared Sub ToBand(pb As PictureBox)
        App.Press(pb)
        App.WaitFor(Function() App.Band() = Array.IndexOf(App.UI(Function() App.F.vpbBands), pb), 3000)
    End Sub

    <Fact>
    Public Sub Band_button_sends_BN_then_the_bands_attenuator_capacitor_and_antenna()
        ToBand(App.F.pbBandC)
        ' Band A is given band C's capacitor, so any change in the read-out below comes from the
        ' band alone.
        Dim cC As Integer = App.CVal()
        ToBand(App.F.pbBandA)
        App.Call_(App.F, "pbStep_Click", App.F.pbStep10, EventArgs.Empty)
        App.UI(Sub() App.F.state.curState.setC(cC, True))
        Dim frA As Bitmap = App.UI(Function() App.F.bmpFr)
        App.ClearLog()
        App.Press(App.F.pbBandC)
        Assert.True(App.Received("AN1;"))
        Dim c As List(Of String) = App.Commands()
        ' The band command comes first, the attenuator second and the capacitor after them,
        ' three-digit padded: C 45 would be "CP045;".
        Assert.Equal("BN3;", c(0))
        Assert.StartsWith("RA", c(1))
        Assert.True(c.IndexOf("CP" & App.CVal().ToString("000") & ";") > 1)
        Assert.Equal(3, App.Band())
        ' A LED sits 7 pixels right of its button.
        Assert.Equal(App.F.pbBandC.Left + 7, App.UI(Function() App.F.pbLedBand.Left))
        ' At the same capacitor, the read-out is redrawn with band C's frequency.
        Assert.Equal(cC, App.CVal())
        Assert.True(App.UI(Function()
                               Dim frC As Bitmap = App.F.bmpFr
                               ' Walks every pixel by one index: x = p Mod width, y = p \ width,
                               ' so with width 150 p = 151 is (1, 1); any difference counts.
                               Return Enumerable.Range(0, frC.Width * frC.Height).Any(Function(p) frC.GetPixel(p Mod frC.Width, p \ frC.Width) <> frA.GetPixel(p Mod frC.Width, p \ frC.Width))
                           End Function))
    End Sub

    <Fact>
    Public Sub Attenuator_button_sends_RA_and_moves_its_LED()
        ToBand(App.F.pbBandB)
        App.ClearLog()
        App.Press(App.F.pbAtt12)
        Assert.True(App.Received("RA12;"))
        ' The 12 button sends RA12; while curState.Att holds 2.
        Assert.Equal(2, App.UI(Function() App.F.state.curState.Att))
        Assert.Equal(App.F.pbAtt12.Left + 7, App.UI(Function() App.F.pbLedAtt.Left))
        App.Press(App.F.pbAtt0)
        Assert.True(App.Received("RA00;"))
    End Sub

    <Fact>
    Public Sub Antenna_button_sends_AN_and_each_band_brings_back_its_last_antenna()
        ToBand(App.F.pbBandD)
        App.Press(App.F.pbAnt2)
        Assert.True(App.Received("AN2;"))
        ToBand(App.F.pbBandE)
        App.Press(App.F.pbAnt1)
        App.ClearLog()
        ToBand(App.F.pbBandD)
        ' Returning to band D resends the antenna it had last, not band E's.
        Assert.True(App.Received("AN2;"))
        Assert.Equal(1, App.UI(Function() App.F.state.curState.Ant))
        ' Puts band D back on antenna 1 for the tests that follow.
        App.Press(App.F.pbAnt1)
    End Sub

    <Fact>
    Public Sub Preamp_button_toggles_PA_and_its_LED()
        ToBand(App.F.pbBandE)
        Dim was As Integer = App.UI(Function() App.F.state.curState.Ampl)
        App.ClearLog()
        App.Press(App.F.pbPreAmpl)
        ' With was = 0 the press sends PA1; and shows the LED; the second press sends PA0; and
        ' hides it.
        Assert.True(App.Received("PA" & (1 - was) & ";"))
        Assert.Equal(1 - was = 1, App.UI(Function() App.F.pbLedAmp.Visible))
        App.Press(App.F.pbPreAmpl)
        Assert.True(App.Received("PA" & was & ";"))
        Assert.Equal(was = 1, App.UI(Function() App.F.pbLedAmp.Visible))
    End Sub

    <Fact>
    Public Sub Keys_and_wheel_tune_by_the_step_and_the_dial_follows()
        ToBand(App.F.pbBandC)
        App.Call_(App.F, "pbStep_Click", App.F.pbStep5, EventArgs.Empty)
        App.UI(Sub() App.F.state.curState.setC(300, True))
        Dim fr As String = App.UI(Function() App.F.getFr(300, 3))
        App.ClearLog()
        ' With step 5 and C = 300, Right lowers C to 295.
        App.Key(Keys.Right)
        Assert.Equal(295, App.CVal())
        Assert.True(App.Received("CP295;"))
        ' The wheel step and then Left together take C from 295 to 305.
        App.Call_(App.F, "Form1_MouseWheel", App.F, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120))
        App.Key(Keys.Left)
        Assert.True(App.Received("CP305;"))
        ' The dial's read-outs come from getFr and the capacitor.
        Assert.NotEqual(fr, App.UI(Function() App.F.getFr(305, 3)))
        Assert.Equal(150, App.UI(Function() App.F.bmpFr.Width))
        Assert.NotNull(App.UI(Function() App.F.bmpC))
    End Sub

    <Fact>
    Public Sub A_click_on_the_dial_sets_C_from_the_mouse_position()
        ToBand(App.F.pbBandB)
        App.Call_(App.F, "pbStep_Click", App.F.pbStep2, EventArgs.Empty)
        ' Computed before the click, for x = 400 at step 2.
        Dim expected As Integer = CInt(App.UI(Function() App.F.CValFromMousePos(400)))
        App.ClearLog()
        ' OnMouseClick is protected, so it is reached through Call_ on the panel itself.
        App.Call_(App.F.Panel1, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 400, 50, 0))
        Assert.Equal(expected, App.CVal())
        Assert.True(App.Received("CP" & expected.ToString("000") & ";"))
    End Sub

    <Fact>
    Public Sub Step_boxes_and_Up_key_set_the_step_with_CS()
        ToBand(App.F.pbBandA)
        App.ClearLog()
        App.Call_(App.F, "pbStep_Click", App.F.pbStep5, EventArgs.Empty)
        Assert.True(App.Received("CS05;"))
        Assert.Equal(5, App.UI(Function() App.F.state.curState.Paso))
        ' The chosen step box is drawn differently from an unchosen one at pixel (2, 2).
        Dim lit As Color = App.UI(Function() DirectCast(App.F.pbStep5.Image, Bitmap).GetPixel(2, 2))
        Dim unlit As Color = App.UI(Function() DirectCast(App.F.pbStep1.Image, Bitmap).GetPixel(2, 2))
        Assert.NotEqual(unlit, lit)
        ' Up raises the step from 5 to 10.
        App.Key(Keys.Up)
        Assert.True(App.Received("CS10;"))
        Assert.Equal(10, App.UI(Function() App.F.state.curState.Paso))
    End Sub

    <Fact>
    Public Sub Transmit_puts_the_panel_on_By_Pass_and_back()
        ToBand(App.F.pbBandD)
        App.UI(Sub() App.F.tmr1Start())
        File.WriteAllText(Path.Combine(App.DeviceDir, "ptt"), "")
        Try
            Assert.True(App.WaitFor(Function() Form1.bPTT, 5000))
            ' The panel follows the device into By-Pass and locks; nothing is sent for it.
            Assert.Equal(0, App.Band())
            Assert.False(App.UI(Function() App.F.pbBandA.Enabled))
        Finally
            File.Delete(Path.Combine(App.DeviceDir, "ptt"))
        End Try
        Assert.True(App.WaitFor(Function() Not Form1.bPTT, 5000))
        ' Once transmit ends, the panel returns to band D (index 4) and unlocks.
        Assert.Equal(4, App.Band())
        Assert.True(App.UI(Function() App.F.pbBandA.Enabled))
    End Sub
End Class
