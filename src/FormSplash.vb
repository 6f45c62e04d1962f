Public Class FormSplash

    ''' <summary>
    ''' Sets the background image and borderless style before the form is shown.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

End Class
