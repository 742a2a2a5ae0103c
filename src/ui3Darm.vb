' Draws the robot arm as stacked cubes, posed from the angles in uiarmm.armmod.segments converted
' from radians to degrees. Each step multiplies the current modelview, so every part is placed
' relative to the one before it.
Imports OpenTK.Graphics.OpenGL

Partial Public Class ui3Darm : Inherits obj3d

    Public Sub New()
    End Sub

    Public Overrides Sub draw()
        dobase(1, 1, Color.Blue, 1)
        Dim a1 As Single = uiarmm.armmod.segments(2).trn * (180 / Math.PI) / 2
        Dim a2 As Single = uiarmm.armmod.segments(3).trn * (180 / Math.PI) / 2

        doseg(5, 3, Color.Red, a1)
        doseg(3, 2, Color.Green, a2)


        doseg(2, 1, Color.Black, 0)

        ' Half the gripper spread: a trnn() of -π gives 0.1, and 0 gives 0.6.
        Dim wr As Single = 0.1 + (uiarmm.armmod.segments(4).trnn() + Math.PI) / (Math.PI * 2)
        GL.Rotate(90, 0, 1, 0)
        drawcube(wr, 0.1, 0.5)
        GL.Translate(-wr, 1, 0)
        drawcube(0.1, 1, 0.5)
        GL.Translate(wr * 2, 0, 0)
        drawcube(0.1, 1, 0.5)


    End Sub

    Private Sub dobase(ByVal Leng As Integer, ByVal thick As Integer, ByVal col As Color, ByVal pp As Integer)
        GL.Rotate((uiarmm.armmod.segments(0).trn) * (180 / Math.PI), 0.0, 1, 0.0)

        GL.Color3(col)
        drawcube(thick, Leng, thick)
        GL.Translate(0, Leng, 0)
        GL.Rotate((uiarmm.armmod.segments(1).trn) * (180 / Math.PI), 0, 0, -1)
    End Sub

End Class
