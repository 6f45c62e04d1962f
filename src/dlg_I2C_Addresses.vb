''' <summary>
''' Shows the device's I2C address (its answer to I2C;, "I2C" + address + ";") and sends a
''' changed one when Ok is pressed.
''' </summary>
Public Class dlg_I2C_Addresses
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblAddress As Label
    Friend WithEvents tbAddress As TextBox
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    ''' <summary>
    ''' False while setAddresses fills the box, so that filling is not taken for a change.
    ''' </summary>
    Public bDspMsg As Boolean = True
    Private bChanged As Boolean = False
    Private frm As Form1

    Public Sub New()
        lblAddress = New Label With {.Text = "I2C address:", .Location = New Point(12, 15), .AutoSize = True}
        tbAddress = New TextBox With {.Location = New Point(110, 12), .Width = 40, .MaxLength = 1}
        OK_Button = New Button With {.Text = "Ok", .Location = New Point(12, 48)}
        Cancel_Button = New Button With {.Text = "Cancel", .Location = New Point(100, 48), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {lblAddress, tbAddress, OK_Button, Cancel_Button})
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        ClientSize = New Size(190, 85)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        Text = "I2C Slaves' Addresses"
    End Sub

    Public Sub setAddresses(reply As String, frm As Form1)
        Me.frm = frm
        tbAddress.Text = Mid(reply, 4, 1)
    End Sub

    Private Sub tbAddress_TextChanged(sender As Object, e As EventArgs) Handles tbAddress.TextChanged
        If bDspMsg Then bChanged = True
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        If bChanged AndAlso frm IsNot Nothing AndAlso frm.state IsNot Nothing Then frm.state.cat1.I2CAddress(tbAddress.Text)
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
