' Declares platform-invoke entry points: open, read, write and close calls into a native library,
' plus ShowWindow and device-notification registration from user32. Every member is Shared, so
' callers use them without an instance and the empty constructor has nothing to set up.
Imports System.Runtime.InteropServices
Public Class MiDll

    Public Sub New()

    End Sub


    ''' <summary>
    ''' The ".\" path resolves against the process's current directory, not necessarily the
    ''' executable's folder.
    ''' </summary>
    <DllImport(".\renrevel-preselector.dll", EntryPoint:="openIO")>
    Public Shared Function openIO() As Integer
    End Function
    <DllImport(".\renrevel-preselector.dll", EntryPoint:="read_dev")>
    Public Shared Function read(ByVal hRead As Integer, <[In], Out> ByRef pInBuffer As Byte, ByVal ReadLen As Integer, <[In], Out> ByRef nBytesRead As Integer) As Integer
    End Function
    <DllImport(".\renrevel-preselector.dll", EntryPoint:="write_dev")>
    Public Shared Function write(ByVal hwrite As Integer, ByRef pOutBuffer As Byte, ByVal Writelen As Integer, <[In], Out> ByRef nBytesWrite As Integer) As Integer
    End Function
    <DllImport(".\renrevel-preselector.dll", EntryPoint:="closeHandle")>
    Public Shared Function close() As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="ShowWindow")>
    Public Shared Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Integer
    End Function


    ''' <summary>
    ''' SetLastError lets callers read the failure code with Marshal.GetLastWin32Error after a
    ''' failed call.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="RegisterDeviceNotification", SetLastError:=True)>
    Public Shared Function RegisterDeviceNotification(ByVal hRecipient As IntPtr, ByVal NotificationFilter As IntPtr, ByVal Flags As Integer) As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="UnregisterDeviceNotification", SetLastError:=True)>
    Public Shared Function UnregisterDeviceNotification(ByVal hHandle As IntPtr) As Boolean
    End Function
End Class
