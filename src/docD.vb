''' <summary>
''' Keeps the file, title and extension strings given to the constructor, plus an editor document
''' built at construction; other fields start at defaults.
''' </summary>
Public Class docD
    Public title, file, ext As String
    Public unchanged, changeT As Boolean
    Public dat As String
    Public pos, selstart, selend As Int32
    Public doc As VPEdit.TextEditor.Document.IDocument
    Public Sub New(ByVal _fn As String, ByVal _tit As String, ByVal _ext As String)
        file = _fn : title = _tit : ext = _ext
        doc = CType(New VPEdit.TextEditor.Document.DocumentFactory, VPEdit.TextEditor.Document.IDocumentFactory).CreateDocument()
    End Sub
End Class
