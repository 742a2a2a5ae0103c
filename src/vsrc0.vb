' A tabbed source editor form in which one text editor control is reparented into whichever tab is
' selected. Each tab's Tag holds a docD with that tab's document, path, title, extension, change
' flag, scroll position and selection. Files open through selectFile, which reuses a tab already
' showing the same path or builds a new one via newtab and init. tabchange saves the outgoing
' tab's view state, sets curdoc (the docD most handlers act on) and restores the incoming one.
' File dialogs are polled with DoEvents until done, while save and replace prompts answer later
' through MessageBox2 callbacks (doclose, doselect).
Imports System.Text.RegularExpressions
Imports vpwidget
Imports vplib
Public Class vsrc0
    ''' <summary>
    ''' The single editor control shared by every tab; New also assigns it to editor and meditor, so
    ''' all three fields refer to the same instance.
    ''' </summary>
    Public np As VPEdit.TextEditor.TextEditorControl
    Dim editor As VPEdit.TextEditor.TextEditorControl
    Dim meditor As VPEdit.TextEditor.TextEditorControl
    Private _findForm As VPEdit.TextEditor.FindAndReplaceForm
    ''' <summary>
    ''' docD of the selected tab, set by tabchange; many members dereference it directly, so
    ''' tabchange must have run for a tab first.
    ''' </summary>
    Dim curdoc As docD
    Dim fn As String
    Dim oldtab As TabPage
    ''' <summary>
    ''' Carries the path from selectFile to the doselect callback, which runs after the user answers
    ''' the prompt.
    ''' </summary>
    Dim curfn As String
    ''' <summary>
    ''' Dispatches menu command names. Cut and Copy do nothing without a selection, unknown names
    ''' fall through, and every path returns True.
    ''' </summary>
    Public Function docmd(ByVal t As String) As Boolean
        mm.incmd = False
        Select Case t
            Case "Cut"
                If HaveSelection() Then
                    DoEditAction(New VPEdit.TextEditor.Actions.Cut())
                End If
            Case "Copy"
                If HaveSelection() Then
                    DoEditAction(New VPEdit.TextEditor.Actions.Copy())
                End If
            Case "Delete"
                DoEditAction(New VPEdit.TextEditor.Actions.Delete())
            Case "Paste"
                DoEditAction(New VPEdit.TextEditor.Actions.Paste())
            Case "Undo"
                DoEditAction(New VPEdit.TextEditor.Actions.Undo())
            Case "Redo"
                DoEditAction(New VPEdit.TextEditor.Actions.Redo())
            Case "Select All"
                ' Selects from offset 0 through the full text length, converting offsets to
                ' line/column positions.
                np.ActiveTextAreaControl.SelectionManager.SetSelection(offtoloc(0), offtoloc(np.Document.TextContent.Length))
                Return True
            Case "Find"
                _findForm.ShowFor(mm, editor, False)
            Case "New"
                selectFile("", "New", False)
            Case "Save"
                SaveToolStripMenuItem_Click(Nothing, Nothing)
            Case "Save As"
                SaveAsToolStripMenuItem_Click(Nothing, Nothing)
            Case "Open"
                OpenToolStripMenuItem_Click(Nothing, Nothing)
            Case "Close"
                CloseToolStripMenuItem_Click(Nothing, Nothing)
            Case Else
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Creates the form on first use, then opens the file with frc True, so a tab already showing
    ''' it reloads from disk without a prompt.
    ''' </summary>
    Public Shared Sub viewcode(ByVal _fn As String, ByVal tit As String, ByVal del As Boolean)
        If mm.vs Is Nothing Then mm.vs = New vsrc0
        mm.showtxt()
        mm.vs.selectFile(_fn, tit, True)
        ' Set after selectFile, whose parameter of the same name shadows this field inside it.
        mm.vs.fn = If(del, _fn, "")
        ' Called directly so the editor is attached to the selected tab even if the selection did
        ' not change.
        mm.vs.tabchange(Nothing, Nothing)
    End Sub

    Public Function txt() As String
        Return np.Document.TextContent
    End Function

    ''' <summary>
    ''' Selects line l, counted from 1 as compilers count them.
    ''' </summary>
    Public Sub goline(ByVal l As Integer)
        ' The collection is zero based, so goline(1) selects the first line.
        Dim ls = np.Document.LineSegmentCollection(l - 1)
        np.ActiveTextAreaControl.SelectionManager.SetSelection(offtoloc(ls.Offset), offtoloc(ls.Offset + ls.Length))
        np.ActiveTextAreaControl.ScrollToCaret()
    End Sub

    Public Sub gofunc(ByVal l As String)
        Dim ln As String
        ' Group 2 is the name after the last dot, up to a space or parenthesis: "obj.start(1)"
        ' yields "start", because greedy backtracking stops where "(" follows. Without such a
        ' character, the second pattern takes the rest, so "obj.start" also yields "start".
        Dim m As Match = Regex.Match(l, "(.*)\.(.+)[ \(]")
        If Not m.Success Then m = Regex.Match(l, "(.*)\.(.+)")
        If Not m.Success Then Return
        l = "pub " & m.Groups(2).Value.ToLower
        Dim ase As String = np.Document.TextContent
        For Each ls In np.Document.LineSegmentCollection
            ' Skips lines too close to the end of the text for the prefix to fit, so Substring
            ' cannot run past the string.
            If ls.Offset + l.Length > ase.Length Then Continue For
            ln = ase.Substring(ls.Offset, l.Length)
            ' The comparison ignores case and only looks at the start of the line; the first
            ' matching line wins.
            If ln.StartsWith(l, StringComparison.InvariantCultureIgnoreCase) Then
                np.ActiveTextAreaControl.SelectionManager.SetSelection(offtoloc(ls.Offset), offtoloc(ls.Offset + ls.Length))
                np.ActiveTextAreaControl.TextArea.MotherTextAreaControl.CenterViewOn(ls.LineNumber, 2)
                Return
            End If
        Next
    End Sub


    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        np = New VPEdit.TextEditor.TextEditorControl
        With np
            .Font = New Font("parallax2", 12)
            .IsIconBarVisible = False
            .TextEditorProperties.ShowVerticalRuler = False
            _findForm = New VPEdit.TextEditor.FindAndReplaceForm
            AddHandler .TextChanged, AddressOf sechanged
        End With
        editor = np
        meditor = np
    End Sub

    Private Sub sechanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only the first edit after a load or save flips the flag and appends "*" to the tab
        ' title.
        If curdoc.unchanged Then
            curdoc.unchanged = False
            edittabs.SelectedTab.Text = curdoc.title & "*"
        End If
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Using hf As New vplib.hfile
            hf.mdir = extd.userdir
            extd.mainform.showdialog2(hf)
            hf.loaded = True
            ' The dialog finishes asynchronously, so this loop keeps the UI pumping until it sets
            ' done; an empty fname means nothing was chosen.
            While Not hf.done
                Application.DoEvents()
            End While
            If hf.fname > "" Then selectFile(hf.fname, "", False)
        End Using
    End Sub

    Public Sub selectFile(ByVal fn As String, ByVal tit As String, Optional ByVal frc As Boolean = False)
        'first lets see if this tab has been opened already
        Dim tp As TabPage
        If fn > "" Then
            For Each tp In edittabs.TabPages
                If tp.Tag Is Nothing Then Continue For
                Dim dd As docD = tp.Tag
                If dd.file = fn Then
                    ' Changing the selected tab raises SelectedIndexChanged, so tabchange has made
                    ' curdoc this tab's docD before gett reloads into it.
                    edittabs.SelectedTab = tp
                    extd.doevent()
                    ' A clean or forced tab is reloaded from disk silently; an edited one asks
                    ' first and reloads in doselect only on Yes.
                    If dd.unchanged Or frc Then
                        tp.Text = gett(fn, curdoc)
                        Return
                    Else
                        curfn = fn
                        MessageBox2.Show(String.Format("Replace contents in editor with those from file?"), "Replace?", MessageBoxButtons.YesNo, AddressOf doselect)
                        Return
                    End If
                End If
            Next
        End If
        ' Reached for an empty path or when no open tab has this path.
        newtab(fn, tit)
    End Sub

    Private Sub doselect(ByVal v As DialogResult)
        If v = Windows.Forms.DialogResult.Yes Then
            edittabs.SelectedTab.Text = gett(curfn, curdoc)
        End If
    End Sub

    Public Sub newtab(ByVal fn As String, ByVal tit As String)
        Dim tp As New TabPage
        ' A missing or nonexistent path gives an empty "Untitled" .spin tab, ignoring tit.
        If fn Is Nothing OrElse Not IO.File.Exists(fn) Then
            init(tp, "", "Untitled", ".spin")
        Else
            Dim dd As docD = init(tp, fn, If(tit = "", IO.Path.GetFileName(fn), tit), IO.Path.GetExtension(fn).ToLower)
            ' With no explicit title, changeT lets the title follow the file name chosen at the
            ' next save.
            If tit = "" Then dd.changeT = True
        End If
        edittabs.TabPages.Add(tp)
        ' Selecting the new tab triggers tabchange, which moves the editor onto it.
        edittabs.SelectedTab = tp
    End Sub

    ' The file's text; the encoding is taken from its byte order mark (UTF-8 when it has none).
    Private Function gettext(ByVal fn As String) As String
        Return System.IO.File.ReadAllText(fn)
    End Function
    Private Function gett(ByVal fn As String, ByVal newd As docD) As String
        ' Detached while loading so setting np.Text does not reach sechanged and mark the document
        ' edited.
        RemoveHandler np.TextChanged, AddressOf sechanged
        ' With an empty path the text is left as it is and no timestamp is read, but the document
        ' is still marked unchanged below.
        If fn > "" Then
            np.Text = gettext(fn)
            updatetime(newd)
        End If
        AddHandler np.TextChanged, AddressOf sechanged
        newd.unchanged = True
        Return newd.title
    End Function

    Private Function init(ByVal tp As TabPage, ByVal fn As String, ByVal title As String, ByVal ext As String) As docD
        Dim dd As New docD(fn, title, ext)
        ' The editor is switched to the new document before gett, so the loaded text goes into
        ' this tab's document.
        np.Document = dd.doc
        np.Document.HighlightingStrategy = VPEdit.TextEditor.Document.HighlightingStrategyFactory.CreateHighlightingStrategyForFile(fn)
        tp.Text = gett(fn, dd)
        tp.Tag = dd
        AddHandler np.Document.FileDropped, AddressOf dropfile
        Return dd
    End Function

    Private Sub updatetime(ByVal tdoc As docD)
        Dim fi As New IO.FileInfo(tdoc.file)
        ' Stores the file's last write time as text after each load and save.
        tdoc.dat = fi.LastWriteTime.ToString
    End Sub

    Private Sub dropfile(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Each dropped path goes through selectFile, so files already open reuse their tabs.
        Dim s() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        Dim sf As String
        For Each sf In s
            selectFile(sf, "", False)
        Next
    End Sub

    Public Function getfilter() As String
        Dim ase As String = ".c,.h,.side,.spin,.12b,.pbas,.bs2"
        Dim la As String() = ase.Split(New Char() {","c})
        ' Entries are split on ":" because "|" appears inside each entry; they are re-joined with
        ' "|" at the end. The order matches la, so for ".spin" idx is 3, giving Spin, then the
        ' other six, then All.
        Dim aa As String() = "C Source(*.c;*.cpp)|*.c;*.cpp:Header(*.h)|*.h:Project(*.side)|*.side:Spin Source(*.spin)|*.spin:12Block Source(*.12b)|*.12b:PropBasic Source(*.pbas)|*.pbas:BS2 Source(*.bs2)|*.bs2".Split(New Char() {":"c})
        Dim as2 As New List(Of String)
        ' IndexOf returns -1 for an unknown extension (and .cpp, which shares the C filter), and
        ' Math.Max turns that into 0. The matching filter is listed first so the dialog opens on it.
        Dim idx As Integer = Math.Max(0, Array.IndexOf(la, curdoc.ext))
        Dim xs As Integer
        as2.Add(aa(idx))
        For xs = 0 To aa.Length - 1
            If xs <> idx Then as2.Add(aa(xs))
        Next
        as2.Add("All(*.*)|*.*")
        Return joinc(as2, "|")
    End Function


    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsToolStripMenuItem.Click
        ' Clearing the path makes the save handler show the file dialog.
        curdoc.file = ""
        SaveToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        Dim fn As String = curdoc.file
        If fn = "" Then
            Using hf As New vplib.hfile
                hf.filter = getfilter()
                hf.mdir = extd.userdir
                hf.Text = "Save File"
                extd.mainform.showdialog2(hf)
                hf.loaded = True
                While Not hf.done
                    Application.DoEvents()
                End While
                fn = hf.fname
                If fn = "" Then Return
            End Using
        End If
        curdoc.file = fn
        curdoc.ext = IO.Path.GetExtension(fn).ToLower
        curdoc.title = If(curdoc.changeT, IO.Path.GetFileName(fn), curdoc.title)
        np.Document.HighlightingStrategy = VPEdit.TextEditor.Document.HighlightingStrategyFactory.CreateHighlightingStrategyForFile(fn)
        Try
            Dim sw As IO.StreamWriter
            ' .spin files are written as UTF-16 (Encoding.Unicode), which writes a byte order mark
            ' that gettext uses when reading back; other extensions use code page 1252.
            Select Case curdoc.ext
                Case ".spin"
                    sw = New IO.StreamWriter(fn, False, System.Text.Encoding.Unicode)
                Case Else
                    sw = New IO.StreamWriter(fn, False, System.Text.Encoding.GetEncoding(1252))
            End Select
            sw.Write(np.Text)
            sw.Close()
            ' Timestamp, tab title and the clean flag are updated only after a successful write;
            ' on an exception the message is shown and the tab stays marked edited.
            updatetime(curdoc)
            edittabs.SelectedTab.Text = curdoc.title
            curdoc.unchanged = True
        Catch ex As Exception
            extd.msg("Problem saving the file, try again?", ex.Message)
        End Try
    End Sub


    Private Sub FindNextToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindNextToolStripMenuItem.Click
        _findForm.FindNext(True, False, String.Format("Search text «{0}» not found.", _findForm.LookFor))
    End Sub

    Private Function HaveSelection() As Boolean
        Return np.ActiveTextAreaControl.TextArea.SelectionManager.HasSomethingSelected
    End Function

    ''' <summary>
    ''' Runs an editor action with repainting batched between BeginUpdate and EndUpdate and the
    ''' document locked. Finally restores repainting and the caret even if the action throws.
    ''' </summary>
    Private Sub DoEditAction(ByVal action As VPEdit.TextEditor.Actions.IEditAction)
        Dim ta = np
        If ta Is Nothing OrElse action Is Nothing Then Return
        Dim area = ta.ActiveTextAreaControl.TextArea
        ta.BeginUpdate()
        Try
            SyncLock ta.Document
                action.Execute(area)
                ' Clears the selection left by the action only when auto-clear is on and selection
                ' mode is Normal.
                If area.SelectionManager.HasSomethingSelected AndAlso area.AutoClearSelection AndAlso area.Document.TextEditorProperties.DocumentSelectionMode = VPEdit.TextEditor.Document.DocumentSelectionMode.Normal Then
                    area.SelectionManager.ClearSelection()
                End If
            End SyncLock
        Finally
            ta.EndUpdate()
            area.Caret.UpdateCaretPosition()
        End Try
    End Sub

    Private Sub tabchange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles edittabs.SelectedIndexChanged
        ' Accumulates step markers so the rethrown message shows how far the switch got, e.g. "p
        ' with 1234" means it failed after reparenting and before saving the old tab's state.
        Dim o As String = "1"
        Try
            o &= "2"
            Focus()
            np.SuspendLayout()
            o &= "3"
            Dim sp As TabPage = edittabs.SelectedTab
            np.Parent = sp
            np.Dock = DockStyle.Fill
            o &= "4"
            Dim taa As VPEdit.TextEditor.TextAreaControl = np.ActiveTextAreaControl
            ' curdoc still refers to the tab being left, so its view state is saved here before
            ' being replaced.
            If curdoc IsNot Nothing Then
                o &= "5"
                curdoc.pos = taa.TextArea.VirtualTop.Y
                If taa.SelectionManager.HasSomethingSelected Then
                    o &= "7"
                    curdoc.selstart = taa.SelectionManager.SelectionCollection(0).Offset
                    ' selend holds the selection length, not an end offset; 0 means only a caret
                    ' position was saved.
                    curdoc.selend = taa.SelectionManager.SelectionCollection(0).Length
                Else
                    o &= "8"
                    curdoc.selstart = taa.Caret.Offset
                    curdoc.selend = 0
                End If
            End If
            o &= "9"
            curdoc = sp.Tag
            o &= "a"
            np.changeDoc(curdoc.doc)
            o &= "s"
            Dim scx As Integer = taa.TextArea.TextView.DrawingPosition.X
            taa.TextArea.TextView.DrawingPosition = New System.Drawing.Rectangle(0, 0, 0, 0)
            o &= "b"
            If curdoc.selend = 0 Then
                taa.Caret.Position = offtoloc(curdoc.selstart)
            Else
                ' For selstart 10 and selend 5, offsets 10 to 15 are selected.
                taa.SelectionManager.SetSelection(offtoloc(curdoc.selstart), offtoloc(curdoc.selstart + curdoc.selend))
            End If
            o &= "c"
            Try
                ' A failure to restore the scroll position is ignored so the rest of the tab
                ' switch completes.
                taa.TextArea.MotherTextAreaControl.SetVScroll(curdoc.pos)
            Catch ex As Exception

            End Try
        Catch ex2 As Exception
            ' Only the marker trail is kept; the caught exception is not attached to the new one.
            Throw New Exception("p with " & o)
        End Try
        np.ResumeLayout()
        np.Focus()
    End Sub
    Public Function offtoloc(ByVal i As Integer) As VPEdit.TextEditor.TextLocation
        Return np.Document.OffsetToPosition(i)
    End Function

    ''' <summary>
    ''' Closing the form runs the close logic for the current tab only, then clears mm.vs.
    ''' </summary>
    Private Sub vsrc_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        mm.closeedit = True
        doform()
    End Sub

    Private Sub doform()
        CloseToolStripMenuItem_Click(Nothing, Nothing)
        mm.vs = Nothing
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        If curdoc.unchanged Then
            doclose(Windows.Forms.DialogResult.No)
        Else
            ' The answer arrives later in doclose; an unchanged document skips the prompt and
            ' closes as if No was chosen.
            MessageBox2.Show(String.Format("Save file ""{0}""?", curdoc.title), "Save?", MessageBoxButtons.YesNoCancel, AddressOf doclose)
        End If
    End Sub

    Private Sub doclose(ByVal v As DialogResult)
        Select Case v
            ' Yes saves before closing, No closes without saving, and Cancel leaves the tab open.
            Case Windows.Forms.DialogResult.Yes
                SaveToolStripMenuItem_Click(Nothing, Nothing)
            Case Windows.Forms.DialogResult.Cancel
                Return
            Case Else
        End Select
        ' This local shadows the editor field: it holds the tab just before the selected one.
        Dim np As TabPage = Nothing
        For Each tp As TabPage In edittabs.TabPages
            If tp Is edittabs.SelectedTab Then Exit For
            np = tp
        Next
        ' With tabs A, B, C: closing B selects A, and closing A selects B; closing the only tab
        ' goes to the Else branch.
        If np Is Nothing And edittabs.TabCount > 1 Then
            np = edittabs.TabPages(1)
        End If
        If np IsNot Nothing Then
            Dim cur As TabPage = edittabs.SelectedTab
            ' The neighbour is selected before removal so tabchange saves the closing tab's state
            ' and loads the neighbour's document.
            edittabs.SelectedTab = np
            edittabs.TabPages.Remove(cur)
            np.Select()
        Else
            ' Closing the last tab adds a fresh Untitled tab at index 1, then removes the old one
            ' at index 0, so one tab always remains.
            newtab("", "Untitled")
            edittabs.TabPages.RemoveAt(0)
        End If
    End Sub
End Class
