' The GUI blocks on the sheet: terminal, graph, logic analyser, pins, values, background, program info, video.
Public Class GuiTests
    ' a click as a user makes it: the pointer comes to p, then a press and a release
    Private Shared Sub click(p As Point)
        mouse("move", New Point(p.X - 1, p.Y))
        mouse("move", p)
        mouse("down", p)
        mouse("up", p)
    End Sub
    ' the block of class cls dragged from the palette tab tab to the sheet point p
    Private Shared Function drop(tab As String, cls As String, p As Point) As blockC
        mlib.setmode(tab)
        Dim lb As blockC = mlib.find(cls)
        Dim n0 = _blks.Count
        dragto(New Point(lb.bx + 4, lb.by + sheet.libScrollY + 4), p)
        sheet.Refresh()
        If _blks.Count = n0 Then Throw New Exception("not placed: " & cls)
        Return _blks(_blks.Count - 1)
    End Function
    Private Shared Function shot() As Bitmap
        Dim bm As New Bitmap(sheet.Width, sheet.Height)
        sheet.DrawToBitmap(bm, New Rectangle(0, 0, sheet.Width, sheet.Height))
        Return bm
    End Function
    ' how many pixels of colour c are in r
    Private Shared Function count(bm As Bitmap, r As Rectangle, c As Color) As Integer
        Dim n As Integer
        For x = Math.Max(0, r.X) To Math.Min(bm.Width, r.Right) - 1
            For y = Math.Max(0, r.Y) To Math.Min(bm.Height, r.Bottom) - 1
                If bm.GetPixel(x, y).ToArgb = c.ToArgb Then n += 1
            Next
        Next
        Return n
    End Function
    ' a program block of class cls with its values, put after block a (in its slot kid)
    Private Shared Function add(cls As String, a As blockC, kid As Integer, ParamArray vals() As String) As blockC
        drag.createfromlib(mlib.find(cls), New Point(1000, 600))
        Dim b As blockC = drag.fgndItems(0)
        For i = 0 To vals.Length - 1
            action.doparam(b.bParam(i), vals(i), -1, True, True)
        Next
        If a IsNot Nothing Then action.insertb(b, a, kid)
        drag.clear()
        Return b
    End Function
    Private Shared Function top() As Object
        Return App.form.winStack(App.form.winStack.Count - 1).cc
    End Function
    Const bf = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance

    <Fact>
    Public Sub EachGuiBlockIsPlacedDrawnSavedAndReloaded()
        Dim names = {"gui.terminal", "gui.graph", "gui.logic", "gui.pins", "gui.values", "gui.background", "gui.showvars", "gui.video"}
        Dim fn = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString("N") & ".12b")
        Dim saved As New List(Of String)
        App.run(Sub() ready())
        App.pump(600)
        App.run(Sub()
                    Dim i = 0
                    For Each n In names
                        Dim b = drop("gui", n, New Point(300 + (i Mod 4) * 230, 150 + (i \ 4) * 330))
                        Assert.Equal(globals.cguil(Text.RegularExpressions.Regex.Match(b.code, "{(.+?):").Groups(1).Value), b.cgui.GetType)
                        i += 1
                    Next
                    Dim bm = shot()
                    For Each b In _blks
                        ' every block draws its frame or its background in its own rectangle
                        Assert.True(count(bm, b.cgui.rect, Color.White) < b.cgui.rect.Width * b.cgui.rect.Height, b.nameArg)
                        saved.Add(b.nameArg & "|" & String.Join("|", b.bParam.Select(Function(p) p.value)))
                    Next
                End Sub)
        saveCloseOpen(fn)
        App.run(Sub()
                    sheet.Refresh()
                    Dim back = _blks.Select(Function(b) b.nameArg & "|" & String.Join("|", b.bParam.Select(Function(p) p.value))).ToList
                    Assert.Equal(saved, back)
                    Assert.True(_blks.All(Function(b) b.cgui IsNot Nothing))
                    ready()
                End Sub)
    End Sub

    <Fact>
    Public Sub GraphAndLogicDialogsSetTheirBlocks()
        App.run(Sub() ready())
        App.pump(600)
        App.run(Sub()
                    add("vars.set_var", add("block.start", Nothing, 0), 0, "x", "1")
                    UIcodeGen.quickMakeCG()
                    Dim g = drop("gui", "gui.graph", New Point(300, 150))
                    click(New Point(g.cgui.rect.X + 10, g.cgui.rect.Y + 5))
                    Dim dso As dsoUI = top()
                    ctl(dso, "titleT").Text = "Speed"
                    Dim vl As CheckedListBox = ctl(dso, "varL")
                    vl.SetItemChecked(vl.Items.IndexOf("x"), True)
                    vl.SelectedIndex = vl.Items.IndexOf("x")
                    ctl(dso, "mtab").SelectedIndex = 1
                    ctl(dso, "minT").Text = "-2"
                    ctl(dso, "maxT").Text = "1234.5"
                    press(dso, "OK_Button")
                    Assert.Equal("""view=[x(min=-2,max=1234.5)],timescale=1s""", g.paramNamed("cfg").value)
                    Assert.Equal("""Speed""", g.paramNamed("title").value)

                    Dim l = drop("gui", "gui.logic", New Point(600, 150))
                    click(New Point(l.cgui.rect.X + 10, l.cgui.rect.Y + 5))
                    Dim lsa As guiLSA = top()
                    ' the pins of the block's setting are checked, with no names
                    Dim pl As CheckedListBox = ctl(lsa, "pinL")
                    Assert.Equal("2 ", pl.Items(2).ToString)
                    Assert.True(pl.GetItemChecked(3))
                    pl.SelectedIndex = 1
                    ctl(lsa, "pinN").Text = "clk"
                    press(lsa, "chPin")
                    pl.SetItemChecked(7, True)
                    press(lsa, "OK_Button")
                    Assert.Equal("""view=io(bits=[0,1clk,2,3,7]),timescale=1ms""", l.paramNamed("cfg").value)
                    ready()
                End Sub)
    End Sub

    ' a graph of a counting x: a range set during the run holds, and the next run starts a new trace
    <Fact>
    Public Sub GraphKeepsASetRangeAndStartsEachRunAfresh()
        Dim g As blockC = Nothing
        ' blue pixels in the part of the graph's area from fx to tx (fractions of its width), in its top half or all of it
        Dim blue = Function(fx As Double, tx As Double, upper As Boolean)
                       Dim n As Integer
                       App.run(Sub()
                                   Dim r = g.cgui.rct
                                   n = count(shot(), New Rectangle(r.X + CInt(r.Width * fx), r.Y, CInt(r.Width * (tx - fx)), If(upper, r.Height \ 2, r.Height)), Color.Blue)
                               End Sub)
                       Return n
                   End Function
        App.run(Sub() ready())
        App.pump(600)
        App.run(Sub()
                    curhw.runtype = runE.sim
                    add("block.wait_time", add("vars.set_var", add("block.repeat", add("block.start", Nothing, 0), 0), 1, "x", "x+1"), 0, "20")
                    UIcodeGen.quickMakeCG()
                    g = drop("gui", "gui.graph", New Point(300, 150))
                    click(New Point(g.cgui.rect.X + 10, g.cgui.rect.Y + 5))
                    Dim vl As CheckedListBox = ctl(top(), "varL")
                    vl.SetItemChecked(vl.Items.IndexOf("x"), True)
                    press(top(), "OK_Button")
                    clickrun()
                End Sub)
        App.pump(6000)
        ' the trace, a sample each time the sheet is drawn, reaches beyond the first twentieth of the width
        Assert.True(blue(0.05, 1, False) > 0, "trace")
        App.run(Sub()
                    ' autoscale off, 0 to 1234: x (some hundreds) is drawn in the lower half
                    click(New Point(g.cgui.rect.X + 10, g.cgui.rect.Y + 5))
                    ctl(top(), "mtab").SelectedIndex = 1
                    ctl(top(), "autoC").Checked = False
                    ctl(top(), "minT").Text = "0"
                    ctl(top(), "maxT").Text = "1234"
                    press(top(), "OK_Button")
                End Sub)
        App.pump(2000)
        Assert.Equal(0, blue(0, 1, True))
        App.run(Sub() srv.dostop())
        App.pump(1500)
        clickrun()
        Assert.True(App.pumpUntil(Function() state2 = "running"))
        Assert.Equal(0, blue(0.05, 1, False))
        App.run(Sub() srv.dostop())
        App.pump(1500)
        App.run(Sub() ready())
    End Sub

    <Fact>
    Public Sub BlocksShowLiveDataOfASimulatedRunAndTakeInput()
        Dim t As blockC = Nothing, vb As blockC = Nothing
        App.run(Sub() ready())
        App.pump(600)
        App.run(Sub()
                    curhw.runtype = runE.sim
                    Dim r = add("block.repeat", add("block.start", Nothing, 0), 0)
                    Dim a = add("vars.set_var", r, 1, "x", "x+1")
                    add("block.wait_time", add("terminal.dec", a, 0, "x"), 0, "100")
                    drop("gui", "gui.graph", New Point(300, 150))
                    vb = drop("gui", "gui.values", New Point(550, 150))
                    drop("gui", "gui.logic", New Point(800, 150))
                    drop("gui", "gui.pins", New Point(800, 450))
                    t = drop("gui", "gui.terminal", New Point(550, 450))
                    clickrun()
                End Sub)
        App.pump(3000)
        App.run(Sub()
                    Dim bm = shot()
                    Dim gr = _blks.First(Function(b) b.nameArg = "graph").cgui.rect
                    Assert.True(count(bm, gr, Color.Blue) > 20, "graph trace")
                    Assert.True(count(bm, vb.cgui.rect, Color.Yellow) > 100, "values")
                    Assert.True(count(bm, _blks.First(Function(b) b.nameArg = "logic analyser").cgui.rect, Color.Green) > 3, "logic trace")
                End Sub)
        ' a click on the value of x opens a text box on it; the number typed and Enter set x in the running program
        xdo(Function()
                Dim row = 1 + CType(extd.obj("extra"), vplib.extra).overview.FindIndex(Function(c) d.dat.ch(c).name = "x")
                Return sheet.PointToScreen(New Point(vb.cgui.rect.Right - 20, vb.cgui.rct.Y + (row - 1) * vb.cgui.myFont.Height + 3))
            End Function, "type 5000", "key Return")
        App.run(Sub() Assert.True(vali(d.dat.lookup("x", False).strval) >= 5000))
        App.pump(800)
        Dim tp As Point
        App.run(Sub()
                    Dim te = CType(t.cgui, terminalGUI).te
                    Assert.True(vali(d.dat.lookup("x", False).strval) > 5000)
                    Assert.Contains("500", extd.getterminal(0))
                    ' the terminal menu of a right-click on the block: Copy takes its text, Clear empties it, Paste types
                    tp = New Point(t.cgui.rect.X + 20, t.cgui.rect.Y + 40)
                    Dim menu = Sub(s As String)
                                   mouse("down", tp, MouseButtons.Right)
                                   mouse("up", tp, MouseButtons.Right)
                                   xdotool(clickat(globals.ctxMenuStrip.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = s)))
                               End Sub
                    te.doupd()
                    menu("Copy terminal content")
                    Assert.Contains("4", Clipboard.GetText)
                    Assert.StartsWith(Clipboard.GetText, extd.getterminal(0))
                    menu("Clear terminal")
                    te.doupd()
                    Assert.DoesNotContain("5000", te.Text & CStr(te.GetType.GetField("shown", bf).GetValue(te)))
                    Clipboard.SetText("p")
                    menu("Paste to terminal")
                    Assert.Equal(AscW("p"c), CType(d.com, simulateC).charin())
                End Sub)
        ' a click gives the terminal the keyboard: keys go to the running program
        xdo(Function() sheet.PointToScreen(tp), "type k")
        App.run(Sub()
                    Dim te = CType(t.cgui, terminalGUI).te
                    Assert.True(sheet.Controls.Contains(te) AndAlso te.Visible)
                    Assert.Equal(AscW("k"c), CType(d.com, simulateC).charin())
                    srv.dostop()
                End Sub)
        App.pump(1500)
        App.run(Sub() ready())
    End Sub

    ' repeat until a character waits: a key typed into the terminal block ends the loop and is read
    <Fact>
    Public Sub RepeatUntilACharacterWaitsEndsWhenAKeyIsTyped()
        Dim t As blockC = Nothing
        App.run(Sub() ready())
        App.pump(600)
        App.run(Sub()
                    curhw.runtype = runE.sim
                    Dim u = add("block.repeat_until", add("block.start", Nothing, 0), 0)
                    add("block.wait_time", u, 1, "50")
                    drag.createfromlib(mlib.find("terminal.rxavailable"), New Point(1000, 600))
                    action.insertb(drag.fgndItems(0), u.bParam(0))
                    drag.clear()
                    add("terminal.str", u, 0, """got""")
                    t = drop("gui", "gui.terminal", New Point(550, 450))
                    clickrun()
                End Sub)
        App.pump(1000)
        App.run(Sub() Assert.Equal("", extd.getterminal(0)))
        ' f, the File menu's letter, goes to the program too
        xdo(Function() sheet.PointToScreen(New Point(t.cgui.rect.X + 20, t.cgui.rect.Y + 40)), "type f")
        Assert.True(App.pumpUntil(Function() extd.getterminal(0) = "got"), extd.getterminal(0))
        App.run(Sub()
                    Assert.Equal(AscW("f"c), CType(d.com, simulateC).charin())
                    srv.dostop()
                    ready()
                End Sub)
    End Sub

    ' toolbar Pause, then Pause again: the same run goes on, its output and live values stay
    <Fact>
    Public Sub PauseAndResumeGoOnWithTheSameRun()
        Dim vb As blockC = Nothing
        App.run(Sub() ready())
        App.pump(600)
        App.run(Sub()
                    curhw.runtype = runE.sim
                    Dim s = add("terminal.str", add("vars.set_var", add("block.start", Nothing, 0), 0, "x", "11"), 0, """hi """)
                    add("block.wait_time", add("terminal.dec", add("block.wait_time", s, 0, "1500"), 0, "x"), 0, "5000")
                    vb = drop("gui", "gui.values", New Point(550, 150))
                    drop("gui", "gui.terminal", New Point(550, 450))
                    clickrun()
                End Sub)
        Assert.True(App.pumpUntil(Function() extd.getterminal(0) = "hi "), extd.getterminal(0))
        xdotool(clickat(mm.pauseb))
        App.pump(500)
        xdotool(clickat(mm.pauseb))
        Assert.True(App.pumpUntil(Function() extd.getterminal(0) = "hi 11"), extd.getterminal(0))
        App.run(Sub()
                    Assert.True(count(shot(), vb.cgui.rect, Color.Yellow) > 100, "values")
                    srv.dostop()
                End Sub)
        App.pump(1500)
        App.run(Sub() ready())
    End Sub

    <Fact>
    Public Sub TerminalBlockShowsWhatEachRunPrints()
        Dim t As blockC = Nothing
        App.run(Sub() ready())
        App.pump(600)
        App.run(Sub()
                    curhw.runtype = runE.sim
                    add("block.wait_time", add("terminal.str", add("block.start", Nothing, 0), 0, """hello"""), 0, "100")
                    t = drop("gui", "gui.terminal", New Point(550, 450))
                End Sub)
        For Each r In {1, 2}
            clickrun()
            App.pump(1500)
            App.run(Sub()
                        Dim te = CType(t.cgui, terminalGUI).te
                        Assert.Equal("hello", CStr(te.GetType.GetField("shown", bf).GetValue(te)))
                        srv.dostop()
                    End Sub)
            App.pump(800)
        Next
        App.run(Sub() ready())
    End Sub

    <Fact>
    Public Sub BackgroundVideoAndProgramInfoDrawAndOpenTheirDialogs()
        Dim pi As blockC = Nothing
        Dim row = Function(i As Integer) New Point(pi.cgui.rect.X + 20, pi.cgui.rect.Y + pi.cgui.myFont.Height + 6 + i * pi.cgui.myFont.Height)
        App.run(Sub() ready())
        App.pump(600)
        App.run(Sub()
                    ' a block dropped on a background becomes its kid and is drawn inside it
                    Dim bg = drop("gui", "gui.background", New Point(300, 150))
                    Dim w = drop("control", "block.wait_time", New Point(400, 250))
                    Assert.Contains(w, bg.nB)
                    Assert.True(count(shot(), bg.cgui.rect, Color.Orange) > 100, "kid")
                    ' the video block shows the frame of the tv stream
                    Dim vi = drop("gui", "gui.video", New Point(800, 150))
                    Dim fr(143999) As Byte
                    For i = 2 To fr.Length - 1 Step 3
                        fr(i) = 255
                    Next
                    extd.tv.data = fr
                    extd.tv.len = fr.Length
                    Assert.True(count(shot(), vi.cgui.rect, Color.FromArgb(255, 0, 0)) > 1000, "frame")
                    extd.tv.data = New Byte() {}
                    extd.tv.len = 0
                    ' the program info's More opens its dialog; the title takes a text box
                    pi = drop("gui", "gui.showvars", New Point(800, 450))
                    click(row(4))
                    Assert.IsType(GetType(guiInfo), top())
                    top().close()
                End Sub)
        xdo(Function() sheet.PointToScreen(row(0)), "type Rover", "key Return")
        App.run(Sub() Assert.Equal("Rover", pifo.name))
        App.run(Sub() ready())
    End Sub

    ' the text s typed into cell (r, col) of grid g, as a user edits it
    Private Shared Sub edit(g As DataGridView, r As Integer, col As Integer, s As String)
        g.CurrentCell = g.Rows(r).Cells(col)
        g.BeginEdit(True)
        g.EditingControl.Text = s
        g.NotifyCurrentCellDirty(True)
        g.EndEdit()
    End Sub
    ' the screen point of column col in the last row of grid g that fits
    Private Shared Function cell(g As DataGridView, col As Integer, fits As Func(Of DataGridViewRow, Boolean)) As Point
        Dim rw = g.Rows.Cast(Of DataGridViewRow).Last(fits)
        Return g.PointToScreen(g.GetCellDisplayRectangle(col, rw.Index, False).Location) + New Size(20, 5)
    End Function
    ' a user's click at the point at gives (read on the program's thread), then keys (xdotool)
    Private Shared Sub xdo(at As Func(Of Point), ParamArray k() As String)
        Dim p As Point
        App.run(Sub() p = at())
        App.xdotool({String.Format("mousemove {0} {1} click 1", p.X, p.Y)}.Concat(k).ToArray)
    End Sub

    <Fact>
    Public Sub ProgramInfoDialogsRenameAVariableAddAnArrayAndAnImport()
        Dim g As DataGridView = Nothing, pi As blockC = Nothing, rb As Button = Nothing
        Dim lib1 = IO.Path.Combine(IO.Path.GetTempPath, "lib1.spin"), lib2 = lib1.Replace("lib1", "lib2")
        IO.File.WriteAllText(lib1, "pub blink(pin)" & vbCrLf)
        IO.File.WriteAllText(lib2, "pub blank(pin)" & vbCrLf)
        Dim row = Function(i As Integer) New Point(pi.cgui.rect.X + 20, pi.cgui.rect.Y + pi.cgui.myFont.Height + 6 + i * pi.cgui.myFont.Height)
        Dim shown = Function(n As String) CType(pi.cgui.GetType.GetField(n, bf).GetValue(pi.cgui), GUIBase.wizardgui.paramI).value
        App.run(Sub() ready())
        App.pump(600)
        App.run(Sub()
                    add("vars.set_var", add("block.start", Nothing, 0), 0, "x", "1")
                    pi = drop("gui", "gui.showvars", New Point(800, 450))
                    ' Variables: a comment for x, then a new name; the code declares it under that name
                    click(row(1))
                    g = ctl(top(), "varV")
                    edit(g, 0, 1, "how fast")
                    edit(g, 0, 0, "speed")
                    press(top(), "OK_Button")
                    Assert.Contains("long speed':how fast", UIcodeGen.cgd("var"))
                    ' Arrays: a name typed into the empty row (keys of a user, on the screen); one removed just after
                    click(row(2))
                    g = ctl(top(), "varV")
                End Sub)
        xdo(Function() cell(g, 0, Function(x) x.IsNewRow), "type buf", "key Return")
        App.run(Sub()
                    click(row(2))
                    g = ctl(top(), "varV")
                    rb = ctl(top(), "removeB")
                End Sub)
        ' a click on another row ends the edit; the new row is then picked and removed
        xdo(Function() cell(g, 0, Function(x) x.IsNewRow), "type tmp")
        xdo(Function() cell(g, 1, Function(x) x.Index = 0))
        xdo(Function() cell(g, 0, Function(x) "tmp".Equals(x.Cells(0).Value)))
        App.run(Sub()
                    ' renamed to the name of the other array: refused with a message, both stay
                    edit(g, g.CurrentCell.RowIndex, 0, "buf")
                    Assert.True(definedArrays.ContainsKey("tmp") AndAlso definedArrays.ContainsKey("buf"))
                    Assert.IsType(Of MessageBox2)(top())
                    CType(top(), MessageBox2).close()
                End Sub)
        xdo(Function() rb.PointToScreen(New Point(rb.Width \ 2, rb.Height \ 2)))
        App.run(Sub()
                    press(top(), "OK_Button")
                    sheet.Refresh()
                    Assert.Equal("buf[10]", shown("arrayT"))
                    ' Import: Browse picks a file (typed into the file dialog); its function joins the palette
                    click(row(3))
                    rb = ctl(top(), "browseB")
                End Sub)
        filedialog(clickat(rb, New Point(5, 5)), lib1)
        App.run(Sub()
                    press(top(), "OK_Button")
                    mlib.setmode("functions")
                    Assert.Contains(mlib.curblocks.Cast(Of blockC), Function(b) b.l.clas.Contains("blink"))
                    sheet.Refresh()
                    Assert.Equal("lib1", shown("importT"))
                    ' Import: a path typed into the empty row
                    click(row(3))
                    g = ctl(top(), "varV")
                End Sub)
        xdo(Function() cell(g, 0, Function(x) x.IsNewRow), "type " & lib2, "key Return")
        App.run(Sub()
                    sheet.Refresh()
                    Assert.Equal("lib1,lib2", shown("importT"))
                    click(row(3))
                    g = ctl(top(), "varV")
                    rb = ctl(top(), "removeB")
                End Sub)
        ' sorted by file, last first (two clicks on the header), lib2's row picked and removed
        xdo(Function() g.PointToScreen(g.GetCellDisplayRectangle(0, -1, False).Location + New Size(20, 5)), "sleep 1")
        xdo(Function() g.PointToScreen(g.GetCellDisplayRectangle(0, -1, False).Location + New Size(20, 5)))
        xdo(Function() cell(g, 0, Function(x) Convert.ToString(x.Cells(0).Value).Contains("lib2")))
        xdo(Function() rb.PointToScreen(New Point(rb.Width \ 2, rb.Height \ 2)))
        App.run(Sub()
                    press(top(), "OK_Button")
                    sheet.Refresh()
                    Assert.Equal("lib1", shown("importT"))
                End Sub)
        App.run(Sub()
                    definedVars.Remove("speed")
                    definedArrays.Remove("buf")
                    importL.fileL.RemoveAll(Function(f) f.abs_file = lib1 OrElse f.abs_file = lib2)
                    importL.update(True, curTab.dir)
                    ready()
                End Sub)
    End Sub

    <Fact>
    Public Sub PluginDllAndXmlInThePluginFolderAddAGuiBlockToThePalette()
        App.run(Sub() ready())
        ' a plug-in: GuiDemo.dll with a gui class whose name is "demo", and its GuiDemo.xml with the block
        Dim ab = AppDomain.CurrentDomain.DefineDynamicAssembly(New Reflection.AssemblyName("GuiDemo"), Reflection.Emit.AssemblyBuilderAccess.Save, extd.plugindir)
        Dim tb = ab.DefineDynamicModule("GuiDemo", "GuiDemo.dll").DefineType("GuiDemo", Reflection.TypeAttributes.Public, GetType(GUIBase.gui))
        With tb.DefineConstructor(Reflection.MethodAttributes.Public, Reflection.CallingConventions.Standard, Type.EmptyTypes).GetILGenerator
            .Emit(Reflection.Emit.OpCodes.Ldarg_0)
            .Emit(Reflection.Emit.OpCodes.Call, GetType(GUIBase.gui).GetConstructor(Type.EmptyTypes))
            .Emit(Reflection.Emit.OpCodes.Ldarg_0)
            .Emit(Reflection.Emit.OpCodes.Ldstr, "demo")
            .Emit(Reflection.Emit.OpCodes.Stfld, GetType(GUIBase.gui).GetField("name"))
            .Emit(Reflection.Emit.OpCodes.Ret)
        End With
        tb.CreateType()
        ab.Save("GuiDemo.dll")
        Dim dll = IO.Path.Combine(extd.plugindir, "GuiDemo.dll")
        Dim xml = dll.Replace(".dll", ".xml")
        IO.File.WriteAllText(xml, "<blocks><tab name=""gui""><node class=""gui.demo"" name=""demo"" shape=""6"" code=""{demo:$1}""><param name=""size"" type=""size"" value=""100,60""/></node></tab></blocks>")
        Try
            App.run(Sub()
                        GetType(main).Assembly.GetType("blocks.files").GetMethod("doDlls12").Invoke(Nothing, Nothing)
                        Assert.Equal("GuiDemo.dll", globals.cguif("demo"))
                        ' the program's own blocks stay registered after the plug-ins
                        Assert.Equal(GetType(terminalGUI), globals.cguil("terminal"))
                        ' the palette, loaded again as the program loads it for its hardware, has the block;
                        ' placed on the sheet, it is the plug-in's panel
                        mlib.load(True)
                        Assert.Equal("GuiDemo", drop("gui", "gui.demo", New Point(400, 200)).cgui.GetType.FullName)
                        ready()
                    End Sub)
        Finally
            globals.cguil.Remove("demo")
            globals.cguif.Remove("demo")
            globals.addxml.Remove(xml)
            IO.File.Delete(dll)
            IO.File.Delete(xml)
            App.run(Sub() mlib.load(True))
        End Try
    End Sub
End Class
