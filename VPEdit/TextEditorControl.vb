' The plain-text code editor control. It shows one document at a time in its text area; the
' document can be swapped (changeDoc) so one control serves several files.
Imports VPEdit.TextEditor.Document

Namespace VPEdit.TextEditor

    Public Class TextEditorControl
        Inherits UserControl

        Dim WithEvents _areactl As New TextAreaControl
        Dim doc As IDocument
        Dim props As ITextEditorProperties = New DefaultTextEditorProperties

        ''' <summary>
        ''' There is no icon bar in this editor; the setting is only kept.
        ''' </summary>
        Public Property IsIconBarVisible As Boolean

        Public Sub New()
            _areactl.Dock = DockStyle.Fill
            Controls.Add(_areactl)
            changeDoc(New DocumentFactory().CreateDocument())
        End Sub

        Public ReadOnly Property ActiveTextAreaControl As TextAreaControl
            Get
                Return _areactl
            End Get
        End Property

        Public ReadOnly Property TextEditorProperties As ITextEditorProperties
            Get
                Return props
            End Get
        End Property

        Public Property Document As IDocument
            Get
                Return doc
            End Get
            Set(ByVal value As IDocument)
                changeDoc(value)
            End Set
        End Property

        ''' <summary>
        ''' Shows another document. Its text is not a change, so TextChanged is not raised.
        ''' </summary>
        Public Sub changeDoc(ByVal d As IDocument)
            If doc IsNot Nothing Then RemoveHandler doc.DocumentChanged, AddressOf docchanged
            doc = d
            doc.TextEditorProperties = props
            _areactl.TextArea.Document = d
            AddHandler doc.DocumentChanged, AddressOf docchanged
        End Sub

        Private Sub docchanged(ByVal sender As Object, ByVal e As DocumentEventArgs)
            OnTextChanged(EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' The whole text of the document shown. Setting it loads new text and starts the undo
        ''' history again.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                Return doc.TextContent
            End Get
            Set(ByVal value As String)
                doc.TextContent = value
            End Set
        End Property

        Public Sub BeginUpdate()
            SuspendLayout()
        End Sub

        Public Sub EndUpdate()
            ResumeLayout()
            Invalidate(True)
        End Sub

        ' The area fills the control, as the box fills the area: the docking can keep the size the
        ' control had when its layout began (under Mono, the 200x100 of a new tab page), and a
        ' window-position message handled after the last layout can give the area that size back.
        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            _areactl.Bounds = ClientRectangle
        End Sub

        Private Sub areaResized() Handles _areactl.Resize
            If _areactl.Bounds <> ClientRectangle Then _areactl.Bounds = ClientRectangle
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            _areactl.TextArea.box.Focus()
        End Sub

        ''' <summary>
        ''' Draws the text as it stands in the control, in the control's font, onto g (already
        ''' moved to the control's place): a white box of the control's size with a border, and
        ''' the lines from the top, y going down one line height per line. With clip set, lines
        ''' below the control's height are left out; none is drawn below r.
        ''' </summary>
        Public Sub PrintToGraph(ByVal g As Graphics, ByVal r As Rectangle, ByRef y As Single, ByVal clip As Boolean)
            Dim lh As Single = Font.GetHeight(g)
            g.FillRectangle(Brushes.White, 0, 0, Width, Height)
            g.DrawRectangle(Pens.Gray, 0, 0, Width - 1, Height - 1)
            Dim t As String = doc.TextContent
            For Each ls As LineSegment In doc.LineSegmentCollection
                If y + lh > r.Bottom Then Exit For
                If clip AndAlso y + lh > Height Then Exit For
                g.DrawString(t.Substring(ls.Offset, ls.Length).Replace(vbTab, "    "), Font, Brushes.Black, 2, y)
                y += lh
            Next
        End Sub
    End Class
End Namespace
