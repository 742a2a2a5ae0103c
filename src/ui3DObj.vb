' Reads an OBJ file through ObjLoader and turns each group into a flat list of triangle corners
' with a face normal for each corner. It then draws every group as blue triangles in OpenGL
' immediate mode, in place of the obj3d draw. The constructor does all file and geometry work, and
' draw only reads mshL.
Imports ObjLoader.Loader.Loaders
Imports System.IO
Imports OpenTK.Input
Imports OpenTK.Graphics.OpenGL
Imports OpenTK.Vector3

Public Class ui3DObj
	Inherits obj3d

	''' <summary>
	''' tri and nrm run in step: nrm(i) is the normal for corner tri(i), and both lengths are
	''' multiples of three.
	''' </summary>
	Public Class meshc
		Public tri As New List(Of OpenTK.Vector3)
		Public nrm As New List(Of OpenTK.Vector3)
		Public name As String
	End Class
    Private io As LoadResult
    Private mshL As New List(Of meshc)

    Public Sub New(fn As String)
        Dim objLoaderFactory As New ObjLoaderFactory
        Dim obj As IObjLoader = objLoaderFactory.Create(New MaterialStreamProvider())
        Using fileStream As New FileStream(fn, FileMode.Open, FileAccess.Read)
            io = obj.Load(fileStream)
        End Using

        For Each g In io.Groups
            Dim msh As New meshc
            msh.name = g.Name
            For Each f In g.Faces
                ' Each face is split into a fan of triangles from its first vertex, so tri always
                ' holds whole triangles.
                For t = 1 To f.Count - 2
                    ' A four-vertex face gives t=1 and t=2, so it yields triangles (0,1,2) and
                    ' (0,2,3).
                    For Each pt In {0, t, t + 1}
                        Dim fv = f(pt)
                        ' OBJ vertex indices start at 1, so one is subtracted to index the
                        ' zero-based list.
                        Dim vtx = io.Vertices(fv.VertexIndex - 1)
                        msh.tri.Add(New OpenTK.Vector3(vtx.X, vtx.Y, vtx.Z))
                    Next
                Next
            Next
            Dim n As OpenTK.Vector3
            For pt = 0 To msh.tri.Count - 1 Step 3
                Dim pt1, pt2, pt3 As OpenTK.Vector3
                pt1 = msh.tri(pt)
                pt2 = msh.tri(pt + 1)
                pt3 = msh.tri(pt + 2)
                ' The cross product of two edges is left unnormalized, and its direction follows
                ' the winding order. Adding it for all three corners gives flat facets even under
                ' smooth shading.
                n = OpenTK.Vector3.Cross(pt2 - pt1, pt3 - pt1)
                msh.nrm.Add(n)
                msh.nrm.Add(n)
                msh.nrm.Add(n)
            Next
            mshL.Add(msh)
        Next
    End Sub
    Public Overrides Sub draw()
        Dim mat_ambient() As Single = {0.1F, 0.1F, 0.1F, 0.1F}
        Dim mat_specular() As Single = {100.0F}
        Dim light_ambient() As Single = {10.0F, 10.0F, 10.0F, 0.5F}
        Dim ambientLight = 0.1F
        Dim Light_Model_Ambient() As Single = {ambientLight, ambientLight, ambientLight, 1.0F}

        GL.ClearColor(1, 1, 1, 0)

        GL.ShadeModel(ShadingModel.Smooth)
        GL.Material(MaterialFace.FrontAndBack, MaterialParameter.Specular, mat_ambient)
        GL.Material(MaterialFace.FrontAndBack, MaterialParameter.Shininess, mat_specular)

        ' This rotation multiplies the current matrix and turns the model's z axis onto y.
        GL.Rotate(90, -1, 0, 0)

        ' All groups go into a single Begin/End block with one colour and the same material.
        GL.Begin(BeginMode.Triangles)


        GL.Color3(Color.Blue)
        For Each m In mshL
            For pt = 0 To m.tri.Count - 1
                GL.Normal3(m.nrm(pt))
                GL.Vertex3(m.tri(pt))
            Next

        Next
        GL.End()

    End Sub

End Class
