' Provides OpenGL drawing helpers for simple solids, and a sheet widget that hosts a 3D view.
' obj3d subclasses implement draw by chaining doseg calls, so each segment starts where the
' previous one ended. gp3d keeps its model name and title in block parameters 2 and 3. On activate
' it creates and places the UI3D instance held in uiarmm.uu, on deactivate it disposes it, and on
' each dynamic draw it resizes and repaints it.
Imports OpenTK.Graphics.OpenGL
Public MustInherit Class obj3d
    MustOverride Sub draw()

    ''' <summary>
    ''' Builds two rings of 40 points, at y = 0 and y = height, and joins them into an open tube
    ''' with no end caps. Indices 0 to 39 form the bottom ring and 40 to 79 the top ring, so vertex
    ''' br + nSegments sits directly above br.
    ''' </summary>
    Protected Sub drawcyl(ByVal height As Single, ByVal radius As Single)
        Const nSegments As Integer = 40
        Dim vertices As New List(Of OpenTK.Vector3)
        Dim dy As Double = 0
        While dy <= 1
            Dim br As Double
            For br = 0 To nSegments - 1
                ' The angle runs from 0 to 2π inclusive, so the last point of each ring repeats
                ' the first and the 39 triangle pairs close the tube.
                Dim d As Double = (br / (nSegments - 1)) * 2 * Math.PI
                vertices.Add(New OpenTK.Vector3(radius * Math.Cos(d), height * dy, radius * Math.Sin(d)))
            Next
            dy += 1.0
        End While

        'Render tube body as triangles
        GL.Begin(BeginMode.Triangles)
        For br As Integer = 0 To nSegments - 2
            With vertices(br)
                ' The normal is the bottom vertex position (radius·cos, 0, radius·sin), which
                ' points radially outward from the axis.
                GL.Normal3(.X, vertices(br).Y, vertices(br).Z)
                GL.Vertex3(vertices(br))
                GL.Vertex3(vertices(br + nSegments))
                GL.Vertex3(vertices(br + nSegments + 1))
                GL.Normal3(vertices(br).X, vertices(br).Y, .Z)
                GL.Vertex3(vertices(br + nSegments + 1))
                GL.Vertex3(vertices(br + 1))
                GL.Vertex3(vertices(br))
            End With
        Next br
        GL.End()
    End Sub

    ''' <summary>
    ''' Arguments are half-extents, so drawcube(a, a, a) gives a cube 2a wide centred on the current
    ''' origin. Each Normal3 call at the end of a face block sets the normal for the face that
    ''' follows it.
    ''' </summary>
    Public Sub drawcube(ByVal width As Single, ByVal height As Single, ByVal length As Single)

        'Begin Drawing "theCube"
        GL.Begin(BeginMode.Quads)
        'Front Face
        GL.Normal3(0.0, 0.0, -1.0)
        GL.Vertex3(-width, height, -length)
        GL.Vertex3(width, height, -length)
        GL.Vertex3(width, -height, -length)
        GL.Vertex3(-width, -height, -length)
        GL.Normal3(0.0, 0.0, 1.0)

        'Back Face
        GL.Vertex3(-width, height, length)
        GL.Vertex3(-width, -height, length)
        GL.Vertex3(width, -height, length)
        GL.Vertex3(width, height, length)
        GL.Normal3(0.0, 1.0, 0.0)

        'Top Face
        GL.Vertex3(-width, height, length)
        GL.Vertex3(width, height, length)
        GL.Vertex3(width, height, -length)
        GL.Vertex3(-width, height, -length)
        GL.Normal3(0.0, -1.0, 0.0)

        'Bottom Face
        GL.Vertex3(-width, -height, length)
        GL.Vertex3(-width, -height, -length)
        GL.Vertex3(width, -height, -length)
        GL.Vertex3(width, -height, length)
        GL.Normal3(1.0, 0.0, 0.0)

        'Right Face
        GL.Vertex3(width, height, -length)
        GL.Vertex3(width, height, length)
        GL.Vertex3(width, -height, length)
        GL.Vertex3(width, -height, -length)
        GL.Normal3(-1.0, 0.0, 0.0)

        'Left Face
        GL.Vertex3(-width, height, -length)
        GL.Vertex3(-width, -height, -length)
        GL.Vertex3(-width, -height, length)
        GL.Vertex3(-width, height, length)
        GL.End()

    End Sub

    ''' <summary>
    ''' Draws a tube of length Leng along local +Y and leaves the matrix at its tip, turned by 2 ×
    ''' rot2 about -Z, so the next doseg continues from there. The joint cube is drawn after the
    ''' first turn. For example, thick 1.5 gives a tube radius and cube half-size of 0.3, and rot2
    ''' 45 bends the next segment 90 degrees.
    ''' </summary>
    Protected Sub doseg(ByVal Leng As Single, ByVal thick As Single, ByVal col As Color, ByVal rot2 As Double)
        GL.Color3(col)
        drawcyl(Leng, thick / 5)
        GL.Translate(0, Leng, 0)

        GL.Rotate(rot2, 0.0, 0.0, -1.0)
        Dim a As Single = thick / 5
        drawcube(a, a, a)
        GL.Rotate(rot2, 0.0, 0.0, -1.0)
    End Sub

End Class

Public Class gp3d
    Inherits vpGUI
    Public Sub New()
        sprites.init(2)
    End Sub
    Private mmodel As String


    ''' <summary>
    ''' A "model" change is stored and also sent to the live view when one exists; any other item
    ''' goes to the base class.
    ''' </summary>
    Overrides Sub updateParameter(ByVal item As String, ByVal value As Object)

        Select Case item
            Case "model"
                cmodel = CType(value, String)
                If Not uiarmm.uu Is Nothing Then
                    uiarmm.uu.newmodel(cmodel)
                End If
            Case Else
                MyBase.updateParameter(item, value)

        End Select
    End Sub

    Public Overrides Function onMove(ByVal p As System.Drawing.Point) As GUIBase.moveres
        Dim mret As GUIBase.moveres
        mret = MyBase.onMove(p)
        If mret.mode = 0 Then
            mret.mode = 1000
        End If
        Return mret
    End Function

    Public Overrides Sub OnClick(ByVal p As System.Drawing.Point)
        vpwidget.globals.extd.disconnectProp()
        Using f As New ui3dform
            ' Tag carries this widget so the dialog can read and write cmodel and ctitle.
            f.Tag = Me
            globals.mm.showdialog2(f)
        End Using

    End Sub
    Overrides Sub makeControl()
    End Sub
    Public Overrides Sub rmControl()

    End Sub

    Overrides Sub activate()
        If uiarmm.uu Is Nothing Then
            uiarmm.uu = New UI3D
        End If
        uiarmm.uu.Top = rect.Y
        uiarmm.uu.Left = rect.X
        uiarmm.uu.Parent = globals.sheet
        uiarmm.uu.newmodel(cmodel)
        MyBase.activate()
    End Sub
    Public Overrides Sub deactivate()
        If Not uiarmm.uu Is Nothing Then
            globals.sheet.Controls.Remove(uiarmm.uu)
            uiarmm.uu.Dispose()
        End If
        ' Clearing the reference makes the next activate build a new view.
        uiarmm.uu = Nothing
    End Sub
    Overrides Function updateDynamic() As Boolean
        Return True
    End Function
    Public Overrides Sub clear()
    End Sub

    ''' <summary>
    ''' The value lives in block parameter 2, so it stays with the block; mmodel only mirrors the
    ''' last value set.
    ''' </summary>
    Property cmodel As String
        Get
            Return CType(Me.myblock, blockC).bParam(2).value
        End Get
        Set(ByVal value As String)
            CType(Me.myblock, blockC).bParam(2).value = value
            mmodel = value
        End Set
    End Property

    Property ctitle As String
        Get
            Return CType(Me.myblock, blockC).bParam(3).value
        End Get
        Set(ByVal value As String)
            CType(Me.myblock, blockC).bParam(3).value = value
            title = value
        End Set
    End Property

    ''' <summary>
    ''' Fits the view inside rct, trimming 4 pixels from each side and from the bottom, then
    ''' repaints it; nothing is done while the view has another parent.
    ''' </summary>
    Overrides Function drawDynamic(ByVal g As Graphics) As Boolean
        If uiarmm.uu.Parent Is globals.sheet Then
            uiarmm.uu.Left = rct.X + 4
            uiarmm.uu.Top = rct.Top
            uiarmm.uu.Width = rct.Width - 8
            uiarmm.uu.Height = rct.Height - 4
            uiarmm.uu.GlControl1.Refresh()
        End If
        Return True
    End Function

End Class
