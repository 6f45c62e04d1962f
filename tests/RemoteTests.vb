Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Jobs 14 and 15: the Remote Server carries out a client's commands on this program's device;
''' the Remote Client sends the panel's commands to a server.
''' </summary>
<Collection("app")>
Public Class RemoteTests

    ''' <summary>
    ''' Asks the system for a free loopback port, then releases it so the server window can take it.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = DirectCast(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    Private Shared Function StartServer(port As Integer) As RemoteServer
        ' The menu handler opens the server window, which the form keeps in srv.
        App.Call_(App.F, "ToolStripMenuItem_Click", App.F.mnServer, EventArgs.Empty)
        Dim srv As RemoteServer = App.UI(Function() App.F.srv)
        App.UI(Sub()
                   srv.tbPortNum.Text = port.ToString()
                   srv.btnStartStop.PerformClick()
               End Sub)
        Return srv
    End Function

    ''' <summary>
    ''' Fills the client window's address and port and connects on the UI thread.
    ''' </summary>
    Private Shared Function Connect(cli As RemoteClient, port As Integer) As RemoteClient
        App.UI(Sub()
                   cli.Show()
                   cli.tbAddress.Text = "127.0.0.1"
                   cli.tbPortNum.Text = port.ToString()
                   cli.btnConnect.PerformClick()
               End Sub)
        Return cli
    End Function

    Private Shared Sub Send(s As NetworkStream, text As String)
        Dim b As Byte() = Encoding.ASCII.GetBytes(text)
        s.Write(b, 0, b.Length)
        ' The pause lets the server read each write on its own before the next arrives.
        Thread.Sleep(200)
    End Sub

    <Fact>
    Public Sub Server_carries_out_a_clients_band_and_capacitor_on_its_device()
        Dim port As Integer = FreePort()
        Dim srv As RemoteServer = StartServer(port)
        Dim cli As RemoteClient = Connect(App.UI(Function() New RemoteClient()), port)
        App.ClearLog()
        App.UI(Sub()
                   ' Both commands go through the client to the server, which sends them to this
                   ' program's device.
                   cli.sendCmd("BN3;")
                   cli.sendCmd("CP250;")
               End Sub)
        Assert.True(App.Received("CP250;"))
        ' The device receives exactly these two, in order; the PTT polls are left out by Commands.
        Assert.Equal({"BN3;", "CP250;"}, App.Commands().ToArray())
        Assert.Contains("CLI>", App.UI(Function() srv.tbMsg.Text))
        Assert.Contains("BN3;", App.UI(Function() cli.tbMsg.Text))
        App.UI(Sub() cli.Close())
        App.UI(Sub() srv.btnStartStop.PerformClick())
        Assert.Contains("STOP", App.UI(Function() srv.tbMsg.Text))
        App.UI(Sub() srv.Close())
        ' Closing the server window clears the form's server flag.
        Assert.False(Form1.bSrv)
        App.UI(Sub() App.F.tmr1Start())
    End Sub

    <Fact>
    Public Sub Server_splits_commands_across_reads_and_outlives_a_client_gone_mid_session()
        Dim port As Integer = FreePort()
        Dim srv As RemoteServer = StartServer(port)
        App.ClearLog()
        Using c As New TcpClient("127.0.0.1", port)
            ' "AN" is cut across two writes and must be joined to AN2;; the trailing "CP1" is
            ' never finished before the client closes.
            Send(c.GetStream(), "RA06;PA1;AN")
            Send(c.GetStream(), "2;CP1")
        End Using
        Assert.True(App.Received("AN2;"))
        ' The server notes the closed client with "gone" and keeps listening.
        Assert.True(App.WaitFor(Function() App.UI(Function() srv.tbMsg.Text).Contains("gone"), 3000))
        Using c As New TcpClient("127.0.0.1", port)
            Send(c.GetStream(), "CP123;")
        End Using
        Assert.True(App.Received("CP123;"))
        ' The unfinished "CP1" never reaches the device.
        Assert.Equal({"RA06;", "PA1;", "AN2;", "CP123;"}, App.Commands().ToArray())
        ' A failure of the listening socket is shown in the window.
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            ' Stopping the server's private listener through reflection makes its wait for clients
            ' fail.
            DirectCast(App.Field(App.Field(srv, "_srv"), "listener"), TcpListener).Stop()
            Assert.True(App.WaitFor(Function() App.UI(Function() srv.tbMsg.Text).Contains("SocketException"), 3000))
        Finally
            Control.CheckForIllegalCrossThreadCalls = False
        End Try
        App.UI(Sub() srv.Close())
        App.UI(Sub() App.F.tmr1Start())
    End Sub

    <Fact>
    Public Sub Server_port_outside_7001_to_65499_is_refused()
        App.Call_(App.F, "ToolStripMenuItem_Click", App.F.mnServer, EventArgs.Empty)
        Dim srv As RemoteServer = App.UI(Function() App.F.srv)
        ' "80" lies below the range and "abc" is not a number; both give the same message and
        ' leave the server stopped.
        For Each p As String In {"80", "abc"}
            App.UI(Sub() srv.tbPortNum.Text = p)
            Assert.Equal({"Can't parse port number"}, App.Answering(Sub() srv.btnStartStop.PerformClick()).ToArray())
            Assert.Equal("Start", App.UI(Function() srv.btnStartStop.Text))
        Next
        App.UI(Sub() srv.Close())
    End Sub

    <Fact>
    Public Sub Client_sends_the_panels_band_and_attenuator_to_the_server()
        App.Press(App.F.pbBandA)
        ' The test plays the server, on a port the system picks.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = DirectCast(listener.LocalEndpoint, IPEndPoint).Port
        App.Call_(App.F, "ToolStripMenuItem_Click", App.F.mnClient, EventArgs.Empty)
        Assert.True(Form1.bCli)
        ' Connects the client window that the menu opened.
        Dim cli As RemoteClient = Connect(App.UI(Function() App.F.cli), port)
        Dim received As New StringBuilder()
        Try
            Using server As TcpClient = listener.AcceptTcpClient()
                App.ClearLog()
                App.Press(App.F.pbBandB)
                App.Press(App.F.pbAtt6)
                server.ReceiveTimeout = 2000
                Dim buf(1023) As Byte
                ' Reads until the attenuator command arrives; each read waits at most 2 s.
                Do Until received.ToString().Contains("RA06;")
                    received.Append(Encoding.ASCII.GetString(buf, 0, server.GetStream().Read(buf, 0, buf.Length)))
                Loop
            End Using
        Finally
            App.UI(Sub() cli.Close())
            listener.Stop()
        End Try
        ' The band command reaches the server first and is not sent to the local device.
        Assert.StartsWith("BN2;", received.ToString())
        Assert.DoesNotContain("BN2;", App.Commands())
        ' Closing the client window clears the form's client flag.
        Assert.False(Form1.bCli)
        App.UI(Sub() App.F.tmr1Start())
    End Sub
End Class
