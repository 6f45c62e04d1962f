''' <summary>
''' Job 20: the keys that move the highlight and press what it shows.
''' </summary>
<Collection("app")>
Public Class KeyboardTests

    ''' <summary>
    ''' Whether the button is drawn with the highlight's border.
    ''' </summary>
    Private Shared Function Lit(pb As PictureBox) As Boolean
        Return App.UI(Function() DirectCast(pb.Image, Bitmap).GetPixel(1, 1).ToArgb()) = Color.Yellow.ToArgb()
    End Function

    <Fact>
    Public Sub Tab_moves_the_highlight_and_Enter_presses_that_button()
        App.Press(App.F.pbBandA)
        Form1.curTab = 0
        App.Key(Keys.Tab)
        App.Key(Keys.Tab)
        App.Key(Keys.Tab)
        Assert.Equal(3, Form1.curTab)
        ' Band B's button (tab position 3) is drawn with the highlight's border; band C's is not.
        Assert.True(Lit(App.F.pbBandB))
        Assert.False(Lit(App.F.pbBandC))
        App.ClearLog()
        Thread.Sleep(250)
        App.Key(Keys.Enter)
        Assert.True(App.Received("BN2;"))
        Assert.Equal(2, App.UI(Function() App.F.state.cur_iBand))
        Form1.curTab = 0
        App.UI(Sub() App.F.dspAll())
    End Sub

    <Fact>
    Public Sub Down_cycles_Clear_Store_Recall_Escape_stops_a_walk_and_Alt_Space_toggles_the_border()
        App.Press(App.F.pbBandC)
        Form1.curTab2 = 0
        Dim text As String = "kb" & Now.Ticks
        Dim seen As New List(Of Integer)
        For i As Integer = 1 To 4
            App.Call_(App.F, "tbMem1_KeyDown", App.Box(3), New KeyEventArgs(Keys.Down))
            seen.Add(Form1.curTab2)
            If i = 2 Then
                ' Store (21) is drawn with the highlight, Clear and Recall are not; Enter presses Store.
                Assert.Equal({False, True, False}, {Lit(App.F.pbClear), Lit(App.F.pbStore), Lit(App.F.pbRecall)})
                App.Type(3, text)
                App.Call_(App.F, "tbMem1_KeyDown", App.Box(3), New KeyEventArgs(Keys.Enter))
                Assert.Equal(text, App.UI(Function() App.F.state.memory(3).txt))
            End If
        Next
        Assert.Equal({20, 21, 22, 0}, seen.ToArray())
        Assert.False(Lit(App.F.pbStore))
        App.Key(Keys.Escape)
        Assert.True(Form1.bStopPaso_x_1)
        Assert.True(estadoBanda.setCobj1.bCancel)
        Form1.bStopPaso_x_1 = False
        App.Key(Keys.Space Or Keys.Alt)
        Assert.Equal(FormBorderStyle.FixedDialog, App.UI(Function() App.F.FormBorderStyle))
        App.Key(Keys.Space Or Keys.Alt)
        Assert.Equal(FormBorderStyle.None, App.UI(Function() App.F.FormBorderStyle))
    End Sub
End Class
