' Mirrors docD: the constructor stores file, title and extension, then builds an editor document,
' leaving every other field at its default.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.Win32
Imports System.Net.sockets
Imports System.Net.NetworkInformation
Imports tuio
Imports OpenTK
Imports OpenTK.Graphics
Imports OpenTK.Platform
Imports OpenTK.Graphics.OpenGL
Imports GL = OpenTK.Graphics.OpenGL.GL
Imports vp


Public Class docD0
    Public title, file, ext As String
    ''' <summary>
    ''' Both flags start False, since the constructor never sets them.
    ''' </summary>
    Public unchanged, changeT As Boolean
    Public dat As String
    Public pos, selstart, selend As Int32
    Public doc As VPEdit.TextEditor.Document.IDocument
    Public Sub New(ByVal _fn As String, ByVal _tit As String, ByVal _ext As String)
        file = _fn : title = _tit : ext = _ext
        ' The factory is called through its IDocumentFactory interface on every construction.
        doc = CType(New VPEdit.TextEditor.Document.DocumentFactory, VPEdit.TextEditor.Document.IDocumentFactory).CreateDocument()
    End Sub
End Class
