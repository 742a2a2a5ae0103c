' Replacement for the outside Wavefront .obj reader (namespaces ObjLoader.Loader.*), written from the program's
' caller (ui3DObj.vb). It reads v (vertex), vn (normal), vt (texture coordinate), g (group) and f (face) lines;
' face corners are "v", "v/vt", "v//vn" or "v/vt/vn", negative indices count back from the last item read, and
' are stored 1-based as in the file (0 = not given). Faces before the first g line go to a group "default".
' Material files are not read (other lines are skipped).
Imports System.Globalization
Imports System.IO
Imports ObjLoader.Loader.Data.Elements
Imports ObjLoader.Loader.Data.VertexData

Namespace ObjLoader.Loader.Data.VertexData

    Public Structure Vertex
        Public Property X As Single
        Public Property Y As Single
        Public Property Z As Single
        Public Sub New(x As Single, y As Single, z As Single)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
    End Structure

    Public Structure Normal
        Public Property X As Single
        Public Property Y As Single
        Public Property Z As Single
        Public Sub New(x As Single, y As Single, z As Single)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
    End Structure

    Public Structure Texture
        Public Property X As Single
        Public Property Y As Single
        Public Sub New(x As Single, y As Single)
            Me.X = x : Me.Y = y
        End Sub
    End Structure

End Namespace

Namespace ObjLoader.Loader.Data.Elements

    Public Structure FaceVertex
        Public Property VertexIndex As Integer
        Public Property TextureIndex As Integer
        Public Property NormalIndex As Integer
        Public Sub New(v As Integer, t As Integer, n As Integer)
            VertexIndex = v : TextureIndex = t : NormalIndex = n
        End Sub
    End Structure

    Public Class Face
        Private vl As New List(Of FaceVertex)
        Friend Sub Add(v As FaceVertex)
            vl.Add(v)
        End Sub
        Default Public ReadOnly Property Item(i As Integer) As FaceVertex
            Get
                Return vl(i)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return vl.Count
            End Get
        End Property
    End Class

    Public Class Group
        Public Property Name As String
        Public Property Faces As IList(Of Face) = New List(Of Face)
        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

End Namespace

Namespace ObjLoader.Loader.Loaders

    Public Class LoadResult
        Public Property Vertices As IList(Of Vertex) = New List(Of Vertex)
        Public Property Normals As IList(Of Normal) = New List(Of Normal)
        Public Property Textures As IList(Of Texture) = New List(Of Texture)
        Public Property Groups As IList(Of Group) = New List(Of Group)
    End Class

    ' where material (.mtl) files would come from; this reader reads none
    Public Interface IMaterialStreamProvider
    End Interface

    Public Class MaterialStreamProvider
        Implements IMaterialStreamProvider
    End Class

    Public Interface IObjLoader
        Function Load(s As Stream) As LoadResult
    End Interface

    Public Class ObjLoaderFactory
        Public Function Create(p As IMaterialStreamProvider) As IObjLoader
            ' The provider p is ignored here, so no .mtl file is ever opened, while the library's
            ' factory uses it to load the material files a model names.
            Return New objReader
        End Function
    End Class

    Friend Class objReader
        Implements IObjLoader

        Public Function Load(s As Stream) As LoadResult Implements IObjLoader.Load
            Dim r As New LoadResult
            Dim g As Group = Nothing
            Using rd As New StreamReader(s)
                Dim ln = rd.ReadLine()
                While ln IsNot Nothing
                    Dim w = ln.Trim().Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    If w.Length > 0 Then
                        Select Case w(0)
                            Case "v"
                                r.Vertices.Add(New Vertex(num(w, 1), num(w, 2), num(w, 3)))
                            Case "vn"
                                r.Normals.Add(New Normal(num(w, 1), num(w, 2), num(w, 3)))
                            Case "vt"
                                r.Textures.Add(New Texture(num(w, 1), num(w, 2)))
                            Case "g"
                                g = New Group(String.Join(" ", w, 1, w.Length - 1))
                                r.Groups.Add(g)
                            Case "f"
                                If g Is Nothing Then
                                    g = New Group("default")
                                    r.Groups.Add(g)
                                End If
                                Dim f As New Face
                                For i = 1 To w.Length - 1
                                    Dim c = w(i).Split("/"c)
                                    f.Add(New FaceVertex(idx(c, 0, r.Vertices.Count), idx(c, 1, r.Textures.Count), idx(c, 2, r.Normals.Count)))
                                Next
                                g.Faces.Add(f)
                        End Select
                    End If
                    ln = rd.ReadLine()
                End While
            End Using
            Return r
        End Function

        Private Function num(w As String(), i As Integer) As Single
            If i >= w.Length Then Return 0
            Return Single.Parse(w(i), CultureInfo.InvariantCulture)
        End Function

        ' 1-based index of corner part i; a negative one counts back from the n items read so far
        Private Function idx(c As String(), i As Integer, n As Integer) As Integer
            If i >= c.Length OrElse c(i) = "" Then Return 0
            Dim k = Integer.Parse(c(i), CultureInfo.InvariantCulture)
            If k < 0 Then k = n + 1 + k
            Return k
        End Function
    End Class

End Namespace
