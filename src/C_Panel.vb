''' <summary>
''' The dial, in place of Panel1: the world map, the band names, each band's MHz marks, the needle
''' on the current band, the frequency and pF read-outs and "ON AIR" while transmitting.
''' </summary>
Public Class C_Panel
    Inherits Panel

    Private frm As Form1

    Public Sub New(frm As Form1, width As Integer, height As Integer, location As Point)
        Me.frm = frm
        Size = New Size(width, height)
        Me.Location = location
        BackColor = Color.Black
        BackgroundImage = My.Resources.MapaMundi
        BackgroundImageLayout = ImageLayout.None
        DoubleBuffered = True
        frm.Controls.Add(Me)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Try
            Dim g As Graphics = e.Graphics
            ' The band names lie where the old panel held pbBA..pbBF; row b is band b + 1.
            Dim rows As PictureBox() = {frm.pbBA, frm.pbBB, frm.pbBC, frm.pbBD, frm.pbBE, frm.pbBF}
            Using f As New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Pixel)
                For b As Integer = 0 To rows.Length - 1
                    If rows(b).BackgroundImage IsNot Nothing Then g.DrawImage(rows(b).BackgroundImage, rows(b).Location)
                    If b >= Form1.tblIniFin.Length Then Continue For
                    Dim yMid As Integer = rows(b).Top + rows(b).Height \ 2
                    ' From index 5, pairs of whole MHz and position on the scale.
                    For j As Integer = 5 To Form1.tblIniFin(b).Length - 2 Step 2
                        Dim x As Single = CSng(Form1.tblIniFin(b)(j + 1))
                        g.DrawLine(Pens.White, x, yMid - 4, x, yMid + 4)
                        g.DrawString(Form1.tblIniFin(b)(j).ToString(), f, Brushes.White, x + 1, yMid - 10)
                    Next
                Next
            End Using
            Dim st As estado = frm.state
            If st IsNot Nothing AndAlso st.cur_iBand <> 0 Then
                Dim xn As Integer = frm.getPosFromCVal(st.curState.CVal)
                Using p As New Pen(Color.Red, 2)
                    g.DrawLine(p, xn, 0, xn, Height)
                End Using
            End If
            If frm.bmpFr IsNot Nothing Then g.DrawImage(frm.bmpFr, 240, 0)
            If frm.bmpC IsNot Nothing Then g.DrawImage(frm.bmpC, 400, 0)
            If Form1.bPTT Then
                Using f As New Font("Arial", 72, FontStyle.Bold)
                    g.DrawString("ON AIR", f, Brushes.Red, 129, 24)
                End Using
            End If
        Catch ex As Exception
            dlg_Log.logfile(ex, "C_Panel")
        End Try
    End Sub
End Class
