' Runs a TCP server on a port the user types in and shows its activity as timestamped lines in
' tbMsg. The Start/Stop button builds a C_Servidor_TCP_UDP and passes it the main form, then the
' server's events drive the handlers below. Each handler calls itself again through Me.Invoke when
' InvokeRequired, then appends a line and drops the oldest line once the box grows too long.
' Closing the form stops the server and clears Form1.bSrv.
Imports System.Net

Public Class RemoteServer
    ''' <summary>
    ''' Stays Nothing until a valid port is accepted, so the stop paths check it first.
    ''' </summary>
    Private WithEvents srv As C_Servidor_TCP_UDP = Nothing
    Public Event TCPiniciado()
    Public Event TCPdetenido()
    Public Event UDPiniciado()
    Public Event UDPdetenido()
    Public Event err(ByVal ex As Exception, ByVal sErr As String)
    Public Event dataIn(ByRef sData As String)

    ''' <summary>
    ''' These delegates match the handler signatures so each handler can pass itself to Me.Invoke.
    ''' </summary>
    Public Delegate Sub sDataDel(ByRef sData As String)
    Public Delegate Sub sMsgDel(ByRef sData As String)
    Public Delegate Sub tcpStopDel()
    Public Delegate Sub tcpinitDel()

    ''' <summary>
    ''' Must be set before Start: it is handed to the server, and the data handlers call its Timer1.
    ''' </summary>
    Public frm As Form1

    Private Sub RemoteServer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If srv IsNot Nothing Then
            ' Any error from stopTCP is swallowed so the form still closes and the flag below is
            ' still cleared.
            Try : srv.stopTCP() : Catch ex As Exception : End Try
        End If
        Form1.bSrv = False
    End Sub

    Private Sub RemoteServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The title shows the host's first resolved address; if the lookup throws, the title
            ' ends with no address.
            Dim sIP As String = Dns.Resolve(Dns.GetHostName).AddressList(0).ToString
            Me.Text = "RENREVEL Preselector-CAT Network Server - " & sIP
        Catch ex As Exception
            Me.Text = "RENREVEL Preselector-CAT Network Server - "
        End Try
    End Sub

    Private Sub btnStartStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartStop.Click
        Try
            ' The button caption is the only run state; it flips to Stop before parsing and is put
            ' back if the port is rejected.
            If btnStartStop.Text = "Start" Then
                btnStartStop.Text = "Stop"
                Dim portNum As Int32
                ' Both bounds are exclusive: 7000 and 65500 are refused, while 7001 and 65499 are
                ' accepted.
                If Int32.TryParse(tbPortNum.Text, portNum) AndAlso portNum > 7000 _
                        AndAlso portNum < 65500 Then
                    srv = New C_Servidor_TCP_UDP(True, portNum)
                    srv.frm = frm
                Else
                    MsgBox("Can't parse port number")
                    btnStartStop.Text = "Start"
                End If
            Else
                btnStartStop.Text = "Start"
                If srv IsNot Nothing Then srv.stopTCP()
            End If
        Catch ex As Exception
            ' Any exception is logged and closes the form, which runs FormClosing and stops the
            ' server.
            dlg_Log.logfile(ex, "")
            Me.Close()
        End Try
    End Sub

    Private Sub srv_TCPiniciado() Handles srv.TCPiniciado
        If tbMsg.InvokeRequired Then
            Dim d As New tcpinitDel(AddressOf srv_TCPiniciado)
            Me.Invoke(d)
        Else
            tbMsg.Text &= "SRV>" & Now.ToLongTimeString & " START" & vbCrLf
            ' Text always ends in vbCrLf, so Split yields one empty element more than there are
            ' lines. Appending a 20th line gives 21 elements, so the first line is blanked and
            ' Mid(...,3) drops the leading vbCrLf, which leaves 19 lines.
            Dim aStr() As String = Split(tbMsg.Text, vbCrLf)
            If aStr.Length > 20 Then
                aStr(0) = ""
                tbMsg.Text = Mid(Join(aStr, vbCrLf), 3)
            End If
            tbMsg.SelectionStart = tbMsg.Text.Length
            tbMsg.ScrollToCaret()
            tbMsg.Refresh()
        End If
    End Sub

    Private Sub srv_TCPdetenido() Handles srv.TCPdetenido
        If tbMsg.InvokeRequired Then
            Dim d As New tcpStopDel(AddressOf srv_TCPdetenido)
            Me.Invoke(d)
        Else
            tbMsg.Text &= "SRV>" & Now.ToLongTimeString & " STOP" & vbCrLf
            Dim aStr() As String = Split(tbMsg.Text, vbCrLf)
            If aStr.Length > 20 Then
                aStr(0) = ""
                tbMsg.Text = Mid(Join(aStr, vbCrLf), 3)
            End If
            tbMsg.SelectionStart = tbMsg.Text.Length
            tbMsg.ScrollToCaret()
            tbMsg.Refresh()
        End If
    End Sub

    Private Sub CLIdataIn(ByRef sData As String) Handles srv.dataIn
        If tbMsg.InvokeRequired Then
            Dim d As New sDataDel(AddressOf CLIdataIn)
            Me.Invoke(d, New Object() {sData})
        Else
            ' Every client message stops the main form's Timer1 before it is logged with the CLI>
            ' prefix.
            frm.Timer1.Stop()
            tbMsg.Text &= "CLI>" & Now.ToLongTimeString & " " & sData & vbCrLf
            Dim aStr() As String = Split(tbMsg.Text, vbCrLf)
            If aStr.Length > 20 Then
                aStr(0) = ""
                tbMsg.Text = Mid(Join(aStr, vbCrLf), 3)
            End If
            tbMsg.SelectionStart = tbMsg.Text.Length
            tbMsg.ScrollToCaret()
            tbMsg.Refresh()
        End If
    End Sub

    Private Sub srvMSG(ByRef sData As String) Handles srv.srvMsg
        If tbMsg.InvokeRequired Then
            Dim d As New sMsgDel(AddressOf srvMSG)
            Me.Invoke(d, New Object() {sData})
        Else
            frm.Timer1.Stop()
            tbMsg.Text &= "SRV>" & Now.ToLongTimeString & " " & sData & vbCrLf
            Dim aStr() As String = Split(tbMsg.Text, vbCrLf)
            If aStr.Length > 20 Then
                aStr(0) = ""
                tbMsg.Text = Mid(Join(aStr, vbCrLf), 3)
            End If
            tbMsg.SelectionStart = tbMsg.Text.Length
            tbMsg.ScrollToCaret()
            tbMsg.Refresh()
        End If
    End Sub

    Private Sub srv_err(ByVal ex As Exception, ByVal sErr As String) Handles srv.err
        ' Raised on the server's socket thread, as its other events are.
        If tbMsg.InvokeRequired Then Me.Invoke(New Action(Of Exception, String)(AddressOf srv_err), ex, sErr) : Return
        ' Passes the error on to this form's own subscribers. The appended text is not trimmed or
        ' scrolled here; the next logged line trims it.
        RaiseEvent err(ex, sErr)

        tbMsg.Text &= ex.ToString & vbCrLf
    End Sub
End Class
