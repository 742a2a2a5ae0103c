' The text model of the editor: a document holds the text, its lines, its undo history and the
' editor settings it is shown with. The control (TextEditorControl) shows one document at a time.
Namespace VPEdit.TextEditor.Document

    Public Delegate Sub FileDroppedHandler(ByVal sender As Object, ByVal e As DragEventArgs)
    Public Delegate Sub DocumentEventHandler(ByVal sender As Object, ByVal e As DocumentEventArgs)

    Public Enum DocumentSelectionMode
        Normal
    End Enum

    ''' <summary>
    ''' A change of the text: at Offset, Length characters were replaced by Text.
    ''' </summary>
    Public Class DocumentEventArgs
        Inherits EventArgs
        Public ReadOnly Offset As Integer
        Public ReadOnly Length As Integer
        Public ReadOnly Text As String
        Public Sub New(ByVal _offset As Integer, ByVal _length As Integer, ByVal _text As String)
            Offset = _offset : Length = _length : Text = _text
        End Sub
    End Class

    Public Interface ITextEditorProperties
        Property ShowVerticalRuler As Boolean
        Property DocumentSelectionMode As DocumentSelectionMode
    End Interface

    Public Class DefaultTextEditorProperties
        Implements ITextEditorProperties
        ''' <summary>
        ''' New documents show the vertical ruler and use the only selection mode there is.
        ''' </summary>
        Public Property ShowVerticalRuler As Boolean = True Implements ITextEditorProperties.ShowVerticalRuler
        Public Property DocumentSelectionMode As DocumentSelectionMode = DocumentSelectionMode.Normal Implements ITextEditorProperties.DocumentSelectionMode
    End Class

    ''' <summary>
    ''' How a document is coloured. Only the plain strategy exists: text is drawn in one colour.
    ''' </summary>
    Public Interface IHighlightingStrategy
        ReadOnly Property Name As String
    End Interface

    Public Class DefaultHighlightingStrategy
        Implements IHighlightingStrategy
        Public ReadOnly Property Name As String Implements IHighlightingStrategy.Name
            Get
                Return "Default"
            End Get
        End Property
    End Class

    Public Class HighlightingStrategyFactory
        ''' <summary>
        ''' Every file type gets the plain strategy (no syntax colouring).
        ''' </summary>
        Public Shared Function CreateHighlightingStrategyForFile(ByVal fn As String) As IHighlightingStrategy
            Return New DefaultHighlightingStrategy
        End Function
    End Class

    ''' <summary>
    ''' One line of the text. Offset is where it starts, Length leaves out the line break and
    ''' TotalLength includes it. LineNumber counts from 0.
    ''' </summary>
    Public Class LineSegment
        Public ReadOnly Property Offset As Integer
        Public ReadOnly Property Length As Integer
        Public ReadOnly Property TotalLength As Integer
        Public ReadOnly Property LineNumber As Integer
        Public Sub New(ByVal _line As Integer, ByVal _offset As Integer, ByVal _length As Integer, ByVal _total As Integer)
            LineNumber = _line : Offset = _offset : Length = _length : TotalLength = _total
        End Sub
    End Class

    Public Interface IDocument
        Event FileDropped As FileDroppedHandler
        Event DocumentChanged As DocumentEventHandler
        Property HighlightingStrategy As IHighlightingStrategy
        ReadOnly Property LineSegmentCollection As IList(Of LineSegment)
        Property TextContent As String
        ReadOnly Property TextLength As Integer
        Property TextEditorProperties As ITextEditorProperties
        ReadOnly Property UndoStack As UndoStack
        Function OffsetToPosition(ByVal offset As Integer) As TextLocation
        Function PositionToOffset(ByVal p As TextLocation) As Integer
        Function GetText(ByVal offset As Integer, ByVal length As Integer) As String
        Sub Insert(ByVal offset As Integer, ByVal text As String)
        Sub Remove(ByVal offset As Integer, ByVal length As Integer)
        Sub Replace(ByVal offset As Integer, ByVal length As Integer, ByVal text As String)
    End Interface

    Public Interface IDocumentFactory
        Function CreateDocument() As IDocument
    End Interface

    Public Class DocumentFactory
        Implements IDocumentFactory
        Public Function CreateDocument() As IDocument Implements IDocumentFactory.CreateDocument
            Return New DefaultDocument
        End Function
    End Class

    ''' <summary>
    ''' All text lives in one string, and every edit passes through Replace or change; the line
    ''' table is a cache that each change drops and the next line query rebuilds.
    ''' </summary>
    Public Class DefaultDocument
        Implements IDocument

        Dim txt As String = ""
        ''' <summary>
        ''' Nothing means the table is out of date; LineSegmentCollection rebuilds it on demand.
        ''' </summary>
        Dim lines As List(Of LineSegment)
        Dim undos As UndoStack

        Public Event FileDropped As FileDroppedHandler Implements IDocument.FileDropped
        Public Event DocumentChanged As DocumentEventHandler Implements IDocument.DocumentChanged

        Public Property HighlightingStrategy As IHighlightingStrategy = New DefaultHighlightingStrategy Implements IDocument.HighlightingStrategy
        Public Property TextEditorProperties As ITextEditorProperties = New DefaultTextEditorProperties Implements IDocument.TextEditorProperties

        Public Sub New()
            ' The stack holds this document so that Undo and Redo can call change directly.
            undos = New UndoStack(Me)
        End Sub

        Public ReadOnly Property UndoStack As UndoStack Implements IDocument.UndoStack
            Get
                Return undos
            End Get
        End Property

        ''' <summary>
        ''' Setting the whole text is a load: the undo history starts again.
        ''' </summary>
        Public Property TextContent As String Implements IDocument.TextContent
            Get
                Return txt
            End Get
            Set(ByVal value As String)
                ' A null text is stored as empty, so txt is never Nothing.
                If value Is Nothing Then value = ""
                Dim old As Integer = txt.Length
                txt = value
                lines = Nothing
                ' Offsets in the old steps would not match the new text, so both the undo and redo
                ' lists are emptied.
                undos.ClearAll()
                ' Reported as one replacement of the whole old text (offset 0, old length) by the
                ' new text.
                RaiseEvent DocumentChanged(Me, New DocumentEventArgs(0, old, value))
            End Set
        End Property

        Public ReadOnly Property TextLength As Integer Implements IDocument.TextLength
            Get
                Return txt.Length
            End Get
        End Property

        Public ReadOnly Property LineSegmentCollection As IList(Of LineSegment) Implements IDocument.LineSegmentCollection
            Get
                If lines Is Nothing Then lines = splitlines(txt)
                Return lines
            End Get
        End Property

        ' A line ends at \r\n, \n or \r; the text after the last break is one more line (maybe empty).
        Private Shared Function splitlines(ByVal t As String) As List(Of LineSegment)
            Dim ls As New List(Of LineSegment)
            Dim st As Integer = 0
            Dim i As Integer = 0
            While i < t.Length
                Dim c As Char = t(i)
                If c = vbCr OrElse c = vbLf Then
                    ' \r\n counts as one break two characters long; a \r or \n on its own is one
                    ' character.
                    Dim dl As Integer = If(c = vbCr AndAlso i + 1 < t.Length AndAlso t(i + 1) = vbLf, 2, 1)
                    ls.Add(New LineSegment(ls.Count, st, i - st, i - st + dl))
                    i += dl
                    st = i
                Else
                    i += 1
                End If
            End While
            ' This line is always added, so even an empty text has one line (0,0,0,0) and the list
            ' is never empty.
            ls.Add(New LineSegment(ls.Count, st, t.Length - st, t.Length - st))
            Return ls
        End Function

        Private Function lineat(ByVal offset As Integer) As LineSegment
            Dim ls As IList(Of LineSegment) = LineSegmentCollection
            Dim lo As Integer = 0
            Dim hi As Integer = ls.Count - 1
            While lo < hi
                ' Rounding the middle up lets lo = m make progress; the search ends on the last
                ' line whose Offset is not past offset.
                Dim m As Integer = (lo + hi + 1) \ 2
                If ls(m).Offset <= offset Then lo = m Else hi = m - 1
            End While
            Return ls(lo)
        End Function

        Public Function OffsetToPosition(ByVal offset As Integer) As TextLocation Implements IDocument.OffsetToPosition
            ' Offsets outside the text are clamped, so any offset past the end maps to the end of
            ' the last line.
            offset = Math.Max(0, Math.Min(offset, txt.Length))
            Dim ls As LineSegment = lineat(offset)
            Return New TextLocation(offset - ls.Offset, ls.LineNumber)
        End Function

        Public Function PositionToOffset(ByVal p As TextLocation) As Integer Implements IDocument.PositionToOffset
            Dim ls As IList(Of LineSegment) = LineSegmentCollection
            Dim l As Integer = Math.Max(0, Math.Min(p.Line, ls.Count - 1))
            Return ls(l).Offset + Math.Max(0, Math.Min(p.Column, ls(l).Length))
        End Function

        Public Function GetText(ByVal offset As Integer, ByVal length As Integer) As String Implements IDocument.GetText
            ' There is no clamping here: a range outside the text makes Substring throw
            ' ArgumentOutOfRangeException.
            Return txt.Substring(offset, length)
        End Function

        Public Sub Insert(ByVal offset As Integer, ByVal text As String) Implements IDocument.Insert
            ' Insert and Remove are Replace with an empty old or new part, so both are recorded in
            ' the undo history.
            Replace(offset, 0, text)
        End Sub

        Public Sub Remove(ByVal offset As Integer, ByVal length As Integer) Implements IDocument.Remove
            Replace(offset, length, "")
        End Sub

        Public Sub Replace(ByVal offset As Integer, ByVal length As Integer, ByVal text As String) Implements IDocument.Replace
            If text Is Nothing Then text = ""
            ' The history is written first because it reads the old text from txt before change
            ' overwrites it; a range outside the text throws here, before anything changes.
            undos.push(offset, txt.Substring(offset, length), text)
            change(offset, length, text)
        End Sub

        ' Changes the text without touching the undo history (used by Replace and by UndoStack).
        Friend Sub change(ByVal offset As Integer, ByVal length As Integer, ByVal text As String)
            ' Listeners get the event only after the text has changed and the line cache has been
            ' dropped.
            txt = txt.Substring(0, offset) & text & txt.Substring(offset + length)
            lines = Nothing
            RaiseEvent DocumentChanged(Me, New DocumentEventArgs(offset, length, text))
        End Sub

        Friend Sub OnFileDropped(ByVal sender As Object, ByVal e As DragEventArgs)
            RaiseEvent FileDropped(sender, e)
        End Sub
    End Class

    ''' <summary>
    ''' Undo and redo history of one document. Each step is a replacement at an offset; typing
    ''' character after character is kept as one step.
    ''' </summary>
    Public Class UndoStack
        ''' <summary>
        ''' One step: at offset, oldt was replaced by newt; undoing it puts oldt back over newt's
        ''' length.
        ''' </summary>
        Private Class op
            Public offset As Integer
            Public oldt, newt As String
        End Class

        Dim doc As DefaultDocument
        Dim undos As New List(Of op)
        ''' <summary>
        ''' Only Undo fills this list, and every new edit empties it.
        ''' </summary>
        Dim redos As New List(Of op)

        Friend Sub New(ByVal d As DefaultDocument)
            doc = d
        End Sub

        Public Sub ClearAll()
            undos.Clear()
            redos.Clear()
        End Sub

        Friend Sub push(ByVal offset As Integer, ByVal oldt As String, ByVal newt As String)
            ' Any new edit, even an empty one, ends the chance to redo.
            redos.Clear()
            ' Replacing nothing with nothing is not recorded as a step.
            If oldt = "" AndAlso newt = "" Then Return
            If undos.Count > 0 Then
                Dim l As op = undos(undos.Count - 1)
                ' one typed character straight after the previous typing
                If oldt = "" AndAlso l.oldt = "" AndAlso newt.Length = 1 AndAlso Not Char.IsWhiteSpace(newt(0)) AndAlso offset = l.offset + l.newt.Length Then
                    l.newt &= newt
                    Return
                End If
                ' one character deleted with backspace or delete next to the previous deletion
                If newt = "" AndAlso l.newt = "" AndAlso oldt.Length = 1 AndAlso l.oldt.Length > 0 Then
                    If offset + 1 = l.offset Then
                        l.offset = offset : l.oldt = oldt & l.oldt
                        Return
                    ElseIf offset = l.offset Then
                        l.oldt &= oldt
                        Return
                    End If
                End If
            End If
            ' Anything else starts a new step, a typed whitespace character included, so the words
            ' that follow a space join the space's step.
            undos.Add(New op With {.offset = offset, .oldt = oldt, .newt = newt})
        End Sub

        Public Sub Undo()
            If undos.Count = 0 Then Return
            Dim o As op = undos(undos.Count - 1)
            undos.RemoveAt(undos.Count - 1)
            redos.Add(o)
            ' Undo and Redo call change rather than Replace, so they never push a step or clear
            ' the redo list.
            doc.change(o.offset, o.newt.Length, o.oldt)
        End Sub

        Public Sub Redo()
            If redos.Count = 0 Then Return
            Dim o As op = redos(redos.Count - 1)
            redos.RemoveAt(redos.Count - 1)
            undos.Add(o)
            ' Redo applies the step forward again, replacing oldt's length at offset with newt.
            doc.change(o.offset, o.oldt.Length, o.newt)
        End Sub
    End Class
End Namespace
