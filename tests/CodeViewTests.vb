' The code view (vsrc0 with its VPEdit editor): View > Code shows the blocks' source as text, the
' editor commands change it, Save writes it, the blocks are loaded again from it, View > Blocks returns.
Public Class CodeViewTests
    ''' <summary>A Friend member (control) or private field of one of the program's objects.</summary>
    Private Shared Function member(o As Object, n As String) As Object
        ' VB compiles a WithEvents control as a property, so a property is tried first and a plain
        ' private field is tried only after that; a name that is neither makes GetField return
        ' Nothing, and the call then throws.
        Dim f = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Dim p = o.GetType().GetProperty(n, f)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(n, f).GetValue(o)
    End Function

    ' the xdotool command of a click in the code's text box
    Private Shared Function clickbox() As String
        ' The point (100, 5) lies near the top left of the text area's inner TextBox, so the click
        ' lands in the text and gives it the keyboard focus before any keys are sent.
        Return clickat(member(form.vs.np.ActiveTextAreaControl.TextArea, "box"), New Point(100, 5))
    End Function

    Private Shared Function tabs() As TabControl
        ' While the code view is shown, this TabControl's Parent is mainedit; after View > Blocks
        ' it has no Parent, which the first test checks.
        Return CType(member(form.vs, "edittabs"), TabControl)
    End Function

    Private Shared Function selected() As String
        Return form.vs.np.ActiveTextAreaControl.SelectionManager.SelectedText
    End Function

    ''' <summary>Closes the Welcome screen, as a user does, and opens the blink example in a tab of its own, as File > Open does.</summary>
    Private Shared Sub loadblink()
        ' Each close is taken to remove its own entry from winStack, so the loop runs until no
        ' dialog, the Welcome screen included, is left over the sheet.
        While form.winStack.Count > 0
            form.winStack.Last.cc.close()
        End While
        Dim dir As String = IO.Path.Combine(extd.appdir, "docs", "samples", "DemoBoard")
        ' The type is found by name in the program's assembly, and its shared load12b is called
        ' with no target object and seven arguments: the blink file's path and its folder among
        ' fixed flags.
        GetType(main).Assembly.GetType("blocks.files").GetMethod("load12b").Invoke(Nothing, New Object() {True, True, IO.Path.Combine(dir, "blink.12b"), dir, False, False, True})
    End Sub

    ''' <summary>Clicks the button b of the message shown in the window; False when there is none.</summary>
    Private Shared Function answer(b As String) As Boolean
        ' Only the first Button whose Text matches is clicked, at its centre: a 75×23 button is
        ' clicked at (37, 11). Callers may ignore the result when no question was asked.
        For Each c As Control In CType(member(form, "dialogp"), Control).Controls
            If TypeOf c Is Button AndAlso c.Text = b Then xdotool(clickat(c, New Point(c.Width \ 2, c.Height \ 2))) : Return True
        Next
        Return False
    End Function

    ''' <summary>Closes the code tabs and the example, back to the blocks.</summary>
    Private Shared Sub leave()
        ' Runs on the UI thread. It first switches to the code view so that Close acts on code
        ' tabs, then closes tabs down to one. Any save prompt is answered No, so edits are dropped
        ' and never written.
        App.run(Sub()
                    If Not form.intxt Then form.doCmd("Code")
                    While tabs().TabCount > 1
                        form.doCmd("Close")
                        answer("No")
                    End While
                    form.doCmd("Blocks")
                    ' The example is closed too, but only if it is still the current tab, so a
                    ' later test starts from a sheet without blink.
                    If curTab.name = "blink" Then form.doCmd("Close") : answer("No")
                End Sub)
    End Sub

    <Fact>
    Public Sub CodeDCodeGenCodeAndBlocks()
        ' The whole body sits in Try so that the Finally's leave() restores the blocks view even
        ' when an assertion fails midway.
        Try
            App.run(Sub() loadblink())
            clickmenu("View", "Code")
            App.run(Sub()
                        Assert.True(form.intxt)
                        ' The tabs are shown only while in the code view: here they are inside
                        ' mainedit, and after Blocks their Parent must be Nothing.
                        Assert.Same(member(form, "mainedit"), tabs().Parent)
                        Assert.Equal("blink", tabs().SelectedTab.Text)
                        Assert.Contains("waitcnt(clkfreq / 1000 * 500 + cnt)", form.vs.txt)
                    End Sub)
            clickmenu("View", "Blocks")
            App.run(Sub()
                        Assert.False(form.intxt)
                        Assert.Null(tabs().Parent)
                    End Sub)
            ' the code as it is compiled, for a debug run and for a plain one
            For Each c In {"DCode", "Code for Debugging (Expert)"}
                clickmenu("View", c)
                App.run(Sub()
                            Assert.True(form.intxt)
                            Assert.Equal(IO.Path.GetFileName(vpwidget.globals.d.fn), tabs().SelectedTab.Text)
                            Assert.Equal(IO.File.ReadAllText(vpwidget.globals.d.fn), form.vs.txt)
                        End Sub)
                clickmenu("View", "Blocks")
            Next
        Finally
            leave()
        End Try
    End Sub

    ' after View > Code and View > Blocks, clicked on the screen, the window's shortcut keys work at once
    <Fact>
    Public Sub ShortcutsWorkAfterTheCodeView()
        Try
            App.run(Sub() loadblink())
            For Each item In {"Code", "Blocks"}
                clickmenu("View", item)
            Next
            ' The selection is emptied first, so that the Ctrl+A that follows must select every
            ' block, making the count equal to _blks.Count.
            App.run(Sub() globals.selected.Clear())
            ' The keys are sent without any click on the window after the view switch, so the test
            ' shows that the window kept the keyboard.
            App.xdotool("key ctrl+a", "key ctrl+f")
            App.run(Sub()
                        Assert.NotEmpty(globals.selected)
                        Assert.Equal(_blks.Count, globals.selected.Count)
                        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is findC AndAlso f.Visible)
                        ' The find window is hidden, not closed, so that it does not stay visible
                        ' over later tests.
                        Application.OpenForms.OfType(Of findC).First.Hide()
                    End Sub)
        Finally
            leave()
        End Try
    End Sub

    <Fact>
    Public Sub EditCommandsChangeTheText()
        Dim t0 As String = Nothing, cut As String = Nothing
        ' the user's keys k, then the text is t
        Dim keys = Sub(k As String, t As String)
                       xdotool("key " & k)
                       App.run(Sub() Assert.Equal(t, form.vs.txt))
                   End Sub
        Try
            App.run(Sub() loadblink())
            clickmenu("View", "Code")
            xdotool(clickbox())
            App.run(Sub()
                        t0 = form.vs.txt
                        ' The +1 skips the line feed, so only the three letters are removed. For
                        ' "ab\r\nCON" IndexOf gives 3, and Remove(4, 3) leaves "ab\r\n".
                        cut = t0.Remove(t0.IndexOf(vbLf & "CON") + 1, 3)
                        form.vs.goline(2)
                        Assert.Equal("CON", selected())
                    End Sub)
            keys("ctrl+x", cut)
            App.run(Sub()
                        Assert.Equal("CON", Clipboard.GetText())
                        ' A changed document's tab title gains a trailing "*".
                        Assert.Equal("blink*", tabs().SelectedTab.Text)
                    End Sub)
            ' Undo restores t0, redo cuts again, and paste inserts the clipboard's "CON" at the
            ' caret, which is back where the cut left it.
            keys("ctrl+z", t0)
            keys("ctrl+y", cut)
            keys("ctrl+v", t0)
            ' a selection over many lines (\r\n in the text)
            keys("ctrl+a", t0)
            App.run(Sub() Assert.Equal(t0, selected()))
            keys("ctrl+c", t0)
            ' Line ends on both sides are reduced to \n, so that only the characters are compared,
            ' whichever line-end form the clipboard hands back.
            App.run(Sub() Assert.Equal(t0.Replace(vbCrLf, vbLf), Clipboard.GetText().Replace(vbCrLf, vbLf)))
            keys("ctrl+a", t0)
            ' Delete over a select-all empties the document, and a single undo must bring back all
            ' of t0.
            keys("Delete", "")
            keys("ctrl+z", t0)
        Finally
            leave()
        End Try
    End Sub

    <Fact>
    Public Sub FindSelectsTheNextPlace()
        Dim ff As VPEdit.TextEditor.FindAndReplaceForm = Nothing, nxt As Button = Nothing, t As String = Nothing, first As Integer
        Try
            App.run(Sub() loadblink())
            clickmenu("View", "Code")
            App.run(Sub() form.vs.goline(1))
            clickmenu("Edit", "Find")
            App.run(Sub()
                        ff = member(form.vs, "_findForm")
                        Assert.True(ff.Visible)
                        ' The text holds "waitcnt" in lower case, so matching "WAITCNT" also shows
                        ' that the search ignores case.
                        ff.LookFor = "WAITCNT"
                        nxt = ff.Controls.OfType(Of Button).First(Function(b) b.Text = "Find next")
                        t = form.vs.txt
                        first = t.IndexOf("waitcnt")
                    End Sub)
            xdotool(clickat(nxt, New Point(nxt.Width \ 2, nxt.Height \ 2)))
            App.run(Sub()
                        Assert.Equal("waitcnt", selected())
                        Assert.Equal(first, form.vs.np.ActiveTextAreaControl.Caret.Offset)
                    End Sub)
            xdotool(clickat(nxt, New Point(nxt.Width \ 2, nxt.Height \ 2)))
            App.run(Sub()
                        ' The second click must move on to the next occurrence after the first,
                        ' found by IndexOf from first + 1.
                        Assert.Equal(t.IndexOf("waitcnt", first + 1), form.vs.np.ActiveTextAreaControl.Caret.Offset)
                        ff.Hide()
                    End Sub)
        Finally
            leave()
        End Try
    End Sub

    ' An Enter and "ZZ" typed after a line of the \r\n text, Ctrl+Z twice, Ctrl+Y twice (a user's keys),
    ' then Find: the screen shows the document's text, as the box draws it afresh
    <Fact>
    Public Sub TypingUndoRedoAndFindShowTheDocumentsText()
        Dim box As TextBox = Nothing, at As Point, t0 As String = Nothing, t1 As String = Nothing
        Dim shot = Function() As Bitmap
                       ' Captures, from the screen, the box's top-left region, 30 px narrower and
                       ' shorter than its client area.
                       Dim b As New Bitmap(box.ClientSize.Width - 30, box.ClientSize.Height - 30)
                       Graphics.FromImage(b).CopyFromScreen(box.PointToScreen(Point.Empty), Point.Empty, b.Size)
                       Return b
                   End Function
        Try
            App.run(Sub()
                        ready()
                        loadblink()
                        form.doCmd("Code")
                        t0 = form.vs.txt
                        box = member(form.vs.np.ActiveTextAreaControl.TextArea, "box")
                        at = box.PointToScreen(New Point(100, 5))
                    End Sub)
            xdotool(String.Format("mousemove {0} {1} click 1", at.X, at.Y), "key ctrl+Home", "key Down Down Down Down Down Down Down End", "key Return", "type ZZ")
            App.run(Sub() t1 = form.vs.txt)
            xdotool("key ctrl+z", "key ctrl+z")
            App.run(Sub() Assert.Equal(t0, form.vs.txt))
            xdotool("key ctrl+y", "key ctrl+y")
            Dim ff As VPEdit.TextEditor.FindAndReplaceForm = Nothing
            App.run(Sub()
                        Assert.Equal(t1, form.vs.txt)
                        ' After the redo, "long _io" must still come before ZZ, so the redone
                        ' insertion lands where it was typed.
                        Assert.Contains("long _io", t1.Substring(0, t1.IndexOf("ZZ")))
                    End Sub)
            xdotool("key ctrl+f")
            App.run(Sub()
                        ff = member(form.vs, "_findForm")
                        at = ff.PointToScreen(New Point(150, 15))
                    End Sub)
            ' "OBJ" typed into Find what, then Enter (Find next)
            xdotool(String.Format("mousemove {0} {1} click 1", at.X, at.Y), "key ctrl+a", "type OBJ", "key Return")
            App.run(Sub() Assert.Equal("OBJ", selected()))
            App.run(Sub()
                        Dim a As Bitmap = shot()
                        ' The box is redrawn at once, and a second capture is compared with the
                        ' first one, taken before the redraw.
                        box.Invalidate()
                        box.Update()
                        Dim b As Bitmap = shot()
                        ' the same but for the caret
                        Assert.InRange(Enumerable.Range(0, a.Width * a.Height).Count(Function(i) a.GetPixel(i Mod a.Width, i \ a.Width) <> b.GetPixel(i Mod a.Width, i \ a.Width)), 0, box.Font.Height * 2)
                        ff.Hide()
                    End Sub)
        Finally
            leave()
        End Try
    End Sub

    <Fact>
    Public Sub SavedCodeIsLoadedBackAsBlocks()
        Try
            App.run(Sub() loadblink())
            clickmenu("View", "Code")
            xdotool(clickbox())
            App.run(Sub()
                        Dim box As TextBox = member(form.vs.np.ActiveTextAreaControl.TextArea, "box")
                        ' +2 skips "* ", so the three selected characters are the "500" that the
                        ' typing replaces.
                        box.Select(box.Text.IndexOf("* 500") + 2, 3)
                    End Sub)
            ' typed over the first wait time
            xdotool("type 250")
            App.run(Sub() Assert.Contains("* 250 + cnt", form.vs.txt))
            clickmenu("File", "Save")
            App.run(Sub()
                        Assert.Equal("blink", tabs().SelectedTab.Text)
                        Dim fn As String = curTab.viewcodef.file
                        Assert.Equal(form.vs.txt, IO.File.ReadAllText(fn))
                    End Sub)
            clickmenu("View", "Blocks")
            App.run(Sub()
                        ' The changed-file check is called directly and is expected to ask a
                        ' question; answering Yes reloads the blocks from the saved file.
                        curTab.checkchanged()
                        Assert.True(answer("Yes"))
                        Dim waits = _blks.Where(Function(b) b.l.clas = "block.wait_time").Select(Function(b) b.bParam(0).value).ToList()
                        ' The wait blocks' first parameters, in _blks order, must now read 250 and
                        ' then the untouched 500.
                        Assert.Equal({"250", "500"}, waits)
                    End Sub)
        Finally
            leave()
        End Try
    End Sub

    <Fact>
    Public Sub GolineSelectsTheLineCountedFromOne()
        Try
            App.run(Sub()
                        loadblink()
                        form.doCmd("Code")
                        ' The text is split on any line-end form, so that lines(0) and
                        ' lines(Length - 1) match what goline(1) and goline(Length) select.
                        Dim lines As String() = Text.RegularExpressions.Regex.Split(form.vs.txt, "\r\n|\r|\n")
                        form.vs.goline(1)
                        Assert.Equal(lines(0), selected())
                        form.vs.goline(lines.Length)
                        Assert.Equal(lines(lines.Length - 1), selected())
                    End Sub)
        Finally
            leave()
        End Try
    End Sub

    <Fact>
    Public Sub CloseAsksForChangedTabsAndKeepsOne()
        Dim n As Integer
        Try
            App.run(Sub()
                        ready()
                        form.doCmd("Code")
                        form.doCmd("New")
                        n = tabs().TabCount
                        Assert.Equal("Untitled", tabs().SelectedTab.Text)
                        ' A single inserted "x" marks the new tab as changed, so that Close has to
                        ' ask before closing it.
                        form.vs.np.Document.Insert(0, "x")
                    End Sub)
            clickmenu("File", "Close")
            App.run(Sub()
                        Assert.Equal(n, tabs().TabCount)
                        ' Cancel leaves the tab count at n.
                        Assert.True(answer("Cancel"))
                        Assert.Equal(n, tabs().TabCount)
                    End Sub)
            clickmenu("File", "Close")
            App.run(Sub()
                        ' No closes the tab and drops the change, leaving n - 1 tabs.
                        Assert.True(answer("No"))
                        Assert.Equal(n - 1, tabs().TabCount)
                        While tabs().TabCount > 1
                            form.doCmd("Close")
                            answer("No")
                        End While
                    End Sub)
            ' the last tab closed leaves an empty one
            clickmenu("File", "Close")
            ' Closing the last tab leaves one empty tab titled Untitled in its place.
            App.run(Sub()
                        answer("No")
                        Assert.Equal(1, tabs().TabCount)
                        Assert.Equal("Untitled", tabs().SelectedTab.Text)
                        Assert.Equal("", form.vs.txt)
                    End Sub)
        Finally
            leave()
        End Try
    End Sub

    <Fact>
    Public Sub OpenAsTextStartsAnEditor()
        Dim f As String = ""
        ' /proc/<pid>/cmdline separates arguments with NUL. The NULs on both sides of the name
        ' make it match only whole arguments: "vi\0x.12b\0" is not found in "vi\0x.12b.txt\0".
        Dim started = Function(n As String) Process.GetProcessesByName("xterm").FirstOrDefault(Function(p) IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(ChrW(0) & "vi" & ChrW(0) & n & ChrW(0)))
        Try
            Dim at As Point
            App.run(Sub()
                        loadblink()
                        f = curTab.file
                        ' x adds libx + 8 to the dx of the tabs from index startt up to the
                        ' current one, plus half the current tab's width; this is the tab's
                        ' middle.
                        at = New Point(libx + 8 + tabL.Skip(startt).TakeWhile(Function(x) x IsNot curTab).Sum(Function(x) x.dx) + curTab.dx \ 2, drw.drawr.Y \ 2)
                        ' A direct call for a second name gives an editor that is checked beside
                        ' the one that the menu starts.
                        extd.opennotepad(f & ".txt")
                    End Sub)
            ' the tab's right-click menu (whose loop holds the window until it closes), its item Open as Text
            mouse("down", at, MouseButtons.Right)
            ' The menu's loop blocks this thread from the right-button press, so a separate shell
            ' waits, sends eight Downs to reach Open as Text, and then presses Return.
            Process.Start("sh", "-c ""sleep 1; xdotool key Down Down Down Down Down Down Down Down; sleep 0.5; xdotool key Return""")
            xdotool("mouseup 3")
            Dim t = Now.AddSeconds(10)
            ' Polls every 100 ms for up to 10 s until both editors are running.
            While Now < t AndAlso (started(f) Is Nothing OrElse started(f & ".txt") Is Nothing)
                Threading.Thread.Sleep(100)
            End While
            Assert.NotNull(started(f))
            Assert.NotNull(started(f & ".txt"))
        Finally
            For Each n In {f, f & ".txt"}
                ' Both editors are killed so that no xterm outlives the test.
                If n > "" AndAlso started(n) IsNot Nothing Then started(n).Kill()
            Next
            leave()
        End Try
    End Sub
End Class
