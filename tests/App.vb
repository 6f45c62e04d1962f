Imports System.Reflection

''' <summary>
''' The program as it runs: its front panel (the default instance My.Forms.Form1) on a UI thread
''' of its own, and the device stand-in of stubs/device.sh. Tests act on the UI thread through UI().
''' </summary>
Public Class App
    Implements IDisposable

    Public Shared ReadOnly Root As String = Environment.GetEnvironmentVariable("FENMELIN_ROOT")
    Public Shared ReadOnly DeviceDir As String = Environment.GetEnvironmentVariable("DEVICE_DIR")
    Public Shared ReadOnly Port As String = Environment.GetEnvironmentVariable("PORT")
    Private Shared pump As Control
    Private Shared device As Process
    Private Shared uiThread As Thread

    Public Sub New()
        StartDevice()
        Dim ready As New ManualResetEvent(False)
        uiThread = New Thread(Sub()
                                pump = New Control()
                                Dim h As IntPtr = pump.Handle
                                ready.Set()
                                Application.Run()
                            End Sub)
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        ready.WaitOne()
        OpenForm()
    End Sub

    Public Shared Sub UI(a As Action)
        pump.Invoke(a)
    End Sub

    Public Shared Function UI(Of T)(f As Func(Of T)) As T
        Return DirectCast(pump.Invoke(f), T)
    End Function

    ''' <summary>
    ''' The default instance, as CAT, estado and Tablas reach it through Form1.
    ''' </summary>
    Public Shared ReadOnly Property F As Form1
        Get
            Return UI(Function() FenmeLin.My.MyProject.Forms.Form1)
        End Get
    End Property

    Public Shared Function Band() As Integer
        Return UI(Function() F.state.cur_iBand)
    End Function

    Public Shared Function CVal() As Integer
        Return UI(Function() F.state.curState.CVal)
    End Function

    ''' <summary>
    ''' Shows the front panel (Form1_Load) and waits out the device status window.
    ''' </summary>
    Public Shared Sub OpenForm()
        UI(Sub() FenmeLin.My.MyProject.Forms.Form1.Show())
        Thread.Sleep(3000)
        UI(Sub() Application.DoEvents())
    End Sub

    Public Shared Sub CloseForm()
        UI(Sub() FenmeLin.My.MyProject.Forms.Form1.Close())
    End Sub

    Public Shared Sub StartDevice()
        If File.Exists(Path.Combine(DeviceDir, "ptt")) Then File.Delete(Path.Combine(DeviceDir, "ptt"))
        device = Process.Start(New ProcessStartInfo("bash", Path.Combine(Root, "stubs", "device.sh")) With {.UseShellExecute = False})
        Assert.True(WaitFor(Function() File.Exists(Port) AndAlso SerialPortListed(), 10000), "device stand-in did not start")
        Thread.Sleep(500)
    End Sub

    Private Shared Function SerialPortListed() As Boolean
        Return System.IO.Ports.SerialPort.GetPortNames().Contains(Port)
    End Function

    Public Shared Sub StopDevice()
        device.Kill()
        device.WaitForExit()
        WaitFor(Function() Not File.Exists(Port), 5000)
    End Sub

    ''' <summary>
    ''' What the stand-in received since the last ClearLog, its PTT polls left out.
    ''' </summary>
    Public Shared Function Commands() As List(Of String)
        Dim p As String = Path.Combine(DeviceDir, "commands.log")
        If Not File.Exists(p) Then Return New List(Of String)
        Return File.ReadAllLines(p).Where(Function(l) l <> "PTT;").ToList()
    End Function

    Public Shared Sub ClearLog()
        File.WriteAllText(Path.Combine(DeviceDir, "commands.log"), "")
    End Sub

    Public Shared Function WaitFor(cond As Func(Of Boolean), ms As Integer) As Boolean
        Dim t0 As Date = Now
        Do Until cond()
            If (Now - t0).TotalMilliseconds > ms Then Return False
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Waits until the stand-in has received the command.
    ''' </summary>
    Public Shared Function Received(cmd As String, Optional ms As Integer = 3000) As Boolean
        Return WaitFor(Function() Commands().Contains(cmd), ms)
    End Function

    Public Shared Function Memory() As Byte()
        Return File.ReadAllBytes(Path.Combine(DeviceDir, "memory.bin"))
    End Function

    ''' <summary>
    ''' Starts a on the UI thread and answers the modal windows it opens, the message boxes with the
    ''' given results in turn (OK past them), until it returns; gives back what each window said (a
    ''' message box's text, another window's type name).
    ''' </summary>
    Public Shared Function Answering(a As Action, ParamArray results As DialogResult()) As List(Of String)
        Const ms As Integer = 400000
        Dim texts As New List(Of String)
        Dim done As IAsyncResult = pump.BeginInvoke(a)
        Dim t0 As Date = Now
        Do Until done.IsCompleted
            If (Now - t0).TotalMilliseconds > ms Then Throw New TimeoutException("the dialog did not end")
            Thread.Sleep(100)
            pump.BeginInvoke(Sub()
                                 For Each w As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     If Not w.Modal Then Continue For
                                     Dim fi As FieldInfo = w.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                     texts.Add(If(fi Is Nothing, w.GetType().Name, CStr(fi.GetValue(w))))
                                     w.DialogResult = If(fi Is Nothing OrElse results.Length = 0, DialogResult.OK, results(Math.Min(texts.Count - 1, results.Length - 1)))
                                 Next
                             End Sub)
        Loop
        pump.EndInvoke(done)
        Return texts
    End Function

    ''' <summary>
    ''' Answering a with a bad memory cell in the stand-in; then the stand-in starts again, as after
    ''' its power is turned off, and so does the front panel, which an error closes.
    ''' </summary>
    Public Shared Function WithFaultyDevice(a As Action, ParamArray results As DialogResult()) As List(Of String)
        File.WriteAllText(Path.Combine(DeviceDir, "faulty"), "")
        Try
            Return Answering(a, results)
        Finally
            File.Delete(Path.Combine(DeviceDir, "faulty"))
            StopDevice()
            StartDevice()
            If UI(Function() Application.OpenForms.OfType(Of Form1)().Any()) Then Answering(Sub() CloseForm())
            Form1.bError = False
            OpenForm()
        End Try
    End Function

    ''' <summary>
    ''' Calls a member that the program keeps private (an event handler, a table).
    ''' </summary>
    Public Shared Function Call_(o As Object, name As String, ParamArray args As Object()) As Object
        Dim m As MethodInfo = o.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Return UI(Function() m.Invoke(o, args))
    End Function

    Public Shared Function Field(o As Object, name As String) As Object
        Return o.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(o)
    End Function

    Public Shared ReadOnly Property LogText As String
        Get
            Return File.ReadAllText(CStr(GetType(dlg_Log).GetField("path", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)))
        End Get
    End Property

    ''' <summary>
    ''' Memory box i of the current band.
    ''' </summary>
    Public Shared Function Box(i As Integer) As AlphaBlendTextboxVB
        Return DirectCast(Field(F, "vtbTxtMem"), AlphaBlendTextboxVB())(i)
    End Function

    ''' <summary>
    ''' Focuses memory box i and types the text into it.
    ''' </summary>
    Public Shared Sub Type(i As Integer, text As String)
        UI(Sub()
               Box(i).Focus()
               Box(i).Text = text
           End Sub)
    End Sub

    ''' <summary>
    ''' A click on a panel button as the mouse gives it: down, then up.
    ''' </summary>
    Public Shared Sub Press(pb As PictureBox)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        Thread.Sleep(250)
        UI(Sub()
               F.buttons_MouseDown(pb, e)
               F.buttons_MouseUp(pb, e)
           End Sub)
    End Sub

    Public Shared Sub Key(k As Keys)
        Call_(F, "Form1_KeyDown", F, New KeyEventArgs(k))
    End Sub

    ''' <summary>
    ''' Ends the UI thread before the runner exits: a thread aborted inside a paint never ends.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        UI(Sub() Application.ExitThread())
        uiThread.Join(10000)
        Try
            device.Kill()
        Catch
        End Try
    End Sub
End Class

<CollectionDefinition("app")>
Public Class AppCollection
    Implements ICollectionFixture(Of App)
End Class
