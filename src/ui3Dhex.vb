' Draws the hexapod: a blue 7 × 0.6 × 7 platform raised 5 units, then six two-segment legs, three
' per side at x = ±3, posed from the global leg values. The platform translation is not undone, so
' the legs hang from its height.
Imports OpenTK.Graphics.OpenGL
Public Class ui3Dhex
    Inherits obj3d
    Private Sub drawplatform()
        GL.Translate(0.0F, 5.0F, 0.0F)
        GL.Color3(Color.Blue)
        drawcube(3.5, 0.3, 3.5)

    End Sub

    Private Sub drawleg(ByVal leg As hexmodC.legc, ByVal xo As Double, ByVal yo As Double, ByVal rot As Double, ByVal col As Color)
        With leg
            GL.PushMatrix()
            GL.Translate(xo, 0.0, yo)
            GL.Rotate(180, 0, 0, 1)
            ' Sign(xo) reverses the direction of the angle for legs on the -x side.
            GL.Rotate(rot + .angle * Math.Sign(xo), 0.0, 1.0, 0.0)
            GL.Rotate(50 + .hip, 0.0, 0.0, 1.0)
            doseg(3, 1.5, col, 30 + .knee)
            doseg(2, 1.5, col, 45)
            GL.PopMatrix()
        End With

    End Sub

    Public Overrides Sub draw()
        drawplatform()

        Dim rot = New Double() {202, 180, 158, -22, 0, 22}
        Dim rotx = New Double() {-1, -1, -1, 1, 1, 1}
        Dim roty = New Double() {-1, 0, 1, -1, 0, 1}
        Dim col = New Color() {Color.Red, Color.Yellow, Color.Green, Color.Blue, Color.Brown, Color.Pink}
        Dim i As Integer
        For i = 0 To 5
            drawleg(hexm.hexmod.leg(i), 3 * rotx(i), 3 * roty(i), rot(i), col(i))
        Next


    End Sub

End Class
