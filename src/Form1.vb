' Declares the state of a partial Windows Forms class, Form1, with no logic of its own. It holds
' Friend WithEvents fields for dialogs, labels, picture boxes, image lists and three timers. It
' also holds arrays of picture boxes and a set of Shared flags and tables, which are one copy for
' every Form1 instance. Integer constants include the Win32 device-change message codes.
Imports System.IO
Imports System.IO.Ports
Imports System.Security.AccessControl
Imports System.Threading
Imports System.Windows
Imports Microsoft.VisualBasic.Devices
Imports System.Globalization
Imports System.Math
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Management
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, any Handles clause on them is reattached
    ''' automatically whenever a field is assigned a new control.
    ''' </summary>
    Friend WithEvents OpenDialog As OpenFileDialog
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents lblFr As Label
    Friend WithEvents tunNum As Label
    Friend WithEvents btnClose As PictureBox
    Friend WithEvents ImageBands As ImageList
    Friend WithEvents ImageMemBand As ImageList
    Friend WithEvents ctrMem As PictureBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents ImageKnob As ImageList
    Friend WithEvents ctrKnob As PictureBox
    Friend WithEvents btnAbout As PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblPTT As Label
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents TmrFrm4 As System.Windows.Forms.Timer
    Friend WithEvents pbBandC As PictureBox
    Friend WithEvents pbBandD As PictureBox
    Friend WithEvents pbBandE As PictureBox
    Friend WithEvents pbBandByPass As PictureBox
    Friend WithEvents pbMem1 As PictureBox
    Friend WithEvents pbMem2 As PictureBox
    Friend WithEvents pbMem3 As PictureBox
    Friend WithEvents pbMem4 As PictureBox
    Friend WithEvents pbMem5 As PictureBox
    Friend WithEvents pbStep10 As PictureBox
    Friend WithEvents pbStep5 As PictureBox
    Friend WithEvents pbStep2 As PictureBox
    Friend WithEvents pbStep1 As PictureBox
    Friend WithEvents pbBE As PictureBox
    Friend WithEvents pbBD As PictureBox
    Friend WithEvents pbBC As PictureBox
    Friend WithEvents pbBB As PictureBox
    Friend WithEvents pbBA As PictureBox
    Friend WithEvents pbBF As PictureBox
    Friend WithEvents pbBandB As PictureBox
    Friend WithEvents pbBandA As PictureBox
    Friend WithEvents pbBandF As PictureBox

    Public help1 As Help
    ''' <summary>
    ''' A Const with no access modifier inside a class is Private, so these codes are visible only
    ''' within Form1.
    ''' </summary>
    Const mn_left As Integer = 0
    Const mn_right As Integer = 1
    Const mn_pushed As Integer = 2
    Const sintonia_pushed As Integer = 4

    Const sintonia_left As Integer = 5
    Const sintonia_right As Integer = 6
    ''' <summary>
    ''' The single As clause applies to all five names, so each is a PictureBox array that stays
    ''' Nothing until it is assigned.
    ''' </summary>
    Public vpbBands(), vpbAtt(), vpbStep(), vpbMem(), vpbAnt() As PictureBox
    Public pbKnob As PictureBox
    Public state As estado
    Public maxKnobImgs As Integer
    Dim KnobPos As Point
    Dim iCurMem As Integer
    Dim bAllowStockMem As Boolean
    ''' <summary>
    ''' As a Shared field, this flag is one value for all Form1 instances, not one per form.
    ''' </summary>
    Public Shared bNeedsToClose As Boolean = False
    Const SW_SHOWNORMAL As Integer = 1
    Const SW_SHOWMINIMIZED As Integer = 2
    Const SW_SHOWMAXIMIZED As Integer = 3
    Const WS_MINIMIZE As Integer = &H20000000
    Dim tbMemDummy As AlphaBlendTextboxVB

    Public bmpFr As Bitmap
    Public bmpC As Bitmap
    Dim Panel2 As C_Panel
    Dim tbMem1, tbMem2, tbMem3, tbMem4, tbMem5 As AlphaBlendTextboxVB

    Dim DT1 As DataTable

    Dim txt As String
    Dim tCodes As String
    Dim tCode As String()
    Dim zona As String
    Dim devId As String
    Dim extra As String


    Dim rutaExe As String

    Public frm4 As formDevStatus
    Public srv As RemoteServer
    Public cli As RemoteClient
    Public Shared bSrv, bCli As Boolean

    ''' <summary>
    ''' Because it is created signaled (True), the first WaitOne returns at once and resets the
    ''' event; each later wait blocks until Set is called.
    ''' </summary>
    Public Shared autoTimer1 As New System.Threading.AutoResetEvent(True)
    Public Shared PTT_status As PTTstatus = PTTstatus.off
    Public Shared bPTT As Boolean = False
    Public Shared PTTmsg As String = ""
    Dim tmr2WindowState As FormWindowState
    ''' <summary>
    ''' This Shared Form1 reference is reachable without an instance, but it is Nothing until code
    ''' assigns it.
    ''' </summary>
    Public Shared mi As Form1

    ''' <summary>
    ''' These are the standard Win32 values: WM_DEVICECHANGE is the device-change window message,
    ''' the DBT_ constants are its wParam events for arrival and removal, and DBT_DEVTYP_PORT is the
    ''' port device type.
    ''' </summary>
    Const WM_USER As Integer = &H400
    Const WM_DEVICECHANGE As Integer = &H219
    Const DBT_DEVICEARRIVAL As Integer = &H8000
    Const DBT_DEVICEREMOVECOMPLETE As Integer = &H8004
    Const DBT_DEVTYP_PORT As Integer = 3

    ''' <summary>
    ''' New Decimal(-1)()() {} creates a zero-length jagged array, so its Length is 0 and reading it
    ''' before it is filled does not hit Nothing.
    ''' </summary>
    Public Shared tblFr As Decimal()()() = New Decimal(-1)()() {}
    ''' <summary>
    ''' This is likewise an empty array with upper bound -1, not Nothing.
    ''' </summary>
    Public Shared tblIniFin As Double()() = New Double(-1)() {}
    Public Shared oldStandby As Boolean = True
    Private Shared initLoad As Boolean = False
    Public Shared enUsoBtn As Boolean = False
    Public Shared prueba As Boolean = False
    Public Shared bStopPaso_x_1 As Boolean = False
    Public Shared curTab As Integer = 0
    Public Shared curTab2 As Integer = 0
    Public Shared bError1 As Boolean = False
    Private Shared isReprogram As Boolean = False
    Private Shared bConnLost As Boolean = False
    Private Shared oldBand As Integer = -1
    Private Shared oldCValue As Integer = 0
    Private Shared oldAttValue As Integer = 0
    Public Shared enUsoBtns As Boolean = False
End Class
