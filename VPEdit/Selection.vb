' The selection of a text area. The selected range is that of the text box that does the editing.
Namespace VPEdit.TextEditor.Document

    Public Interface ISelection
        ReadOnly Property Offset As Integer
        ReadOnly Property Length As Integer
    End Interface

    Public Class DefaultSelection
        Implements ISelection
        Public ReadOnly Property Offset As Integer Implements ISelection.Offset
        Public ReadOnly Property Length As Integer Implements ISelection.Length
        Public Sub New(ByVal _offset As Integer, ByVal _length As Integer)
            Offset = _offset : Length = _length
        End Sub
    End Class

    Public Class SelectionManager
        Dim area As TextArea

        Public Sub New(ByVal _area As TextArea)
            area = _area
        End Sub

        Public ReadOnly Property HasSomethingSelected As Boolean
            Get
                Return area.sellength > 0
            End Get
        End Property

        ''' <summary>
        ''' The selected range as one entry, or an empty list when nothing is selected.
        ''' </summary>
        Public ReadOnly Property SelectionCollection As List(Of ISelection)
            Get
                Dim l As New List(Of ISelection)
                If HasSomethingSelected Then l.Add(New DefaultSelection(area.box.SelectionStart, area.sellength))
                Return l
            End Get
        End Property

        Public ReadOnly Property SelectedText As String
            Get
                If Not HasSomethingSelected Then Return ""
                Return area.Document.GetText(area.box.SelectionStart, area.sellength)
            End Get
        End Property

        Public Sub SetSelection(ByVal startPosition As TextLocation, ByVal endPosition As TextLocation)
            Dim s As Integer = area.Document.PositionToOffset(startPosition)
            Dim e As Integer = area.Document.PositionToOffset(endPosition)
            area.box.Select(Math.Min(s, e), Math.Abs(e - s))
        End Sub

        ''' <summary>
        ''' Leaves the caret at the end of the former selection.
        ''' </summary>
        Public Sub ClearSelection()
            area.box.Select(area.box.SelectionStart + area.sellength, 0)
        End Sub

        Public Sub RemoveSelectedText()
            If Not HasSomethingSelected Then Return
            area.Document.Remove(area.box.SelectionStart, area.sellength)
        End Sub
    End Class
End Namespace
