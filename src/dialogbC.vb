''' <summary>
''' A user control with double buffering on and all painting done in WM_PAINT.
''' </summary>
Public Class dialogbC
    Inherits System.Windows.Forms.UserControl

    Public Sub New()

        ' Double buffer
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.DoubleBuffered = True

    End Sub
End Class
