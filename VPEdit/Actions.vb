' Editing commands run on a text area: clipboard, delete, undo and redo.
Imports VPEdit.TextEditor.Document

Namespace VPEdit.TextEditor.Actions

    Public Interface IEditAction
        Sub Execute(ByVal textArea As TextArea)
    End Interface

    Public Class Copy
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            ' With nothing selected, the clipboard keeps its old text.
            If textArea.SelectionManager.HasSomethingSelected Then
                Clipboard.SetText(textArea.SelectionManager.SelectedText)
            End If
        End Sub
    End Class

    Public Class Cut
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            If textArea.SelectionManager.HasSomethingSelected Then
                ' The text is copied before it is removed, while it can still be read from the
                ' selection.
                Clipboard.SetText(textArea.SelectionManager.SelectedText)
                textArea.SelectionManager.RemoveSelectedText()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Removes the selection, or else the character after the caret (a line break as a whole).
    ''' </summary>
    Public Class Delete
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            If textArea.SelectionManager.HasSomethingSelected Then
                textArea.SelectionManager.RemoveSelectedText()
                Return
            End If
            Dim d As IDocument = textArea.Document
            Dim o As Integer = textArea.Caret.Offset
            ' At or past the end of the text there is nothing to delete.
            If o >= d.TextLength Then Return
            Dim n As Integer = 1
            ' A \r\n pair is removed together, so the caret never ends up between its two halves;
            ' a lone \r or \n counts as one character.
            If d.GetText(o, 1) = vbCr AndAlso o + 1 < d.TextLength AndAlso d.GetText(o + 1, 1) = vbLf Then n = 2
            ' Going through Remove records the step, so single-character deletions at the same
            ' place merge into one undo step.
            d.Remove(o, n)
        End Sub
    End Class

    ''' <summary>
    ''' Puts the clipboard text in place of the selection, or at the caret.
    ''' </summary>
    Public Class Paste
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            If Not Clipboard.ContainsText() Then Return
            Dim t As String = Clipboard.GetText()
            Dim sm As SelectionManager = textArea.SelectionManager
            If sm.HasSomethingSelected Then
                ' Only the first selection is replaced, and removal plus insertion form a single
                ' undo step.
                Dim s As ISelection = sm.SelectionCollection(0)
                textArea.Document.Replace(s.Offset, s.Length, t)
            Else
                ' With no selection the text goes in at the caret offset, also as one recorded
                ' step.
                textArea.Document.Insert(textArea.Caret.Offset, t)
            End If
        End Sub
    End Class

    Public Class Undo
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            ' Does nothing when there is no history; an undone step moves to the redo list.
            textArea.Document.UndoStack.Undo()
        End Sub
    End Class

    Public Class Redo
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            textArea.Document.UndoStack.Redo()
        End Sub
    End Class
End Namespace
