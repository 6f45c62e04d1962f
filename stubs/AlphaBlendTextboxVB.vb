''' <summary>
''' Stand-in for the third-party alpha-blended text box (no registry serves it): a TextBox that
''' takes the constructor's flag and BackAlpha, the opacity of its background (0-255). Its
''' background is painted opaque in BackColor, since a TextBox draws no see-through background.
''' </summary>
Public Class AlphaBlendTextboxVB
    Inherits System.Windows.Forms.TextBox

    Private alpha As Integer = 255
    Public ReadOnly Flag As Boolean

    Public Sub New(flag As Boolean)
        Me.Flag = flag
    End Sub

    Public Property BackAlpha As Integer
        Get
            Return alpha
        End Get
        Set(value As Integer)
            alpha = Math.Max(0, Math.Min(255, value))
        End Set
    End Property
End Class
