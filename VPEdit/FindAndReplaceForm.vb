' A small Find / Replace dialog for a TextEditorControl: find next (or previous), replace the
' found text, replace all. Closing it only hides it, so the same dialog is shown again.
Imports VPEdit.TextEditor.Document

Namespace VPEdit.TextEditor

    Public Class FindAndReplaceForm
        Inherits Form

        ''' <summary>
        ''' Set by ShowFor; until then every command returns at once.
        ''' </summary>
        Dim editor As TextEditorControl
        Dim lookbox As New TextBox
        Dim replbox As New TextBox
        Dim repllabel As New Label
        Dim casebox As New CheckBox
        Dim findbtn As New Button
        Dim prevbtn As New Button
        Dim replbtn As New Button
        Dim allbtn As New Button
        Dim closebtn As New Button

        Public Sub New()
            Text = "Find"
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ShowInTaskbar = False
            ' Fixed pixel layout; the replace label, box and buttons are hidden in find-only mode.
            ClientSize = New Size(420, 130)
            Dim l1 As New Label With {.Text = "Find what:", .Location = New Point(8, 12), .AutoSize = True}
            lookbox.SetBounds(100, 8, 210, 22)
            repllabel.Text = "Replace with:"
            repllabel.Location = New Point(8, 42)
            repllabel.AutoSize = True
            replbox.SetBounds(100, 38, 210, 22)
            casebox.Text = "Match case"
            casebox.SetBounds(100, 70, 150, 22)
            findbtn.Text = "Find next"
            findbtn.SetBounds(320, 6, 92, 24)
            prevbtn.Text = "Find previous"
            prevbtn.SetBounds(320, 34, 92, 24)
            replbtn.Text = "Replace"
            replbtn.SetBounds(320, 62, 92, 24)
            allbtn.Text = "Replace all"
            allbtn.SetBounds(320, 90, 92, 24)
            closebtn.Text = "Close"
            closebtn.SetBounds(8, 98, 80, 24)
            Controls.AddRange(New Control() {l1, lookbox, repllabel, replbox, casebox, findbtn, prevbtn, replbtn, allbtn, closebtn})
            ' Enter runs Find next, and Escape hides the dialog just as the Close button does.
            AcceptButton = findbtn
            CancelButton = closebtn
            ' Both find buttons show a message box when nothing is found; a caller that passes an
            ' empty message gets no box.
            AddHandler findbtn.Click, Sub() FindNext(False, False, "Search text not found.")
            AddHandler prevbtn.Click, Sub() FindNext(False, True, "Search text not found.")
            AddHandler replbtn.Click, Sub() replaceone()
            AddHandler allbtn.Click, Sub() replaceall()
            AddHandler closebtn.Click, Sub() Hide()
        End Sub

        Public Property LookFor As String
            Get
                Return lookbox.Text
            End Get
            Set(ByVal value As String)
                lookbox.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Shows the dialog for an editor, with the replace part or without it. A selection of
        ''' one line becomes the text looked for.
        ''' </summary>
        Public Sub ShowFor(ByVal owner As Form, ByVal _editor As TextEditorControl, ByVal replaceMode As Boolean)
            editor = _editor
            Dim sm As SelectionManager = editor.ActiveTextAreaControl.SelectionManager
            If sm.HasSomethingSelected Then
                Dim st As String = sm.SelectedText
                ' A selection spanning more than one line is ignored, so the previous search text
                ' stays.
                If st.IndexOf(vbLf) < 0 AndAlso st.IndexOf(vbCr) < 0 Then LookFor = st
            End If
            Text = If(replaceMode, "Find and replace", "Find")
            repllabel.Visible = replaceMode
            replbox.Visible = replaceMode
            replbtn.Visible = replaceMode
            allbtn.Visible = replaceMode
            If Not Visible Then
                ' The owner is set only while the dialog is hidden, and never to the dialog
                ' itself; an owned form stays above its owner window.
                If owner IsNot Nothing AndAlso owner IsNot Me Then Me.Owner = owner
                Show()
            End If
            Activate()
            lookbox.SelectAll()
            lookbox.Focus()
        End Sub

        Private ReadOnly Property comparison As StringComparison
            Get
                ' Both choices compare ordinally, without culture rules; leaving the box unchecked
                ' only makes the match ignore case.
                Return If(casebox.Checked, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        ''' <summary>
        ''' Selects the next place of LookFor after the selection (or before it when searching
        ''' backward), going round the end of the text. Returns whether it was found; if not,
        ''' messageIfNotFound is shown when it is not empty.
        ''' </summary>
        Public Function FindNext(ByVal viaF3 As Boolean, ByVal searchBackward As Boolean, ByVal messageIfNotFound As String) As Boolean
            If editor Is Nothing OrElse LookFor = "" Then Return False
            Dim area As TextArea = editor.ActiveTextAreaControl.TextArea
            Dim t As String = area.Document.TextContent
            Dim sm As SelectionManager = area.SelectionManager
            ' The search starts from the caret offset plus the selection length, not from where
            ' the selection starts.
            Dim s As Integer = area.Caret.Offset
            Dim l As Integer = If(sm.HasSomethingSelected, sm.SelectionCollection(0).Length, 0)
            Dim f As Integer
            If searchBackward Then
                ' LastIndexOf with start s-1 and count s looks only at characters 0 to s-1, so the
                ' match must end before the caret; with the caret at 10, characters 0 to 9 are
                ' searched. If nothing is found, the whole text is searched from its end, which
                ' requires a non-empty text.
                f = If(s > 0, t.LastIndexOf(LookFor, s - 1, s, comparison), -1)
                If f < 0 AndAlso t.Length > 0 Then f = t.LastIndexOf(LookFor, t.Length - 1, t.Length, comparison)
            Else
                ' Skipping the selection length keeps an already selected match from being found
                ' again; if nothing lies ahead, the search wraps to the start.
                f = t.IndexOf(LookFor, Math.Min(s + l, t.Length), comparison)
                If f < 0 Then f = t.IndexOf(LookFor, 0, comparison)
            End If
            If f < 0 Then
                ' An empty message suppresses the box; the caller still gets False.
                If messageIfNotFound > "" Then MessageBox.Show(messageIfNotFound, "Find")
                Return False
            End If
            ' Offsets are turned into line and column positions for the selection manager.
            sm.SetSelection(area.Document.OffsetToPosition(f), area.Document.OffsetToPosition(f + LookFor.Length))
            editor.ActiveTextAreaControl.ScrollToCaret()
            Return True
        End Function

        ' Replaces the selection when it is the text looked for, then finds the next place.
        Private Sub replaceone()
            If editor Is Nothing OrElse LookFor = "" Then Return
            Dim area As TextArea = editor.ActiveTextAreaControl.TextArea
            Dim sm As SelectionManager = area.SelectionManager
            ' Only a selection equal to LookFor under the current case rule is replaced, so the
            ' first click just finds the next place.
            If sm.HasSomethingSelected AndAlso String.Equals(sm.SelectedText, LookFor, comparison) Then
                Dim s As ISelection = sm.SelectionCollection(0)
                area.Document.Replace(s.Offset, s.Length, replbox.Text)
            End If
            ' The next match is searched for even when nothing was replaced.
            FindNext(False, False, "Search text not found.")
        End Sub

        ' Replaces every place in one change, so one undo brings them all back.
        Private Sub replaceall()
            If editor Is Nothing OrElse LookFor = "" Then Return
            Dim d As IDocument = editor.Document
            Dim t As String = d.TextContent
            Dim sb As New System.Text.StringBuilder
            Dim p As Integer = 0
            Dim n As Integer = 0
            Dim f As Integer = t.IndexOf(LookFor, 0, comparison)
            While f >= 0
                ' Text between matches is copied unchanged, and the search resumes after each
                ' match, so matches never overlap and inserted text is never searched; "aaa" with
                ' "aa" replaced by "b" gives "ba".
                sb.Append(t, p, f - p).Append(replbox.Text)
                p = f + LookFor.Length
                n += 1
                f = t.IndexOf(LookFor, p, comparison)
            End While
            ' With no match the document is left untouched, so no undo step is recorded; the count
            ' 0 is still shown.
            If n > 0 Then
                sb.Append(t, p, t.Length - p)
                d.Replace(0, t.Length, sb.ToString)
            End If
            MessageBox.Show(String.Format("{0} replaced.", n), "Replace all")
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            ' Only a close by the user is turned into hiding; for any other reason, such as the
            ' application exiting, the form really closes.
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Hide()
            End If
            MyBase.OnFormClosing(e)
        End Sub
    End Class
End Namespace
