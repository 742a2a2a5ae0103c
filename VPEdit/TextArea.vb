' The area where the text is edited. A multi-line TextBox does the typing, caret and mouse work;
' every change made in it is passed to the document, and every change of the document made
' through its methods (actions, undo, loading) is passed back to the box.
Imports VPEdit.TextEditor.Document

Namespace VPEdit.TextEditor

    ''' <summary>
    ''' A place in the text: Line and Column count from 0.
    ''' </summary>
    Public Structure TextLocation
        Public Line As Integer
        Public Column As Integer
        Public Sub New(ByVal _column As Integer, ByVal _line As Integer)
            Column = _column : Line = _line
        End Sub
    End Structure

    Public Class TextView
        ''' <summary>
        ''' The rectangle the text is drawn in, inside the text area.
        ''' </summary>
        Public Property DrawingPosition As Rectangle
    End Class

    Public Class Caret
        Dim area As TextArea

        Public Sub New(ByVal _area As TextArea)
            area = _area
        End Sub

        Public Property Offset As Integer
            Get
                Return area.box.SelectionStart
            End Get
            Set(ByVal value As Integer)
                area.box.Select(Math.Max(0, Math.Min(value, area.Document.TextLength)), 0)
            End Set
        End Property

        Public Property Position As TextLocation
            Get
                Return area.Document.OffsetToPosition(Offset)
            End Get
            Set(ByVal value As TextLocation)
                Offset = area.Document.PositionToOffset(value)
            End Set
        End Property

        Public ReadOnly Property Line As Integer
            Get
                Return Position.Line
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return Position.Column
            End Get
        End Property

        ''' <summary>
        ''' Keeps the caret inside the text and scrolls it into view.
        ''' </summary>
        Public Sub UpdateCaretPosition()
            If area.box.SelectionStart > area.Document.TextLength Then Offset = area.Document.TextLength
            area.box.ScrollToCaret()
        End Sub
    End Class

    Public Class TextArea
        Inherits Control

        Friend WithEvents box As New TextBox
        Dim doc As IDocument
        Dim syncing As Boolean
        Dim _mother As TextAreaControl
        Dim _caret As Caret
        Dim _sel As SelectionManager
        Dim _view As New TextView

        Public Property AutoClearSelection As Boolean = True

        Public Sub New(ByVal mother As TextAreaControl)
            _mother = mother
            _caret = New Caret(Me)
            _sel = New SelectionManager(Me)
            With box
                .Multiline = True
                .AutoSize = False
                .AcceptsTab = True
                .AcceptsReturn = True
                .WordWrap = False
                .ScrollBars = ScrollBars.Both
                .HideSelection = False
                .AllowDrop = True
                .Dock = DockStyle.Fill
            End With
            Controls.Add(box)
        End Sub

        Public ReadOnly Property MotherTextAreaControl As TextAreaControl
            Get
                Return _mother
            End Get
        End Property

        Public ReadOnly Property Caret As Caret
            Get
                Return _caret
            End Get
        End Property

        Public ReadOnly Property SelectionManager As SelectionManager
            Get
                Return _sel
            End Get
        End Property

        Public ReadOnly Property TextView As TextView
            Get
                Return _view
            End Get
        End Property

        Public Property Document As IDocument
            Get
                Return doc
            End Get
            Set(ByVal value As IDocument)
                If doc IsNot Nothing Then RemoveHandler doc.DocumentChanged, AddressOf docchanged
                doc = value
                AddHandler doc.DocumentChanged, AddressOf docchanged
                syncing = True
                box.Text = doc.TextContent
                box.Select(0, 0)
                syncing = False
            End Set
        End Property

        ''' <summary>
        ''' The length of the selection. Mono's TextBox gives a SelectionLength that counts each
        ''' line break inside the selection once more when the text has \r\n, so the selected text
        ''' is measured instead.
        ''' </summary>
        Friend ReadOnly Property sellength As Integer
            Get
                Return box.SelectedText.Length
            End Get
        End Property

        Friend ReadOnly Property lineheight As Integer
            Get
                Return Math.Max(1, box.Font.Height)
            End Get
        End Property

        Friend ReadOnly Property firstline As Integer
            Get
                ' how far the first character is moved up by scrolling (Mono gives the distance
                ' with the sign turned, hence Abs)
                Return (Math.Abs(box.GetPositionFromCharIndex(0).Y) + lineheight \ 2) \ lineheight
            End Get
        End Property

        ''' <summary>
        ''' The top left corner of the shown part of the text, in pixels from the top of the text.
        ''' </summary>
        Public ReadOnly Property VirtualTop As Point
            Get
                Return New Point(0, firstline * lineheight)
            End Get
        End Property

        ''' <summary>
        ''' Scrolls so that line l is the first one shown. The selection is kept.
        ''' </summary>
        Friend Sub scrolltop(ByVal l As Integer)
            Dim ls As IList(Of LineSegment) = doc.LineSegmentCollection
            l = Math.Max(0, Math.Min(l, ls.Count - 1))
            Dim ss As Integer = box.SelectionStart
            Dim sl As Integer = sellength
            box.Select(box.TextLength, 0)
            box.ScrollToCaret()
            box.Select(ls(l).Offset, 0)
            box.ScrollToCaret()
            box.Select(ss, sl)
        End Sub

        Friend ReadOnly Property visiblelines As Integer
            Get
                Return Math.Max(1, box.ClientSize.Height \ lineheight)
            End Get
        End Property

        ' A change typed in the box: the part between the unchanged start and end goes to the document.
        Private Sub box_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles box.TextChanged
            If syncing OrElse doc Is Nothing Then Return
            Dim nt As String = box.Text
            Dim ot As String = doc.TextContent
            Dim p As Integer = 0
            Dim m As Integer = Math.Min(nt.Length, ot.Length)
            While p < m AndAlso nt(p) = ot(p)
                p += 1
            End While
            Dim s As Integer = 0
            While s < m - p AndAlso nt(nt.Length - 1 - s) = ot(ot.Length - 1 - s)
                s += 1
            End While
            syncing = True
            Try
                doc.Replace(p, ot.Length - p - s, nt.Substring(p, nt.Length - p - s))
            Finally
                syncing = False
            End Try
        End Sub

        ' A change made through the document: the box gets the document's text and the caret goes
        ' after the new text. (Mono's box, given a change by SelectedText beside a line break of
        ' another kind, as after an Enter typed into a \r\n text, leaves rows on the screen that its
        ' text no longer holds.)
        Private Sub docchanged(ByVal sender As Object, ByVal e As DocumentEventArgs)
            If syncing Then Return
            syncing = True
            Try
                box.Text = doc.TextContent
                box.Select(Math.Min(e.Offset + e.Text.Length, box.TextLength), 0)
            Finally
                syncing = False
            End Try
        End Sub

        Private Sub box_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles box.DragEnter
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
        End Sub

        Private Sub box_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles box.DragDrop
            If TypeOf doc Is DefaultDocument AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
                DirectCast(doc, DefaultDocument).OnFileDropped(Me, e)
            End If
        End Sub

        Private Sub box_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles box.Resize
            _view.DrawingPosition = box.ClientRectangle
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            box.Focus()
        End Sub

        ' The box fills the area (docking alone leaves it one line high under Mono after a font change).
        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            box.Bounds = ClientRectangle
        End Sub
    End Class

    Public Class TextAreaControl
        Inherits Panel

        Dim _area As TextArea

        Public Sub New()
            _area = New TextArea(Me)
            _area.Dock = DockStyle.Fill
            Controls.Add(_area)
        End Sub

        Public ReadOnly Property TextArea As TextArea
            Get
                Return _area
            End Get
        End Property

        Public ReadOnly Property SelectionManager As SelectionManager
            Get
                Return _area.SelectionManager
            End Get
        End Property

        Public ReadOnly Property Caret As Caret
            Get
                Return _area.Caret
            End Get
        End Property

        Public Sub ScrollToCaret()
            _area.box.ScrollToCaret()
        End Sub

        ''' <summary>
        ''' Shows the line in the middle of the view, unless it is already shown at least
        ''' treshold lines away from the top and bottom edges.
        ''' </summary>
        Public Sub CenterViewOn(ByVal line As Integer, ByVal treshold As Integer)
            Dim f As Integer = _area.firstline
            Dim n As Integer = _area.visiblelines
            If line >= f + treshold AndAlso line < f + n - treshold Then Return
            _area.scrolltop(line - n \ 2)
        End Sub

        ''' <summary>
        ''' Scrolls to a value read from TextArea.VirtualTop.Y.
        ''' </summary>
        Public Sub SetVScroll(ByVal v As Integer)
            _area.scrolltop(v \ _area.lineheight)
        End Sub
    End Class
End Namespace
