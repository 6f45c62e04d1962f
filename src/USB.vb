Imports System.IO.Ports
Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' The preselector's USB serial (CDC) port: found by its VID and PID where Windows records the
''' port of a USB serial device, and opened with SerialPort.
''' </summary>
Public Class USB
    Public Event Attached()
    Public Event Detached()

    ''' <summary>
    ''' Carries the search's input and its result: sCom is the port name, or "" when the device
    ''' is not plugged in.
    ''' </summary>
    Public Class sComObj
        Public VID As String
        Public PID As String
        Public usb1 As USB
        Public sCom As String = ""
    End Class

    Private VID As String
    Private PID As String
    Private frm As Form1
    Private port As SerialPort
    ''' <summary>
    ''' How long Read waits for a byte before it gives back what it has.
    ''' </summary>
    Const readTimeoutMs As Integer = 100

    Public ErrMsg As String = ""

    Public Sub New(VID As String, PID As String, frm As Form1)
        Me.VID = VID
        Me.PID = PID
        Me.frm = frm
    End Sub

    Public ReadOnly Property IsOpen As Boolean
        Get
            Return port IsNot Nothing AndAlso port.IsOpen
        End Get
    End Property

    ''' <summary>
    ''' Looks under HKLM\SYSTEM\CurrentControlSet\Enum\USB\VID_vvvv&amp;PID_pppp for an instance whose
    ''' PortName is a port that exists now; the key stays after the device is unplugged.
    ''' </summary>
    Public Shared Sub SearchComPort(o As Object)
        Dim p As sComObj = DirectCast(o, sComObj)
        p.sCom = ""
        Try
            Dim names As String() = SerialPort.GetPortNames()
            Using k As RegistryKey = Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Enum\USB\VID_" & p.VID & "&PID_" & p.PID)
                If k Is Nothing Then Return
                For Each inst As String In k.GetSubKeyNames()
                    Using dp As RegistryKey = k.OpenSubKey(inst & "\Device Parameters")
                        If dp Is Nothing Then Continue For
                        Dim pn As String = CStr(dp.GetValue("PortName", ""))
                        If pn <> "" AndAlso Array.IndexOf(names, pn) >= 0 Then
                            p.sCom = pn
                            Return
                        End If
                    End Using
                Next
            End Using
        Catch ex As Exception
            dlg_Log.logfile(ex, "SearchComPort")
        End Try
    End Sub

    Public Function FindDeviceAndOpen() As Boolean
        Dim o As New sComObj With {.VID = VID, .PID = PID, .usb1 = Me}
        SearchComPort(o)
        If o.sCom = "" Then Return False
        Try
            port = New SerialPort(o.sCom, 115200, Parity.None, 8, StopBits.One)
            port.ReadTimeout = readTimeoutMs
            port.WriteTimeout = 1000
            port.Open()
            ErrMsg = ""
            Return True
        Catch ex As Exception
            ErrMsg = ex.Message
            dlg_Log.logfile(ex, "FindDeviceAndOpen " & o.sCom)
            port = Nothing
            Return False
        End Try
    End Function

    Public Sub Close()
        Try
            If port IsNot Nothing Then port.Close()
        Catch ex As Exception
        End Try
        port = Nothing
    End Sub

    ''' <summary>
    ''' Fills buf with what arrives and returns the count; 0 when nothing came within the timeout.
    ''' </summary>
    Public Function Read(buf() As Byte) As Integer
        Dim n As Integer = 0
        If Not IsOpen Then Return 0
        Try
            Do While n < buf.Length
                Dim r As Integer = port.Read(buf, n, buf.Length - n)
                ' A port that gives nothing before its timeout is a pty or device that hung up.
                If r = 0 Then Throw New IO.IOException("The device went away.")
                n += r
            Loop
        Catch ex As TimeoutException
        Catch ex As Exception
            lost(ex)
        End Try
        Return n
    End Function

    ''' <summary>
    ''' Returns the count written, 0 on failure.
    ''' </summary>
    Public Function Write(buf() As Byte) As Integer
        If Not IsOpen Then Return 0
        Try
            port.Write(buf, 0, buf.Length)
            Return buf.Length
        Catch ex As Exception
            lost(ex)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The open port failed: the device went away.
    ''' </summary>
    Private Sub lost(ex As Exception)
        ErrMsg = ex.Message
        dlg_Log.logfile(ex, "USB")
        Close()
        RaiseEvent Detached()
    End Sub
End Class
