' Shows a small status window about a device (attached, detached, updated, tables written),
' centered over Form1. The lbltxt setter turns a status keyword into label text and color. mostrar
' then blinks that label from a worker thread and closes the form; lbl2dsp and meclose marshal
' those calls to the UI thread through Invoke.
Imports System.Threading
''' <summary>
''' Display status.
''' 
''' 
''' </summary>
''' <remarks>e.g. update completed, device disconnected/reconnected...
''' 
''' usage:
''' Use instance of current form.
''' Use mostrar() for one time display.
''' 
''' use lbltxt property for setting and getting status.
''' 
''' </remarks>
Public Class formDevStatus
    Public Delegate Sub lbl2dspdel(ByVal bDsp As Boolean)
    Public Delegate Sub meclosedel()

    Private WithEvents tmr As System.Windows.Forms.Timer
    Private cnt As Integer = 0
    Private lbl2Loc As New Point(0, 0)

    Private Sub formDevStatus_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
    End Sub

    Private Sub formDevStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "RENREVEL Preselector-CAT:"
        Label2.Text = lbltxt
        ' Centers this form over Form1, then lifts it 125 pixels above the center.
        Location = New Point(Form1.Location.X + (Form1.Width / 2) - (Me.Width / 2), Form1.Location.Y + (Form1.Height / 2) - (Me.Height / 2) - 125)
        cnt = 0
    End Sub

    Public Property lbltxt() As String
        Get
            Return Label2.Text
        End Get
        Set(ByVal value As String)
            If value = "update" Then
                Label2.Text = "Updated!"
                Label2.ForeColor = Color.Green
            ElseIf value = "tables" Then
                Label2.Text = "Tables written!"
                Label2.ForeColor = Color.Green
            ElseIf Len(value) = 0 Then
                Label2.Text = "attached."
                Label2.ForeColor = Color.Green
            Else
                Label2.Text = "detached."
                Label2.ForeColor = Color.Red
            End If

            ' X = 0 means no position has been saved yet, so the label's first location is kept
            ' and each later set works from the same Y instead of moving up 3 pixels every time.
            If lbl2Loc.X = 0 Then
                lbl2Loc = CType(Label2.Location, Point)
            End If

            Label2.Location = New Point(Me.Width / 2 - Label2.Width / 2, lbl2Loc.Y - 3)

        End Set
    End Property

    ''' <summary>
    ''' Toggle display
    ''' </summary>
    ''' <param name="bdsp">display events</param>
    ''' <remarks>Do not lock thread using in Invoke</remarks>
    Public Sub lbl2dsp(ByVal bdsp As Boolean)
        ' Called from a non-UI thread, it re-enters itself on the form's thread through Invoke.
        If Label2.InvokeRequired Then
            Dim x As New lbl2dspdel(AddressOf lbl2dsp)
            Me.Invoke(x, New Object() {(bdsp)})
        Else
            Label1.Refresh()
            Label2.Visible = bdsp
            Label2.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Close me!
    ''' </summary>
    Public Sub meclose()
        If Me.InvokeRequired Then
            Dim d As New meclosedel(AddressOf meclose)
            Me.Invoke(d)
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Display for short time
    ''' </summary>
    Public Sub mostrar()
        Try
            cnt = 0
            Do
                ' On entry with cnt = 7, after steps 0 to 6 (about 2.1 seconds), the form closes
                ' instead of blinking again.
                If Not cnt < 7 Then
                    meclose()
                    Exit Do
                End If
                ' Even counts show the label and odd counts hide it, so it shows four times and
                ' hides three times.
                If (cnt Mod 2) = 0 Then
                    lbl2dsp(True)
                Else
                    lbl2dsp(False)
                End If
                Thread.Sleep(300)
                cnt = cnt + 1
            Loop Until cnt > 7

        Catch q As Exception
        End Try
    End Sub
End Class
