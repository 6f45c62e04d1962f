Imports System.IO
Imports System.Threading
''' <summary>
''' Display (and clear) logfile
''' </summary>
<System.Runtime.Remoting.Contexts.Synchronization()> _
Public Class dlg_Log
    ''' <summary>
    ''' Full path of Log.txt beside the executable, set once by the shared constructor.
    ''' </summary>
    Shared path As String = ""
    ''' <summary>
    ''' Starts signalled so the first logfile call passes; serialises log writers within this
    ''' process.
    ''' </summary>
    Shared autolog As New AutoResetEvent(True)

    ''' <summary>
    ''' Set full path of logfile.
    ''' </summary>
    Shared Sub New()
        ' Drops the last path segment, the executable name: C:\Tools\app.exe gives
        ' C:\Tools\Log.txt.
        Dim s() = Split((System.Windows.Forms.Application.ExecutablePath), "\")
        ReDim Preserve s(s.Length - 2)
        Dim sPath As String = Join(s, "\") & "\"
        path = sPath & "Log.txt"
    End Sub

    ''' <summary>
    ''' Write logfile and exit.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Try
            ' FileMode.Create replaces the whole file with the box contents, so text removed or
            ' cleared in the box is gone from the file.
            Using s As New FileStream(path, FileMode.Create, FileAccess.Write, FileShare.Read), sr As New StreamWriter(s)
                sr.Write(Me.TextBox1.Text)
            End Using
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.ToString())
        End Try

        ' Reached even when saving failed, after the error box is shown.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel logview
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Write all errors into logfile.
    ''' </summary>
    ''' <param name="ex">error string</param>
    ''' <param name="msg">function generating error</param>
    Public Shared Sub logfile(ByVal ex As Exception, Optional ByVal msg As String = "")
        Try

            ' Released in Finally, so a failed write does not block later calls.
            autolog.WaitOne()
            Dim sAux = "-----------------------------------  "
            Dim aux = New DateTime(Now.Ticks)
            ' Milliseconds are padded to three digits, e.g. 5 ms is written as (005ms).
            sAux &= aux.ToShortDateString() & " " & aux.ToLongTimeString() & String.Format("({0:000}ms)", aux.Millisecond) & vbCrLf
            If Not ex Is Nothing Then
                sAux &= (ex.ToString() & vbTab)
            End If

            sAux &= msg & vbCrLf
            Dim s As FileStream = Nothing

            ' A new file starts with its creation time and no line break, so the first entry's
            ' dashes follow on that line.
            If Not File.Exists(path) Then
                s = New FileStream(path, FileMode.OpenOrCreate, FileAccess.Write, FileShare.ReadWrite)
                Using sr As New StreamWriter(s)
                    sr.Write(Now.ToString())
                End Using
            End If
            s = New FileStream(path, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
            Using ssr As New StreamWriter(s)
                ssr.Write(sAux)
            End Using
        Catch q As Exception
            System.Windows.Forms.MessageBox.Show("Error while trying to write into logfile." & vbCrLf & q.ToString())
            If ex IsNot Nothing Then System.Windows.Forms.MessageBox.Show(ex.ToString(), "Cause:", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            autolog.Set()
        End Try

    End Sub

    ''' <summary>
    ''' Display logfile in Textbox
    ''' </summary>
    Public Sub dsp()
        Try
            ' OpenOrCreate makes an empty file if none exists; ReadWrite sharing lets logfile
            ' append meanwhile. Read errors leave the box as it was, and OK off so that the file is
            ' not overwritten with it.
            Using s As New FileStream(path, FileMode.OpenOrCreate, FileAccess.Read, FileShare.ReadWrite), sr As New StreamReader(s)
                Me.TextBox1.Text = sr.ReadToEnd
            End Using
        Catch ex As Exception
            OK_Button.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Display logfile on start
    ''' </summary>
    Private Sub dlg_Log_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dsp()
    End Sub

    ''' <summary>
    ''' Clear logfile
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Only the box is emptied; the file changes when OK is pressed.
        TextBox1.Text = ""
    End Sub
End Class
