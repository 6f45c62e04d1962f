' Connects this window to a TCP server at the typed address and port and writes command text to
' it, logging each step in the message box. The Connect button toggles between connecting and
' disconnecting, and client being Nothing is the one sign of not being connected that the methods
' check. sendCmd writes only while connected, and any write failure disconnects. Closing the
' window disconnects and clears Form1.bCli.
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' The remote client: sends this panel's commands to a Remote Server, whose device carries them
''' out.
''' </summary>
Public Class RemoteClient
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As Label
    Friend WithEvents tbAddress As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents tbPortNum As TextBox
    Friend WithEvents tbMsg As TextBox
    Friend WithEvents btnConnect As Button
    ''' <summary>
    ''' Nothing whenever there is no connection; btnConnect's text is kept in step with it.
    ''' </summary>
    Private client As TcpClient

    Public Sub New()
        Label1 = New Label With {.Text = "Server: ", .Location = New Point(8, 20), .AutoSize = True}
        tbAddress = New TextBox With {.Location = New Point(70, 17), .Size = New Size(150, 25)}
        Label2 = New Label With {.Text = "Port #: ", .Location = New Point(228, 20), .AutoSize = True}
        tbPortNum = New TextBox With {.Location = New Point(290, 17), .Size = New Size(70, 25), .Text = "51000",
            .TextAlign = HorizontalAlignment.Center}
        tbMsg = New TextBox With {.Location = New Point(1, 47), .Size = New Size(407, 156), .Multiline = True,
            .ScrollBars = ScrollBars.Both, .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        btnConnect = New Button With {.Text = "Connect", .Location = New Point(94, 213), .Size = New Size(95, 27),
            .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left}
        ClientSize = New Size(408, 248)
        Controls.AddRange(New Control() {btnConnect, tbMsg, tbPortNum, Label2, tbAddress, Label1})
        Font = New Font("Arial", 11.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Text = "RENREVEL Preselector Network Remote Client"
    End Sub

    Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click
        If client IsNot Nothing Then
            disconnect()
            Return
        End If
        Dim portNum As Integer
        ' Non-numbers and ports outside 1 to 65535 stop here, for example "0" or "70000", before
        ' any socket is made.
        If Not Integer.TryParse(tbPortNum.Text, portNum) OrElse portNum < 1 OrElse portNum > 65535 Then
            MsgBox("Can't parse port number")
            Return
        End If
        Try
            client = New TcpClient()
            ' Connect blocks the UI thread until it succeeds or fails, and the button text changes
            ' only after success.
            client.Connect(tbAddress.Text, portNum)
            btnConnect.Text = "Disconnect"
            log("CONNECTED " & tbAddress.Text & ":" & portNum)
        Catch ex As Exception
            ' Back to Nothing, so sendCmd keeps ignoring commands and the next press tries again.
            client = Nothing
            log(ex.Message)
        End Try
    End Sub

    Private Sub disconnect()
        If client IsNot Nothing Then client.Close()
        client = Nothing
        btnConnect.Text = "Connect"
        log("DISCONNECTED")
    End Sub

    ''' <summary>
    ''' Sends one command to the server; nothing is read back.
    ''' </summary>
    Public Sub sendCmd(cmd As String)
        ' The server splits its input on ";", so each cmd must carry its own closing semicolon to
        ' be acted on.
        If client Is Nothing Then Return
        Try
            Dim b() As Byte = Encoding.ASCII.GetBytes(cmd)
            client.GetStream().Write(b, 0, b.Length)
            log(cmd)
        Catch ex As Exception
            log(ex.Message)
            ' A failed write leaves client Nothing, so later commands return at once until Connect
            ' is pressed again.
            disconnect()
        End Try
    End Sub

    Private Sub log(s As String)
        tbMsg.AppendText("CLI>" & Now.ToLongTimeString & " " & s & vbCrLf)
    End Sub

    Private Sub RemoteClient_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If client IsNot Nothing Then disconnect()
        Form1.bCli = False
    End Sub
End Class
