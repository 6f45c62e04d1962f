Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' The remote server: listens on TCP, takes each client's commands (text ending in ";") and
''' carries them out on this program's device through its CAT, on the UI thread.
''' </summary>
Public Class C_Servidor_TCP_UDP
    Public Event TCPiniciado()
    Public Event TCPdetenido()
    Public Event dataIn(ByRef data As String)
    Public Event srvMsg(ByRef text As String)
    Public Event err(ByVal ex As Exception, ByVal text As String)

    Public frm As Form1
    Private listener As TcpListener
    Private clients As New List(Of TcpClient)
    Private bStop As Boolean = False

    Public Sub New(bTCP As Boolean, port As Integer)
        listener = New TcpListener(IPAddress.Any, port)
        listener.Start()
        Dim th As New Thread(AddressOf acceptLoop) With {.IsBackground = True}
        th.Start()
    End Sub

    Public Sub stopTCP()
        bStop = True
        listener.Stop()
        SyncLock clients
            For Each c As TcpClient In clients
                c.Close()
            Next
            clients.Clear()
        End SyncLock
        RaiseEvent TCPdetenido()
    End Sub

    Private Sub acceptLoop()
        ' The owner hooks the events and sets frm once New returns.
        For i As Integer = 1 To 100
            If frm IsNot Nothing Then Exit For
            Thread.Sleep(10)
        Next
        RaiseEvent TCPiniciado()
        Try
            Do
                Dim c As TcpClient = listener.AcceptTcpClient()
                SyncLock clients
                    clients.Add(c)
                End SyncLock
                Dim th As New Thread(AddressOf clientLoop) With {.IsBackground = True}
                th.Start(c)
            Loop
        Catch ex As Exception
            If Not bStop Then RaiseEvent err(ex, "accept")
        End Try
    End Sub

    Private Sub clientLoop(o As Object)
        Dim c As TcpClient = DirectCast(o, TcpClient)
        Dim who As String = c.Client.RemoteEndPoint.ToString()
        RaiseEvent srvMsg("client " & who & " connected")
        Dim pending As String = ""
        Try
            Dim s As NetworkStream = c.GetStream()
            Dim buf(1023) As Byte
            Do
                Dim n As Integer = s.Read(buf, 0, buf.Length)
                If n = 0 Then Exit Do
                ' A read may hold several commands, or part of one.
                pending &= Encoding.ASCII.GetString(buf, 0, n)
                Dim k As Integer = pending.IndexOf(";"c)
                Do While k >= 0
                    Dim cmd As String = pending.Substring(0, k + 1)
                    pending = pending.Substring(k + 1)
                    RaiseEvent dataIn(cmd)
                    If frm IsNot Nothing Then frm.Invoke(New Action(Of String)(AddressOf carryOut), cmd)
                    k = pending.IndexOf(";"c)
                Loop
            Loop
        Catch ex As Exception
        End Try
        If Not bStop Then RaiseEvent srvMsg("client " & who & " gone")
        SyncLock clients
            clients.Remove(c)
        End SyncLock
        c.Close()
    End Sub

    ''' <summary>
    ''' The client sends the commands as CAT writes them (RA06, AN1); each goes to the same CAT
    ''' method here.
    ''' </summary>
    Private Sub carryOut(cmd As String)
        Dim c As String = UCase(cmd).TrimEnd(";"c)
        Dim n As Integer
        If frm.state Is Nothing OrElse c.Length < 3 OrElse Not Integer.TryParse(c.Substring(2), n) Then Return
        Dim cat As CAT = frm.state.cat1
        Select Case c.Substring(0, 2)
            Case "BN" : cat.BN(n)
            Case "CP" : cat.CP(n)
            Case "RA" : cat.RA(n \ 6)
            Case "PA" : cat.PA(n)
            Case "AN" : cat.AN(n - 1)
            Case "CS" : cat.CS(n)
            Case "FA" : cat.FA(n)
        End Select
    End Sub
End Class
