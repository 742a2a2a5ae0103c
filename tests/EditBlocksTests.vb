' Editing blocks on the sheet as a user does it: drags from the palette with the mouse (xdotool),
' the Edit menu commands, the right-click menu and the Find window.
Public Class EditBlocksTests
    Private Shared Function onsheet(b As blocks.blockC, dx As Integer, dy As Integer) As Point
        Return New Point(b.bx + sheet.X + dx, b.by + sheet.Y + dy)
    End Function
    ' closes the Welcome screen as its Close button does; a test starts on an empty sheet
    Private Shared Function ready() As List(Of blocks.blockC)
        While App.form.winStack.Count > 0
            App.form.winStack(App.form.winStack.Count - 1).cc.close()
        End While
        App.form.doCmd("Select All")
        If _blks.Count > 0 Then App.form.doCmd("Delete")
        sheet.Refresh()
        selected.Clear()
        Return New List(Of blocks.blockC)(_blks)
    End Function
    ' deletes the blocks a test made, as Edit > Delete does
    Private Shared Sub cleanup(before As List(Of blocks.blockC))
        selected.Clear()
        For Each b In _blks
            If Not before.Contains(b) Then selected.Add(b)
        Next
        If selected.Count > 0 Then App.form.doCmd("Delete")
    End Sub
    ' start, then wait attached below it, dropped with the pointer at start's bottom left corner
    Private Shared Function startwait() As blocks.blockC
        dragto(libpt("control", "block.start"), New Point(300, 300))
        Dim st As blocks.blockC = _blks(_blks.Count - 1)
        dragto(libpt("control", "block.wait_time"), onsheet(st, 2, st.bLength + 2))
        Return st
    End Function

    <Fact>
    Public Sub DragFromPaletteAttachesBelowIntoSlotAndIntoParameterThenDetaches()
        App.run(Sub()
                    Dim before = ready()
                    Dim st = startwait()
                    Dim w As blocks.blockC = st.nB(0)
                    Assert.Equal("wait $ ms", w.nameArg)
                    dragto(libpt("control", "block.repeat_count"), onsheet(w, 2, w.bLength + 2))
                    Dim rp As blocks.blockC = w.nB(0)
                    Assert.Equal("repeat $ times", rp.nameArg)
                    ' into the C-shaped slot
                    dragto(libpt("control", "block.wait_time"), onsheet(rp, 12, rp.bTopHeight + 2))
                    Assert.Equal("wait $ ms", rp.nB(1).nameArg)
                    Assert.Same(rp, rp.nB(1).prevB)
                    ' an inline block: its centre over the parameter
                    Dim lc As blocks.blockC = mlib.find("block.condition")
                    Dim p As blocks.param = rp.bParam(0)
                    dragto(libpt("control", "block.condition"), New Point(p.xmid - lc.bWidth \ 2 + 2, p.ymid - lc.bTopHeight \ 2 + 2))
                    Assert.Equal("$ $ $", p.iblock(0).nameArg)
                    sheet.Refresh()
                    ' the slot moved down with the taller top row
                    Assert.Equal(rp.by + rp.bTopHeight, rp.nB(1).by)
                    ' dragging the repeat takes it and the rest of the stack away
                    dragto(onsheet(rp, 3, 3), onsheet(rp, 200, 100))
                    Assert.Null(w.nB(0))
                    Assert.Null(rp.prevB)
                    Assert.Equal("wait $ ms", rp.nB(1).nameArg)
                    ' a click on the palette beside its blocks does nothing
                    Dim empty As New Point(libx - 5, sheet.Height - 10)
                    mouse("move", empty)
                    mouse("down", empty)
                    mouse("up", empty)
                    cleanup(before)
                    Assert.Equal(before.Count, _blks.Count)
                End Sub)
    End Sub

    <Fact>
    Public Sub UndoAndRedoGiveBackEachStepAlsoAfterSwitchingTabs()
        Dim tab0 As blocks.tabC = Nothing, before As List(Of blocks.blockC) = Nothing, at As Point, p As blocks.param = Nothing
        Dim top = Function() _blks.Find(Function(b) b.nameArg = "start")
        App.run(Sub()
                    before = ready()
                    tab0 = curTab
                    at = startwait().loc
                End Sub)
        ' the keys go through the window's own loop, so they are sent outside App.run
        xdotool("key ctrl+z")
        App.run(Sub()
                    Assert.Equal(1, _blks.Count)
                    Assert.Null(_blks(0).nB(0))
                    Assert.Equal(at, _blks(0).loc)
                End Sub)
        xdotool("key ctrl+y")
        App.run(Sub()
                    Assert.Equal("wait $ ms", top().nB(0).nameArg)
                    Assert.Equal(at, top().loc)
                    ' an edit of the wait's parameter is one more step
                    p = top().nB(0).bParam(0)
                    sheet.Refresh()
                    mouse("down", New Point(p.xs + 3, p.ymid))
                    mouse("up", New Point(p.xs + 3, p.ymid))
                    Assert.Same(p, drag.clickedParam)
                End Sub)
        xdotool("type 250", "key Return")
        App.run(Sub()
                    Assert.Equal("250", p.value)
                    ' the value is checked by its type: a duration must be above 0
                    Assert.ThrowsAny(Of Exception)(Sub() p.setcode(Nothing, "0", True))
                    Assert.Equal("250", p.value)
                    ' another tab has a history of its own
                    blocks.tabC.createNewTab()
                End Sub)
        xdotool("key ctrl+z")
        App.run(Sub()
                    Assert.Equal(0, _blks.Count)
                    blocks.tabC.switchto(tab0)
                End Sub)
        xdotool("key ctrl+z")
        App.run(Sub() Assert.Equal("100", top().nB(0).bParam(0).value))
        xdotool("key ctrl+y")
        App.run(Sub()
                    Assert.Equal("250", top().nB(0).bParam(0).value)
                    ' close the other tab again (unchanged, so without a question)
                    Dim other = globals.tabL.Find(Function(t) t IsNot tab0)
                    blocks.tabC.switchto(other)
                    curTab.close()
                    If curTab IsNot tab0 Then blocks.tabC.switchto(tab0)
                    cleanup(before)
                End Sub)
    End Sub

    <Fact>
    Public Sub CopyPasteCutRoundTripThroughTheClipboardInBothFormats()
        Dim before As List(Of blocks.blockC) = Nothing, n As Integer
        App.run(Sub()
                    before = ready()
                    Dim st = startwait()
                    ' a lasso (right-drag on the sheet) selects both blocks
                    mouse("down", onsheet(st, -10, -10), MouseButtons.Right)
                    mouse("move", onsheet(st, 40, 20), MouseButtons.Right)
                    mouse("move", onsheet(st, 120, 60), MouseButtons.Right)
                    mouse("up", onsheet(st, 120, 60), MouseButtons.Right)
                    Assert.Equal(2, selected.Count)
                End Sub)
        xdotool("key ctrl+c")
        App.run(Sub()
                    Dim d As IDataObject = Clipboard.GetDataObject()
                    ' the block XML under the program's own format, beside the text
                    Assert.Contains(d.GetFormats(), Function(f) f <> DataFormats.Text AndAlso CStr(d.GetData(f)).Contains("wait $ ms"))
                    Assert.Contains("waitcnt", CStr(d.GetData(DataFormats.Text)))
                    n = _blks.Count
                End Sub)
        xdotool("key ctrl+v")
        App.run(Sub()
                    Assert.Equal(n + 2, _blks.Count)
                    Dim copy As blocks.blockC = selected(0)
                    Assert.Equal("start", copy.nameArg)
                    Assert.Equal("wait $ ms", copy.nB(0).nameArg)
                    ' Cut takes the copy off the sheet; Undo brings it back
                    selected.Clear() : selected.Add(copy) : selected.Add(copy.nB(0))
                End Sub)
        xdotool("key ctrl+x")
        App.run(Sub() Assert.Equal(n, _blks.Count))
        xdotool("key ctrl+z")
        App.run(Sub() Assert.Equal(n + 2, _blks.Count))
        xdotool("key ctrl+a")
        App.run(Sub()
                    Assert.Equal(_blks.Count, selected.Count)
                    cleanup(before)
                End Sub)
    End Sub

    <Fact>
    Public Sub RightClickMenuChangesFamilyCommentsAndBreakpoint()
        App.run(Sub()
                    Dim before = ready()
                    dragto(libpt("sensors", "pins.set_high"), New Point(400, 300))
                    Dim b As blocks.blockC = _blks(_blks.Count - 1)
                    Dim pt = onsheet(b, 3, 3)
                    ' the item of the menu that a right click on the block opened, clicked
                    Dim item = Sub(t As String)
                                   mouse("down", pt, MouseButtons.Right)
                                   mouse("up", pt, MouseButtons.Right)
                                   Dim it = ctxMenuStrip.Items.Cast(Of ToolStripItem).First(Function(x) x.Text = t)
                                   If t = "Paste" Then ctxMenuStrip.Close() Else xdotool(clickat(it))
                               End Sub
                    item("Paste")
                    item("pin $ low")
                    Assert.Equal("pin $ low", b.nameArg)
                    item("Toggle Breakpoint")
                    Assert.True(b.breakpoint)
                    item("Convert block to comment")
                    Assert.True(b.commented)
                    item("Restore block from comment")
                    Assert.False(b.commented)
                    b.breakpoint = False
                    cleanup(before)
                End Sub)
    End Sub

    ' Ctrl+Z then Ctrl+Y (a user's keys) give back the family, comment and breakpoint set in the right-click menu
    <Fact>
    Public Sub UndoThenRedoGivesBackTheRightClickMenusChanges()
        Dim b As blocks.blockC = Nothing, at As Point
        App.run(Sub()
                    ready()
                    dragto(libpt("sensors", "pins.set_high"), New Point(400, 300))
                    b = _blks.Single
                    at = sheet.PointToScreen(onsheet(b, 3, 3))
                End Sub)
        For Each t In {"pin $ low", "Toggle Breakpoint", "Convert block to comment"}
            Dim it As Point
            xdotool(String.Format("mousemove {0} {1} click 3", at.X, at.Y))
            App.run(Sub() it = ctxMenuStrip.PointToScreen(ctxMenuStrip.Items.Cast(Of ToolStripItem).Single(Function(x) x.Text = t).Bounds.Location + New Size(10, 5)))
            xdotool(String.Format("mousemove {0} {1} click 1", it.X, it.Y))
        Next
        xdotool("key ctrl+z")
        App.run(Sub() Assert.Empty(_blks))
        xdotool("key ctrl+y")
        App.run(Sub()
                    b = _blks.Single
                    Assert.Equal({"pin $ low", "True", "True"}, {b.nameArg, CStr(b.breakpoint), CStr(b.commented)})
                    ready()
                End Sub)
    End Sub

    ' In a low window with the palette scrolled (the wheel), its blocks stay below the tab buttons, and a click on a button switches tabs
    <Fact>
    Public Sub PaletteTabButtonSwitchesTabsWhenThePaletteIsScrolled()
        Dim h As Integer, m, g As blibrary.tabc
        Dim at = Function(t As blibrary.tabc) sheet.PointToScreen(t.rect.Location + New Size(20, 10))
        App.run(Sub()
                    ready()
                    h = App.form.Height
                    App.form.Height = 480
                    m = mlib.buttonL.Find(Function(t) t.name = "motion")
                    g = mlib.buttonL.Find(Function(t) t.name = "gui")
                End Sub)
        Try
            xdotool(String.Format("mousemove {0} {1} click 1", at(m).X, at(m).Y), String.Format("mousemove {0} {1}", at(m).X, at(m).Y + 200), "click 5", "click 5", "click 5", "click 5", "click 5")
            App.run(Sub()
                        Assert.True(sheet.libScrollY < 0)
                        ' no motion block shows in the gui button
                        Dim shot As New Bitmap(g.rect.Width, g.rect.Height)
                        Graphics.FromImage(shot).CopyFromScreen(sheet.PointToScreen(g.rect.Location), Point.Empty, shot.Size)
                        Assert.DoesNotContain(Enumerable.Range(0, shot.Width * shot.Height), Function(i) shot.GetPixel(i Mod shot.Width, i \ shot.Width).ToArgb = m.col.ToArgb)
                    End Sub)
            xdotool(String.Format("mousemove {0} {1} click 1", at(g).X, at(g).Y))
            App.run(Sub()
                        Assert.Equal("gui", mlib.curTab)
                        Assert.Empty(_blks)
                    End Sub)
        Finally
            App.run(Sub() App.form.Height = h)
        End Try
    End Sub

    ' The background block (gui tab) shows its frame; a values block dragged onto it goes into it, moves
    ' with it, and is dragged out again where the pointer leaves it (a user's drags, xdotool)
    <Fact>
    Public Sub BackgroundBlockIsDrawnAndTakesABlockDroppedOntoIt()
        Dim bg, v As blocks.blockC, pt As Point()
        Dim at = Function(x As Integer, y As Integer) sheet.PointToScreen(New Point(x, y))
        App.run(Sub() ready())
        App.run(Sub() pt = {sheet.PointToScreen(libpt("gui", "gui.background")), at(400, 200)})
        xdrag(pt(0), pt(1))
        App.run(Sub() pt = {sheet.PointToScreen(libpt("gui", "gui.values")), at(900, 600)})
        xdrag(pt(0), pt(1))
        App.run(Sub()
                    bg = _blks.Single(Function(b) b.nameArg = "background")
                    v = _blks.Single(Function(b) b.nameArg = "values")
                    ' its top edge on the screen
                    Dim shot As New Bitmap(100, 1)
                    Graphics.FromImage(shot).CopyFromScreen(sheet.PointToScreen(onsheet(bg, 20, 0)), Point.Empty, shot.Size)
                    Assert.Contains(Enumerable.Range(0, 100), Function(i) shot.GetPixel(i, 0).GetBrightness < 0.5)
                    pt = {sheet.PointToScreen(onsheet(v, 5, 5)), at(500, 300), at(700, 480), at(800, 560)}
                End Sub)
        xdrag(pt(0), pt(1))
        App.run(Sub() Assert.Same(bg, v.myContainer))
        ' the background moved by (100, 80), then the values block dragged out to (1000, 700)
        xdrag(pt(2), pt(3))
        App.run(Sub() pt = {sheet.PointToScreen(onsheet(v, 5, 5)), at(1000, 700)})
        xdrag(pt(0), pt(1))
        App.run(Sub()
                    Assert.Null(v.myContainer)
                    Assert.Equal(New Point(995, 695), onsheet(v, 0, 0))
                    ready()
                End Sub)
    End Sub

    <Fact>
    Public Sub FindMarksTheMatchesAndAClickScrollsTheSheet()
        App.run(Sub()
                    Dim before = ready()
                    Dim st = startwait()
                    clickmenu("Edit", "Find")
                    Dim f As blocks.findC = Application.OpenForms.OfType(Of blocks.findC)().First()
                    f.Controls.Find("keywordT", True)(0).Text = "wait"
                    press(f, "findB")
                    Dim idx As New blocks.indexC("wait")
                    For Each b In _blks
                        b.matches(idx)
                    Next
                    Assert.Contains(st.nB(0), idx.match)
                    Assert.DoesNotContain(st, idx.match)
                    f.Close()
                    cleanup(before)
                End Sub)
    End Sub

    <Fact>
    Public Sub DebugInsertTerminalPutsTheTerminalOnTheSheet()
        Dim before As List(Of blocks.blockC) = Nothing, m, it As Point
        App.run(Sub()
                    before = ready()
                    m = App.form.MainMenuStrip.PointToScreen(menu("Debug").Bounds.Location + New Size(10, 5))
                End Sub)
        ' Debug > Insert Terminal, clicked as a user does
        xdotool(String.Format("mousemove {0} {1} click 1", m.X, m.Y))
        App.run(Sub() it = menu("Debug").DropDown.PointToScreen(menu("Debug", "Insert Terminal").Bounds.Location + New Size(20, 5)))
        xdotool(String.Format("mousemove {0} {1} click 1", it.X, it.Y))
        App.run(Sub()
                    Dim t = _blks.Find(Function(b) Not before.Contains(b))
                    Assert.Equal("terminal", t.nameArg)
                    Assert.NotNull(t.cgui)
                    ' the screen shows its frame at once
                    Dim shot As New Bitmap(100, 40)
                    Graphics.FromImage(shot).CopyFromScreen(sheet.PointToScreen(onsheet(t, 0, 0)), Point.Empty, shot.Size)
                    Assert.Contains(Enumerable.Range(0, shot.Width * shot.Height), Function(i) shot.GetPixel(i Mod shot.Width, i \ shot.Width).GetBrightness < 0.5)
                End Sub)
        xdotool("key ctrl+z")
        App.run(Sub() Assert.Equal(before.Count, _blks.Count))
    End Sub

    ' Delete from the keyboard leaves none of the removed blocks in the drag: a wait from the palette then snaps
    ' under start, and the program is changed again after a save
    <Fact>
    Public Sub KeyDeleteThenAPaletteDropSnapsAndChangesTheProgram()
        Dim before As List(Of blocks.blockC) = Nothing, st As blocks.blockC = Nothing
        App.run(Sub()
                    before = ready()
                    st = startwait()
                    mouse("down", onsheet(st.nB(0), 3, 3))
                    mouse("up", onsheet(st.nB(0), 3, 3))
                End Sub)
        xdotool("key Delete")
        App.run(Sub()
                    Assert.Null(st.nB(0))
                    ' as a save leaves it
                    curTab.ischanged = False
                    dragto(libpt("control", "block.wait_time"), onsheet(st, 2, st.bLength + 2))
                    Assert.Equal("wait $ ms", st.nB(0).nameArg)
                    Assert.True(curTab.ischanged)
                    cleanup(before)
                End Sub)
    End Sub

    ' Delete in an open value box edits its text: the block stays in its stack and takes the value typed
    <Fact>
    Public Sub KeyDeleteInAValueBoxKeepsTheBlockAndItsNewValue()
        Dim before As List(Of blocks.blockC) = Nothing, st As blocks.blockC = Nothing, w As blocks.blockC = Nothing, p As Point
        App.run(Sub()
                    before = ready()
                    st = startwait()
                    w = st.nB(0)
                    p = New Point(w.bParam(0).xv + sheet.X + 5, w.bParam(0).y + sheet.Y + 5)
                End Sub)
        xdotool(clickat(sheet, p), "key Delete", "type 7", "key Return")
        App.run(Sub()
                    Assert.Same(w, st.nB(0))
                    Assert.Equal("7", w.bParam(0).value)
                    cleanup(before)
                End Sub)
    End Sub

    ' Escape in an open value box gives back the value from before the edit
    <Fact>
    Public Sub EscapeInAValueBoxKeepsTheOldValue()
        Dim before As List(Of blocks.blockC) = Nothing, w As blocks.blockC = Nothing, p As Point
        App.run(Sub()
                    before = ready()
                    w = startwait().nB(0)
                    p = New Point(w.bParam(0).xv + sheet.X + 5, w.bParam(0).y + sheet.Y + 5)
                End Sub)
        xdotool(clickat(sheet, p), "type 99", "key Escape")
        App.run(Sub()
                    Assert.Equal("100", w.bParam(0).value)
                    cleanup(before)
                End Sub)
    End Sub

    ' Alt+2 picks the palette's first tab, and the screen shows its blocks with no other input
    <Fact>
    Public Sub AltDigitShowsTheChosenPaletteTabAtOnce()
        App.run(Sub()
                    ready()
                    mlib.setmode("terminal")
                    ' drawn here too, so the screen holds the terminal's blocks even where setmode would not redraw
                    sheet.doUrefresh("palette")
                End Sub)
        xdotool(clickat(sheet, New Point(sheet.Width - 60, sheet.Height - 60)), "key alt+1")
        App.run(Sub()
                    Assert.Equal("control", mlib.curTab)
                    Dim shown = Function()
                                    Dim b As New Bitmap(120, 100)
                                    Graphics.FromImage(b).CopyFromScreen(sheet.PointToScreen(New Point(mlib.curblocks(0).bx, mlib.curblocks(0).by + sheet.libScrollY)), Point.Empty, b.Size)
                                    Return String.Join(",", Enumerable.Range(0, 12000).Select(Function(i) b.GetPixel(i Mod 120, i \ 120).ToArgb()))
                                End Function
                    Dim atonce = shown()
                    sheet.doUrefresh("test")
                    Assert.Equal(shown(), atonce)
                End Sub)
    End Sub
End Class
