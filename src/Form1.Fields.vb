' Holds the instance state of Form1: lookup arrays, drag and mouse-wheel tracking values, bitmap
' and control arrays, a USB object built from the VID and PID strings, and the constructor and
' Dispose override. Field initializers run in declaration order when the form is created, before
' InitializeComponent in the constructor, so any value that feeds another initializer must be
' declared first.
Imports System.Media
Imports System.Management
Imports Microsoft.Win32
Imports Microsoft.Win32.SafeHandles
Imports System.IO.Ports
Imports System.Threading


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Dim us As New System.Globalization.CultureInfo("en-US")
    Dim vPaso As Integer() = {1, 2, 5, 10}
    Dim vAttn As Integer() = {0, 6, 12, 18}
    Dim oldTunningValue As Integer = 1
    Dim numKnobImg As Integer = 0
    Dim bKnobDrag As Boolean = False
    Dim coordMouseOld As New Point(-1, -1)
    Dim coordDif As New Point(-1, -1)
    Dim coordSgnXOld As Integer = 0
    Dim coordSgnYOld As Integer = 0
    Dim nCloseMe As Integer = 0
    Dim bSetFr As Boolean = False
    Dim tblFrNoms As String() = {"table_BAND_A.txt", "table_BAND_B.txt", "table_BAND_C.txt", "table_BAND_D.txt", "table_BAND_E.txt", "table_BAND_F.txt"}
    Dim nIntentos As Integer = 0
    Dim enUso As Integer = -1
    Dim initiated As Boolean = False
    Dim path As String = Application.ExecutablePath
    Dim VID As String = "6017"
    Dim PID As String = "262A"
    Dim sCom As String = ""
    ''' <summary>
    ''' VID and PID are declared above, so they already hold their values when this initializer
    ''' runs; the form itself is passed as the third argument.
    ''' </summary>
    Public WithEvents usb As New USB(VID, PID, Me)
    Dim ts As New TimeSpan(Now.Ticks)
    Dim dlgMsg1 As New dlgMsg()
    Dim nIntentosGnral As Integer = 0
    ''' <summary>
    ''' VB array bounds are upper indices, so (6) gives seven elements 0 to 6 and (0) gives one.
    ''' </summary>
    Dim bmpBtnBandOFF(6) As Bitmap
    Dim bmpBtnBandON(6) As Bitmap
    Dim bmpBtnAttOFF(3) As Bitmap
    Dim bmpBtnAttON(3) As Bitmap
    Dim bmpBtnAntOFF(1) As Bitmap
    Dim bmpBtnAntON(1) As Bitmap
    Dim bmpBtnAmpOFF(0) As Bitmap
    Dim bmpBtnAmpON(0) As Bitmap
    Dim bmpBtnMemOFF(2) As Bitmap
    Dim bmpBtnMemON(2) As Bitmap
    Dim vpbTxt(6) As PictureBox
    Dim vtbTxtMem(4) As AlphaBlendTextboxVB
    Dim scaleIni As Integer = 95
    Dim scaleFin As Integer = 690
    ''' <summary>
    ''' Computed from the two fields above: 690 - 95 = 595.
    ''' </summary>
    Dim scaleW As Integer = scaleFin - scaleIni
    Dim bMinimize As New TimeSpan(0L)
    Dim bCtrlBox As Boolean = False
    Dim wait As New ManualResetEvent(False)
    Dim dtenuso As Boolean = False
    Dim np1012 As Boolean = False
    Dim np1216 As Boolean = False
    Dim nomPic As String = "18F4455"
    Dim pConfig As Integer = 0
    Dim potReprogramar As Boolean = True
    Dim Bulk As String = ""
    Dim ds As New DataSet()
    Dim db As String = "pics.mdb"
    ''' <summary>
    ''' The fixed seed 1 makes the sequence the same on every run.
    ''' </summary>
    Dim rnd As New Random(1)
    Dim bPTTinit As Boolean = False
    Public maxValCmouseWheel As Integer = -1
    Public minValCmouseWheel As Integer = 10000
    Public progreso As New progress()
    Dim iLastAntenna(6) As Integer


    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Releases the designer component container only on explicit disposal, then lets the base form
    ''' release its own resources.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
