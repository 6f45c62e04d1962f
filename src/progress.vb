''' <summary>
''' Window with a progress bar showing how far a long operation has got. setValue may be called from
''' any thread: off the UI thread it re-invokes itself on the form's thread before setting the bar.
''' </summary>
Public Class progress

    Private Sub progress_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Delegate Sub setValueDel(ByVal value As Double)
    Public Sub setValue(ByVal value As Double)
        If Me.ProgressBar1.InvokeRequired Then
            Dim d As New setValueDel(AddressOf setValue)
            Me.Invoke(d, New Object() {value})
        Else
            Me.ProgressBar1.Value = value
        End If
    End Sub

    Private Sub ProgressBar1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProgressBar1.Click

    End Sub
End Class
