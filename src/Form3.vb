''' <summary>
''' The About box.
''' </summary>
Public Class Form3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The name and version shown are read from the running program's assembly information, so the
    ''' text follows it without edits here.
    ''' </summary>
    Friend WithEvents lblAbout As Label
    Friend WithEvents btnOk As Button

    Public Sub New()
        lblAbout = New Label With {.Location = New Point(12, 12), .Size = New Size(276, 40),
            .Text = Application.ProductName & vbCrLf & "Version " & Application.ProductVersion}
        ' Setting DialogResult lets this button close the dialog when it is shown with ShowDialog;
        ' AcceptButton below makes Enter do the same.
        btnOk = New Button With {.Text = "Ok", .Location = New Point(112, 60), .DialogResult = DialogResult.OK}
        Controls.Add(lblAbout)
        Controls.Add(btnOk)
        AcceptButton = btnOk
        ClientSize = New Size(300, 95)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        Text = "About"
    End Sub
End Class
