''' <summary>
''' Keeps radio state per band and a grid of stored memories, seven bands by seven slots, along with
''' the current band index, and drives the radio through a CAT object built on the form's USB link.
''' setBand and the frm setter send CAT commands first and then update local state, and changes are
''' redrawn through the form's dspAll. Memories are copied through estadoBanda's text form, and
''' memAllToString and parseAllMemories save and restore the whole grid as text.
''' </summary>
Public Class estado

    Public bandas(6) As estadoBanda                      'Datos de cada banda: objeto de la clase estadoBanda  
    ''' <summary>
    ''' Indexed as (band, slot); every memory accessor uses iBand as the first index.
    ''' </summary>
    Private mem(6, 6) As estadoBanda
    Private iBand As Integer                'Banda actual
    Private curEstado1 As estadoBanda

    Public cat1 As CAT
    Private frm1 As Form1
    Public rs As USB

    Public Sub New(frm As Form1)
        Dim i As Integer
        rs = frm.usb
        frm1 = frm

        cat1 = New CAT(My.Forms.Form1.usb, frm)
        For i = 0 To bandas.Length - 1
            bandas(i) = New estadoBanda(i, Me)
            ' Checked on each pass of the loop, so a closed link triggers a reconnect attempt
            ' before each band is set up.
            If Not rs.IsOpen Then
                frm.conectar(False, True)
            End If
            Try
            Catch ex As Exception
            End Try
            ' Band 0 starts at 0; band i starts at column 0 of tblIniFin row i - 1 minus half of
            ' column 3.
            If i <> 0 Then
                bandas(i).setC(Form1.tblIniFin(i - 1)(0) - Form1.tblIniFin(i - 1)(3) / 2, True)
            Else
                bandas(i).setC(0, True)
            End If
            ' Any failure while setting Paso is ignored.
            Try
                bandas(i).Paso = 2
            Catch ex As Exception
            End Try


        Next i
    End Sub

    Public Property frm As Form1
        Get
            Return frm1
        End Get
        Set(frm_ As Form1)
            frm1 = frm_
            If cat1 IsNot Nothing Then
                If frm1.conectar(False, True) Then
                    ' Band i has row i-1; band 0, which has none, takes row 0.
                    cat1.CP(Form1.tblIniFin(Math.Max(frm.state.cur_iBand - 1, 0))(0))
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property curState As estadoBanda
        Get
            Return bandas(iBand)
        End Get
    End Property


    Public ReadOnly Property cur_iBand() As Integer
        Get
            Return (iBand)
        End Get
    End Property


    'CAT commands:
    Public Sub setBand(newBand As Integer, Optional sendCATcmd As Boolean = True)
        ' Read on entry, so the redraw decision uses the flag's value before BN runs.
        Dim h As Boolean = CAT.omitCmd

        If sendCATcmd Then
            If cat1 IsNot Nothing Then
                ' When not connected, only prueba or bCli let the call go on; otherwise it returns
                ' with iBand unchanged.
                If Not Form1.bIsConnected Then
                    If Not Form1.prueba AndAlso Not Form1.bCli Then Return
                End If

                cat1.BN(newBand)
            End If
        End If
        iBand = newBand
        If Not h Then dspAll()
    End Sub
    Public Function PTT() As String
        If cat1 IsNot Nothing Then
            Return cat1.PTT
        End If
        ' "PTT0;" is the fallback when no CAT object exists.
        Return "PTT0;"
    End Function
    Public Function xrj(Optional numPTT As Integer = -1) As String
        If cat1 IsNot Nothing Then
            Return cat1.xrj(numPTT)
        End If
        Return ""
    End Function

    Private Sub dspAll()
        If frm Is Nothing Then Exit Sub
        frm.dspAll()
    End Sub

    'Memories (string management):
    Public Function memAllToString() As String
        Dim i, j As Integer
        Dim s As String = ""
        Try
            For i = 0 To mem.GetLength(0) - 1
                For j = 0 To mem.GetLength(1) - 1
                    ' An empty slot is written as a space so that it still takes a line and only
                    ' the blank line marks the boundary between bands.
                    If mem(i, j) Is Nothing Then s &= " " & vbCrLf Else s &= mem(i, j).ToString() & vbCrLf
                Next j
                s &= vbCrLf

            Next i
        Catch ex As Exception
            Form1.bError = True
        End Try

        Return s
    End Function
    Public Sub parseAllMemories(txt As String)

        Try
            Dim i, j As Integer
            ' Blocks are split on a blank line and slots on single lines; text with too few blocks
            ' or lines throws, and the error is logged, leaving the slots already read in place.
            Dim a() As String = Split(txt, vbCrLf & vbCrLf)
            For i = 0 To mem.GetLength(0) - 1
                Dim b() As String = Split(a(i), vbCrLf)
                For j = 0 To mem.GetLength(1) - 1
                    If Len(Trim(b(j))) Then
                        mem(i, j) = estadoBanda.parseEstadoBanda(b(j), Me)
                    Else
                        mem(i, j) = Nothing
                    End If
                Next j

            Next i
        Catch ex As Exception
            dlg_Log.logfile(ex, "")
        End Try
    End Sub

    Default Public ReadOnly Property memToString(iMem As Integer) As String
        Get
            ' An empty slot in the current band reads as "".
            If mem(iBand, iMem) Is Nothing Then Return ""
            Return mem(iBand, iMem).ToString()
        End Get
    End Property


    Public Sub STOMem(iMem As Integer)
        Try
            ' Stores the result of parsing the band's text, not the bandas object itself.
            Dim s As String = bandas(iBand).ToString
            mem(iBand, iMem) = estadoBanda.parseEstadoBanda(s, Me)
            dspAll()
        Catch ex As Exception
            Form1.bError = True
        End Try

    End Sub
    Public Property memory(iMem As Integer) As estadoBanda
        Get
            Return mem(iBand, iMem)
        End Get
        Set(value As estadoBanda)
            ' Assigning a slot redraws the form straight away.
            mem(iBand, iMem) = value
            dspAll()
        End Set
    End Property
End Class
