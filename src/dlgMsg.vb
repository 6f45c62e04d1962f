''' <summary>
''' A message window; Form1 creates one and uses nothing of it.
''' </summary>
Public Class dlgMsg
    Inherits System.Windows.Forms.Form
End Class
