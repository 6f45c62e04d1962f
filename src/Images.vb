''' <summary>
''' Draws the labels of the panel's buttons and the dial's read-outs as bitmaps.
''' </summary>
Public Class Images

    ''' <summary>
    ''' A bitmap w1 wide and c_size high, holding the background image (or nothing) with the
    ''' text drawn at (x, y). The button whose tab position sep equals curTab is drawn
    ''' highlighted, to show where Enter will act.
    ''' </summary>
    Public Shared Function textToImage(text As String, c_size As Integer, w1 As Integer, Optional background As Image = Nothing,
                                       Optional y As Integer = 0, Optional x As Integer = 0, Optional sep As Integer = -1,
                                       Optional curTab As Integer = 0) As Bitmap
        Dim bmp As New Bitmap(w1, c_size)
        Dim bHighlight As Boolean = sep > 0 AndAlso sep = curTab
        Using g As Graphics = Graphics.FromImage(bmp)
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            If background IsNot Nothing Then g.DrawImage(background, 0, 0, w1, c_size)
            ' Text on a button is small; the dial's read-outs fill their height.
            Dim size As Single = If(background Is Nothing, c_size * 0.55F, 7.5F)
            Using f As New Font("Arial", size, FontStyle.Bold, GraphicsUnit.Pixel)
                g.DrawString(text, f, If(bHighlight, Brushes.Yellow, Brushes.White), x, y)
            End Using
            If bHighlight Then
                Using p As New Pen(Color.Yellow, 2)
                    g.DrawRectangle(p, 1, 1, w1 - 2, c_size - 2)
                End Using
            End If
        End Using
        Return bmp
    End Function
End Class
