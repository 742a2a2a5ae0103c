' Models a two-link arm with a vertical lift and draws it with OpenGL. scaramodC turns accumulated
' integer move commands into a pen position, walks the position there in timed steps, and after
' each step solves the shoulder and elbow angles from it. The single instance in scaram.scaramod
' is what ui3Dscara.draw reads to pose the base, the column and both links. Calls to target count
' from the origin that the last zero or reset fixed.
Imports OpenTK
Imports System.Drawing.Drawing2D
Imports OpenTK.Graphics
Imports OpenTK.Graphics.OpenGL

Public Class ui3Dscara
    Inherits obj3d

    Private Sub drawplatform()
        GL.Translate(0.0F, 1.0F, 0.0F)
        GL.Color3(Drawing.Color.Gray)
        With scaram.scaramod
            drawcube(3.0F, 0.3F, 3.0F)
            ' The column rises with z, which move sets to -8 at zm 0 and to 0 at zm 100.
            GL.Translate(0, 0.3 + .z, 0)
            drawcyl(8.0F, 1.5F)
            GL.Translate(0.0F, 8.0F, 0.0F)
            GL.Color3(Drawing.Color.Blue)
            drawcube(1.5F, 0.3F, 1.5F)
            ' Each transform builds on the ones before, so the elbow turn below pivots at the end
            ' of the shoulder link. 57.29577951308232 is 180/π, which turns radians into the
            ' degrees GL.Rotate takes.
            GL.Rotate(.shoulderRad * 57.29577951308232, 0, 1, 0)
            GL.Translate(2, 0.3, 0)
            GL.Color3(Drawing.Color.Green)
            drawcube(3.0F, 0.5F, 1.0F)
            GL.Translate(2.0F, 0.0F, 0.0F)
            GL.Rotate(.elbowRad * 57.29577951308232, 0, 1, 0)
            GL.Translate(2.0F, 1.0F, 0.0F)
            GL.Color3(Drawing.Color.Red)
            drawcube(3.0F, 0.5F, 0.7F)
        End With
    End Sub

    Public Overrides Sub draw()
        drawplatform()
    End Sub
End Class

Public Module scaram
    Public scaramod As New scaramodC
End Module

Public Class scaramodC
    Public x, y, z As Double 'axes position
    Public l1, l2 As Double 'length of arms
    Public x1, y1 As Double 'position of pen
    Dim xm, ym, zm As Integer 'movement commands
    Dim x0, y0, z0 As Integer 'zero commands
    Public spd As Integer 'move speed
    Public shoulderRad, elbowRad As Double

    Sub reset()
        l1 = 4
        l2 = 5
        spd = 500
        xm = 0 : ym = 0 : zm = 0
        zero()

    End Sub

    Sub New()
        reset()
    End Sub

    Sub speed(_x As Integer)
        spd = _x
    End Sub

    Sub zero()
        ' xm stays where the arm is, as move and target count it; x0 marks the point that target
        ' counts from.
        x0 = xm : y0 = ym : z0 = zm
    End Sub

    Sub move(_x As Integer, _y As Integer, _z As Integer)
        xm += _x : ym += _y : zm += _z

        Dim a, b As Double
        Dim c As Double = 0.09
        Dim x2 As Double = xm * c
        Dim y2, z2 As Double
        Dim y2a As Double = ym * c
        Dim z2a As Double

        ' Each unit of zm raises z by 0.08.
        z2a = -((100 - zm) * 8) / 100

        If spd > 50 Then
            y2 = x
            z2 = y
            Dim z2b As Double = z

            ' With spd 500, i runs 0, 50, …, 500. That gives eleven 50 ms steps with b going from
            ' 0 to 1, blending from the old position (held in y2, z2 and z2b) to the new one.
            For i As Integer = 0 To spd Step 50
                b = i / spd
                a = 1 - b
                x = a * y2 + b * x2
                y = a * z2 + b * y2a
                z = a * z2b + b * z2a
                rev()
                Threading.Thread.Sleep(50)
            Next
        Else
            Threading.Thread.Sleep(Math.Max(10, spd))
        End If

        ' Sets the exact end point, because the loop's last step lands on it only when spd is a
        ' multiple of 50.
        x = x2 : y = y2a : z = z2a
        rev()
    End Sub

    Sub target(_x As Integer, _y As Integer, _z As Integer)
        ' Turns an absolute command into a delta, so afterwards xm equals _x + x0. For example, x0
        ' 10, xm 30 and _x 5 move by -15, leaving xm at 15.
        move(_x - xm + x0, _y - ym + y0, _z - zm + z0)
    End Sub

    Sub fwd()
        ' Adds the two link vectors, the second turned by the sum of both angles; for a reachable
        ' point this gives back the position rev solved from.
        x1 = l1 * Math.Cos(shoulderRad) + l2 * Math.Cos(shoulderRad + elbowRad)
        y1 = l1 * Math.Sin(shoulderRad) + l2 * Math.Sin(shoulderRad + elbowRad)
    End Sub

    Sub rev()
        Dim v1, v2 As Double
        ' This is the law of cosines. For a target beyond reach the elbow gets 0, and π when too
        ' close; e.g. x 9, y 0 gives 1, which is straight.
        v1 = (x ^ 2 + y ^ 2 - l1 ^ 2 - l2 ^ 2) / (2 * l1 * l2)
        elbowRad = If(v1 > 1, 0, If(v1 < -1, Math.PI, Math.Acos(v1)))
        ' This is the angle at the shoulder between the first link and the line to the pen, again
        ' by the law of cosines. For x 9, y 0 it gives 1, so the shoulder lies along the x axis.
        v1 = (x ^ 2 + y ^ 2 + l1 ^ 2 - l2 ^ 2) / (2 * l1 * Math.Sqrt(x ^ 2 + y ^ 2))
        v2 = If(v1 > 1, 0, If(v1 < -1, Math.PI, Math.Acos(v1)))
        shoulderRad = Math.Atan2(y, x) - v2
    End Sub

   
End Class
