<Collection("app")>
Public Class StartTests

    <Fact>
    Public Sub Start_loads_the_six_tables_finds_the_device_and_draws_the_panel()
        Assert.Equal(6, Form1.tblFr.Length)
        Assert.Equal(6, Form1.tblIniFin.Length)
        ' Band A's first row: capacitor 511 at 1.7 MHz, held in Hz.
        Assert.Equal(511D, Form1.tblFr(0)(0)(0))
        Assert.Equal(1700000D, Form1.tblFr(0)(0)(1))
        Assert.True(App.UI(Function() App.F.bIsConnected))
        Assert.Equal("attached.", App.UI(Function() App.F.frm4.lbltxt))
        Assert.True(App.UI(Function() App.F.vpbBands.All(Function(b) b.Image IsNot Nothing)))
        Assert.IsType(Of C_Panel)(App.UI(Function() App.F.Panel1))
    End Sub
End Class
