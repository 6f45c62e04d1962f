''' <summary>
''' Job 8 and job 19's close: memories act on the focused box, and outlive a restart.
''' </summary>
<Collection("app")>
Public Class MemoryTests

    <Fact>
    Public Sub Store_Recall_and_Clear_act_on_the_focused_box()
        App.Press(App.F.pbBandB)
        ' setC with True also sends the capacitor; memory 1 must keep this C together with its
        ' text.
        App.UI(Sub() App.F.state.curState.setC(200, True))
        App.Type(1, "forty")
        App.Call_(App.F, "pbStore_Click", App.F.pbStore, EventArgs.Empty)
        Assert.Equal("forty", App.UI(Function() App.F.state.memory(1).txt))
        Assert.Equal(200, App.UI(Function() App.F.state.memory(1).CVal))
        ' Only the focused box is stored; box 2 has no memory.
        Assert.Null(App.UI(Function() App.F.state.memory(2)))
        App.UI(Sub() App.F.state.curState.setC(100, True))
        App.ClearLog()
        App.UI(Sub() App.Box(1).Focus())
        ' Box 1 holds C = 200 while the current C is 100, so Recall must both set C and send
        ' CP200;.
        App.Call_(App.F, "pbRecall_Click", App.F.pbRecall, EventArgs.Empty)
        Assert.Equal(200, App.UI(Function() App.F.state.curState.CVal))
        Assert.True(App.Received("CP200;"))
        App.UI(Sub() App.Box(1).Focus())
        App.Call_(App.F, "pbClear_Click", App.F.pbClear, EventArgs.Empty)
        Assert.Equal("", App.UI(Function() App.Box(1).Text))
        Assert.True(String.IsNullOrEmpty(App.UI(Function() App.F.state.memory(1).txt)))
    End Sub

    <Fact>
    Public Sub Close_goes_to_band_0_saves_the_memories_and_a_restart_reads_them()
        App.Press(App.F.pbBandE)
        App.Type(0, "kept")
        App.Call_(App.F, "pbStore_Click", App.F.pbStore, EventArgs.Empty)
        App.ClearLog()
        ' Closing moves the device to band 0 and writes EXIT to the log file.
        App.Call_(App.F, "btnClose_Click", App.F.btnClose, EventArgs.Empty)
        Assert.True(App.Received("BN0;"))
        Assert.Contains("EXIT", App.LogText)
        App.OpenForm()
        ' After reopening, the current band has no memory in box 0; band E's saved memory comes
        ' back only once band E is chosen.
        Assert.Null(App.UI(Function() App.F.state.memory(0)))
        App.Press(App.F.pbBandE)
        Assert.Equal("kept", App.UI(Function() App.F.state.memory(0).txt))
        Assert.Equal("kept", App.UI(Function() App.Box(0).Text))
    End Sub
End Class
