' Renders one robot model in an OpenTK GL control, with fixed lighting and a camera, and lets the
' user spin it about the vertical axis by dragging with the left mouse button. newmodel picks the
' obj3d that Paint draws. Load sets up the viewport, projection and lighting, and Resize refits
' the control and its projection once loading has happened. The mouse handlers share armMd, the
' last drag x or -1, and accumulate degrees into rr, which Paint applies after resetting the
' camera.
Imports OpenTK
Imports OpenTK.Graphics.OpenGL

Public Class UI3D

    ''' <summary>
    ''' Set only by the GL control's Load event; Resize and Paint make no GL calls until then,
    ''' because no context exists before it.
    ''' </summary>
    Dim loades As Boolean
    ''' <summary>
    ''' Rotation in degrees about the Y axis, accumulated from horizontal drags: dragging from x=100
    ''' to x=130 adds 30.
    ''' </summary>
    Dim rr As Integer
    Public mobj As obj3d = New ui3Dhex
    Dim perspective As Matrix4
    Public model As String

    ''' <summary>
    ''' A name ending in ".obj" (case-sensitive) is loaded as a file; other names must match a
    ''' built-in model exactly, and unknown names fall back to ui3Dhex, as the initial mobj does.
    ''' </summary>
    Public Sub newmodel(ByVal s As String)
        model = s
        If s.EndsWith(".obj") Then
            mobj = New ui3DObj(s)
            Exit Sub
        End If
        Select Case s
            Case "Robot Arm"
                mobj = New ui3Darm()
            Case "Hexabot"
                mobj = New ui3Dhex()
            Case "SCARA"
                mobj = New ui3Dscara()
            Case Else
                mobj = New ui3Dhex()
        End Select
    End Sub

    Private Sub GlControl1_Load(sender As Object, e As EventArgs) Handles GlControl1.Load
        loades = True
        glsetup()
    End Sub

    Private Sub glsetup()
        GL.Viewport(0, 0, GlControl1.ClientSize.Width, GlControl1.ClientSize.Height)

        ' Uses this control's own Width and Height; Resize keeps GlControl1 the same size, so the
        ' ratio matches.
        Dim aspect_ratio As Single = Width / Height

        perspective = Matrix4.CreatePerspectiveFieldOfView(MathHelper.PiOver4, aspect_ratio, 1, 64)
        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadMatrix(perspective)

        Dim baseg As Single = 0.2
        Dim ambient_() As Single = {baseg, baseg, baseg, 1.0}
        Dim white_light() As Single = {1, 1, 1, 1}
        Dim shininess() As Single = {5}
        ' A non-zero w makes Light0 a point light; the homogeneous (10,10,10,0.5) places it at
        ' (20,20,20).
        Dim light_position() As Single = {10, 10, 10, 0.5}

        GL.ClearColor(1, 1, 1, 0)
        GL.ShadeModel(ShadingModel.Smooth)

        GL.Material(MaterialFace.Front, MaterialParameter.Specular, white_light)
        GL.Material(MaterialFace.Front, MaterialParameter.Shininess, shininess)
        GL.Light(LightName.Light0, LightParameter.Position, light_position)
        GL.Light(LightName.Light0, LightParameter.Ambient, ambient_)
        GL.Light(LightName.Light0, LightParameter.Diffuse, white_light)

        GL.Enable(EnableCap.Lighting)
        GL.Enable(EnableCap.Light0)

        GL.Enable(EnableCap.DepthTest)
        ' ColorMaterial lets the GL.Color3 calls in each model's draw set the lit colour of its
        ' parts.
        GL.Enable(EnableCap.ColorMaterial)
        GL.Enable(EnableCap.CullFace)

    End Sub

    Private Sub UI3D_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        GlControl1.Size = Me.Size
        With GlControl1
            .Location = New Point(0, 0)
        End With
        With GlControl1
            If loades Then
                GL.Viewport(0, 0, .ClientSize.Width, .ClientSize.Height)

                Dim aspect_ratio As Single = Width / Height

                perspective = Matrix4.CreatePerspectiveFieldOfView(MathHelper.PiOver4, aspect_ratio, 1, 64)
                GL.MatrixMode(MatrixMode.Projection)
                GL.LoadMatrix(perspective)


            End If
        End With
    End Sub

    ''' <summary>
    ''' X of the last mouse position during a left-button drag, or -1 when no drag is in progress.
    ''' </summary>
    Dim armMd As Integer = -1

    Private Sub GlControl1_MouseDown(sender As Object, e As MouseEventArgs) Handles GlControl1.MouseDown
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        armMd = e.X
    End Sub


    ''' <summary>
    ''' Handles both MouseUp and MouseLeave, so releasing a button or leaving the control ends the
    ''' drag.
    ''' </summary>
    Private Sub GlControl1_MouseLeave(sender As Object, e As EventArgs) Handles GlControl1.MouseUp, GlControl1.MouseLeave
        armMd = -1
    End Sub

    Private Sub GlControl1_MouseMove(sender As Object, e As MouseEventArgs) Handles GlControl1.MouseMove
        If armMd = -1 Then Exit Sub
        ' Moving right increases rr. For example, with armMd at 100 and e.X at 110, rr grows by
        ' 10.
        rr -= (armMd - e.X)
        armMd = e.X
    End Sub


    ''' <summary>
    ''' The camera sits at (0,20,20), looks at (0,3,0) and has Y up. That is about 26 units away,
    ''' inside the 1 to 64 depth range.
    ''' </summary>
    Dim lookat As Matrix4 = Matrix4.LookAt(0, 20, 20, 0, 3, 0, 0, 1, 0)
    Private Sub GlControl1_Paint(sender As Object, e As PaintEventArgs) Handles GlControl1.Paint
        If Not loades Then Exit Sub
        GL.MatrixMode(MatrixMode.Modelview)
        ' Reloading the camera every frame means rr is applied fresh and the model's own
        ' transforms don't build up between frames.
        GL.LoadMatrix(lookat)

        GL.Rotate(rr, 0.0, 1, 0.0)
        GL.Clear(ClearBufferMask.ColorBufferBit Or ClearBufferMask.DepthBufferBit)

        mobj.draw()
        Try
            ' Any exception from SwapBuffers is caught and dropped, so the paint handler ends
            ' without an error.
            GlControl1.SwapBuffers()
        Catch ex As Exception
            ex = ex
        End Try
    End Sub
End Class
