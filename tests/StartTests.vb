''' <summary>
''' Starts the application once for the "app" collection and checks what startup leaves behind: six
''' band tables loaded (a capacitor value and a frequency in Hz per row), the device attached, every
''' band button drawn and the panel built as a C_Panel. It also checks how the main form reacts to
''' the device being unplugged and found again, to window messages, to the About, Log and Minimize
''' buttons, and to a drag on the top strip. Each test reads or drives the form through App.UI on
''' the form's thread, and shared state such as TopMost and the device is put back for the next
''' test.
''' </summary>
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

''' <summary>
''' The device going and coming, the windows around the panel, and closing.
''' </summary>
<Collection("app")>
Public Class WindowTests

    <Fact>
    Public Sub Device_unplugged_says_detached_and_a_device_change_finds_it_again()
        ' The timer is started before the device is stopped, and the test then waits up to 5
        ' seconds for the form to notice the loss.
        App.UI(Sub() App.F.tmr1Start())
        App.StopDevice()
        Try
            Assert.True(App.WaitFor(Function() App.UI(Function() Not App.F.bIsConnected), 5000))
            Assert.True(App.WaitFor(Function() App.UI(Function() App.F.frm4.lbltxt) = "detached.", 5000))
        Finally
            ' Runs even if the waits fail, so later tests in the collection still find a device.
            App.StartDevice()
        End Try
        ' WM_DEVICECHANGE, as Windows tells of a device.
        App.Call_(App.F, "WndProc", Message.Create(IntPtr.Zero, &H219, IntPtr.Zero, IntPtr.Zero))
        Assert.True(App.UI(Function() App.F.bIsConnected))
        Assert.Equal("attached.", App.UI(Function() App.F.frm4.lbltxt))
        Thread.Sleep(2500)
    End Sub

    <Fact>
    Public Sub Windows_messages_set_the_frequency_and_topmost()
        App.ClearLog()
        ' Message 273 carries the frequency in kHz in lParam: 7100 becomes the 11-digit Hz value
        ' 00007100000 in the FA command, followed by reads of FA, CP and BN.
        Dim m As Message = Message.Create(IntPtr.Zero, &H400, New IntPtr(273), New IntPtr(7100))
        App.Call_(App.F, "WndProc", m)
        Assert.True(App.Received("BN;"))
        Assert.Equal({"FA00007100000;", "FA;", "CP;", "BN;"}, App.Commands().Take(4).ToArray())
        App.Call_(App.F, "WndProc", Message.Create(IntPtr.Zero, &H400, New IntPtr(275), IntPtr.Zero))
        Assert.True(App.UI(Function() App.F.TopMost))
        ' TopMost is cleared so message 275 does not leave the form above other windows in later
        ' tests.
        App.UI(Sub() App.F.TopMost = False)
    End Sub

    <Fact>
    Public Sub About_button_opens_the_About_box()
        ' Answering collects the names of the forms shown while the click runs.
        Dim shown As List(Of String) = App.Answering(Sub() App.Call_(App.F, "btnAbout_Click", App.F.btnAbout, EventArgs.Empty))
        Assert.Equal({"Form3"}, shown.ToArray())
    End Sub

    <Fact>
    Public Sub Log_window_shows_the_log_and_Clear_then_Ok_empties_it()
        dlg_Log.logfile(Nothing, "a line to see")
        App.UI(Sub()
                   Dim d As New dlg_Log()
                   d.Show()
                   Assert.Contains("a line to see", d.TextBox1.Text)
                   d.btnClear.PerformClick()
                   d.OK_Button.PerformClick()
               End Sub)
        ' Clear followed by OK leaves the log file empty, not just the text box.
        Assert.Equal("", App.LogText)
    End Sub

    <Fact>
    Public Sub Minimize_runs_and_a_drag_on_the_top_strip_moves_the_window()
        App.Call_(App.F, "btnMinimize_Click", App.F.btnMinimize, EventArgs.Empty)
        ' Set once user32's ShowWindow has returned.
        Assert.Equal(FormBorderStyle.Fixed3D, App.UI(Function() App.F.FormBorderStyle))
        App.UI(Sub() App.F.WindowState = FormWindowState.Normal)
        Dim was As Point = App.UI(Function() App.F.DesktopLocation)
        App.UI(Sub()
                   ' The press at (100, 5) and release at (110, 9) give an offset of 10 across and
                   ' 4 down.
                   App.F.Form1_MouseDown(App.F, New MouseEventArgs(MouseButtons.Left, 1, 100, 5, 0))
                   App.Call_(App.F, "Form1_MouseMove", App.F, New MouseEventArgs(MouseButtons.Left, 0, 110, 9, 0))
                   App.Call_(App.F, "Form1_MouseUp", App.F, New MouseEventArgs(MouseButtons.Left, 0, 110, 9, 0))
               End Sub)
        Assert.Equal(New Point(was.X + 10, was.Y + 4), App.UI(Function() App.F.DesktopLocation))
    End Sub
End Class
