' Running programs in the built-in simulator: the mode, Run/Stop, debugging, the interpreter, the
' simulated robot and its field, Raspberry Pi pins. Blocks are taken from the palette and joined
' as the sheet joins them; each test removes its blocks and stops its run.
Public Class SimTests
    Private placed As New List(Of blockC)

    ' a block of class cls, its parameters set to vals, joined into slot kid of after
    Private Function place(cls As String, after As blockC, kid As Integer, ParamArray vals() As String) As blockC
        drag.createfromlib(mlib.find(cls), New Point(100, 100))
        Dim b As blockC = drag.fgndItems(0)
        For i = 0 To vals.Length - 1
            action.doparam(b.bParam(i), vals(i), -1, True, True)
        Next
        If after IsNot Nothing Then action.insertb(b, after, kid)
        placed.Add(b)
        Return b
    End Function

    ' a chain under a start block: each step is "class|param|param..."
    Private Function program(ParamArray steps() As String) As List(Of blockC)
        Dim l As New List(Of blockC)
        Dim prev = place("block.start", Nothing, 0)
        For Each s In steps
            Dim p = s.Split("|"c)
            prev = place(p(0), prev, 0, p.Skip(1).ToArray)
            l.Add(prev)
        Next
        Return l
    End Function

    ' the interpreter (a field of the program's module emulatorglob, which tests cannot name)
    Private Shared Function emu() As emulator
        Return GetType(emulator).Assembly.GetType("blocks.emulatorglob").GetField("emu").GetValue(Nothing)
    End Function
    Private Shared Function status() As String
        Return App.form.Controls.Find("statusL", True)(0).Text
    End Function
    Private Shared Function term() As String
        Return extd.getterminal(0)
    End Function

    Private Sub run(cmd As String, Optional rt As runE = runE.sim)
        App.run(Sub()
                    ' the user closes the Welcome screen (an in-window dialog) first
                    While App.form.winStack.Count > 0
                        App.form.winStack.Last.cc.close()
                    End While
                    curhw.runtype = rt
                End Sub)
        ' a user's click on the toolbar button cmd, else on Debug > cmd
        Dim bt = toolbar(cmd)
        If bt IsNot Nothing Then xdotool(clickat(bt)) Else clickmenu("Debug", If(cmd = "Debug", "Start Debugging", cmd))
    End Sub

    ' Run clicked, and what the terminal holds once the run has printed and ended by itself
    Private Function printedByARun() As String
        run("Run")
        Assert.True(pumpUntil(Function() term() > "" AndAlso Not emulator.run, 8000), term())
        App.pump(500)
        Return term()
    End Function

    Private Sub cleanup()
        App.run(Sub()
                    mm.doCmd("Stop")
                    selected.Clear()
                    selected.AddRange(placed)
                    sheet.doCmd("Delete")
                End Sub)
        pumpUntil(Function() Not emulator.run, 3000)
        App.pump(300)
        placed.Clear()
    End Sub

    <Fact>
    Public Sub ModeDialogChoosesHowRunWorksAndTheToolbarShowsIt()
        Try
            App.run(Sub()
                        While App.form.winStack.Count > 0
                            App.form.winStack.Last.cc.close()
                        End While
                        curhw.runtype = runE.device
                    End Sub)
            xdotool(clickat(runM.portdrop))
            App.run(Sub()
                        ' it opens with the current mode checked, and stays open
                        Assert.IsType(Of runM)(App.form.winStack.Last.cc)
                        Assert.True(CType(App.form.Controls.Find("RadioButton1", True).Last, RadioButton).Checked)
                    End Sub)
            xdotool(clickat(App.form.Controls.Find("RadioButton4", True).Last, New Point(6, 6)))
            App.run(Sub()
                        Assert.Equal(runE.sim, curhw.runtype)
                        Assert.Equal("Mode=Simulator", runM.portdrop.Text)
                        Assert.Empty(App.form.winStack)
                    End Sub)
        Finally
            App.run(Sub()
                        If App.form.winStack.Count > 0 Then App.form.winStack.Last.cc.close()
                    End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub RunPrintsSetsVariablesWaitsAndDrivesTheSimulatedRobot()
        Try
            App.run(Sub() program("terminal.str|""hi """, "vars.set_var|x|5", "vars.add_value|2|x", "block.wait_time|200",
                                  "motion.motor.mm|100|0", "terminal.dec|x", "motion.motor.turn|90|0", "terminal.dec|x*10"))
            run("Run")
            Assert.True(pumpUntil(Function() status() = "Emulating", 8000), status())
            Assert.True(pumpUntil(Function() term() = "hi 770", 8000), term())
            Assert.True(pumpUntil(Function() Not emulator.run, 8000))
            ' 100 mm straight ahead (heading 0 is +x), then a quarter turn on the spot
            Assert.InRange(emu().bot.x, 5000, 30000)
            Assert.InRange(Math.Abs(emu().bot.y), 0, 1000)
            Assert.InRange(Math.Abs(emu().bot.dir), 1.3, 1.8)
        Finally
            cleanup()
        End Try
    End Sub

    ' a stop block in a function that a start stack calls ends the run: what follows the call does not run
    <Fact>
    Public Sub StopInACalledFunctionEndsTheRun()
        Try
            App.run(Sub()
                        App.ready()
                        place("block.stop", place("block.function", Nothing, 0, "halt"), 0)
                        mlib.setmode("functions") ' the palette offers the function's call block
                    End Sub)
            App.pump(300)
            App.run(Sub()
                        program("terminal.str|""a""", "functions::halt", "terminal.str|""b""")
                    End Sub)
            Assert.Equal("a", printedByARun())
        Finally
            cleanup()
        End Try
    End Sub

    ' a return ends only the task or state that a loop calls, and the loop goes on
    <Fact>
    Public Sub ReturnInACalledTaskOrStateEndsOnlyIt()
        Try
            App.run(Sub()
                        Dim s = program("block.repeat_count|2", "block.repeat_count|2")
                        place("block.call_task", s(0), 1, "t")
                        place("block.call_state", s(1), 1, "st")
                        place("block.return", place("terminal.str", place("block.task", Nothing, 0, "t"), 0, """t"""), 0)
                        place("block.return", place("terminal.str", place("block.state", Nothing, 0, "idle"), 0, """s"""), 0)
                    End Sub)
            Assert.Equal("ttss", printedByARun())
        Finally
            cleanup()
        End Try
    End Sub

    <Fact>
    Public Sub DebugStopsAtABreakpointStepsResumesAndStops()
        Try
            Dim bl As List(Of blockC) = Nothing
            App.run(Sub()
                        bl = program("terminal.str|""a""", "terminal.str|""b""", "terminal.str|""c""", "terminal.str|""d""", "block.wait_time|5000")
                        bl(1).breakpoint = True
                    End Sub)
            run("Debug")
            ' paused on the breakpoint's block, drawn highlighted
            Assert.True(pumpUntil(Function() term() = "a" AndAlso drw.drawPausedParams.Any(Function(p) p.myBlock Is bl(1)), 8000), term())
            App.pump(300)
            Assert.Equal("a", term())
            run("Single Step")
            Assert.True(pumpUntil(Function() term() = "ab" AndAlso status() = "Paused" AndAlso drw.drawPausedParams.Any(Function(p) p.myBlock Is bl(2)), 8000), status() & term())
            App.pump(300)
            Assert.Equal("ab", term())
            run("Pause")
            Assert.True(pumpUntil(Function() term() = "abcd" AndAlso status() = "Emulating", 8000), status() & term())
            Assert.True(emulator.run)
            run("Stop")
            Assert.True(pumpUntil(Function() status() = "Stopped" AndAlso Not emulator.run, 8000), status())
            run("Clear Breakpoints")
            Assert.False(bl(1).breakpoint)
        Finally
            cleanup()
        End Try
    End Sub

    <Fact>
    Public Sub InterpreterRunsLoopsConditionsTasksAndSensors()
        Try
            App.run(Sub()
                        Dim s = program("vars.set_var|n|0")
                        Dim rep = place("block.repeat_count", s(0), 0, "3")
                        place("vars.add_value", rep, 1, "1", "n")
                        Dim ifb = place("block.if", rep, 0, "n = 3")
                        place("terminal.str", ifb, 1, """three """)
                        Dim ct = place("block.call_task", ifb, 0, "t")
                        Dim pr = place("terminal.dec", ct, 0, "n")
                        ' sensor port 0 reads the simulated robot's x while it drives
                        Dim pw = place("motion.motor.set_power", pr, 0, "300", "300")
                        Dim sd = place("terminal.dec", place("block.wait_time", pw, 0, "300"), 0, "")
                        Dim se = place("sense.touch", Nothing, 0, "0")
                        action.insertb(se, sd.bParam(0))
                        placed.Remove(se)
                        Dim tk = place("block.task", Nothing, 0, "t")
                        place("terminal.str", tk, 0, """task """)
                    End Sub)
            run("Run")
            Assert.True(pumpUntil(Function() Text.RegularExpressions.Regex.IsMatch(term(), "^three task 3[1-9]\d+$"), 8000), term())
        Finally
            cleanup()
        End Try
    End Sub

    ' conditions give what the interpreter reads as true: loops while and until, a when block
    <Fact>
    Public Sub WhileUntilAndWhenConditionsHold()
        Try
            App.run(Sub()
                        Dim s = program("vars.set_var|x|0", "vars.set_var|y|0")
                        Dim w = place("block.repeat_while", s(1), 0, "x < 5")
                        place("vars.add_value", w, 1, "1", "x")
                        Dim u = place("block.repeat_until", w, 0, "x > 7")
                        place("vars.add_value", u, 1, "1", "x")
                        place("terminal.dec", place("block.wait_time", u, 0, "300"), 0, "x * 10 + y")
                        place("vars.set_var", place("block.event", Nothing, 0, "x = 8"), 0, "y", "1")
                    End Sub)
            run("Run")
            Assert.True(pumpUntil(Function() term() = "81", 8000), term())
        Finally
            cleanup()
        End Try
    End Sub

    ' a start stack that starts a task, a second start stack and a when block all run, Run after Run
    <Fact>
    Public Sub EveryStackRunsWhenAStartStackStartsATask()
        Try
            App.run(Sub()
                        program("block.start_task|t")
                        program("terminal.str|""S""")
                        place("terminal.str", place("block.task", Nothing, 0, "t"), 0, """T""")
                        place("terminal.str", place("vars.set_var", place("block.event", Nothing, 0, "w = 0"), 0, "w", "1"), 0, """W""")
                    End Sub)
            For i = 1 To 6
                run("Run")
                Assert.True(pumpUntil(Function() {"T", "S", "W"}.All(Function(x) term().Contains(x)) AndAlso term().Length = 3, 8000), i & ": " & term())
                App.pump(300)
                Assert.Equal(0, App.form.winStack.Count)
                run("Stop")
                Assert.True(pumpUntil(Function() status() = "Stopped" AndAlso Not emulator.run, 8000), status())
            Next
        Finally
            cleanup()
        End Try
    End Sub

    ' the move block as the palette gives it, then the turn that Control's Left writes and Insert puts on the sheet
    <Fact>
    Public Sub MoveGoesAheadAndControlsLeftTurnsLeft()
        Try
            Dim mv As blockC = Nothing
            App.run(Sub() mv = program("motion.motor.mm")(0))
            run("Control")
            Assert.True(pumpUntil(Function() App.form.winStack.Count > 0 AndAlso TypeOf App.form.winStack.Last.cc Is InteractC, 8000))
            App.run(Sub()
                        Dim f = App.form.winStack.Last.cc
                        press(f, "Button5")
                        press(f, "insertB")
                        press(f, "OK_Button")
                        Dim t = _blks.Last(Function(b) b.l.clas = "motion.motor.turn")
                        placed.Add(t)
                        Assert.Equal("left", t.bParam(1).value)
                        action.insertb(t, mv, 0)
                    End Sub)
            run("Run")
            Assert.True(pumpUntil(Function() Not emulator.run, 8000))
            ' 100 mm straight ahead (heading 0 is +x), then 100 degrees to the left (counter-clockwise on the field)
            Assert.InRange(emu().bot.x, 5000, 30000)
            Assert.InRange(Math.Abs(emu().bot.y), 0, 1000)
            Assert.InRange(emu().bot.dir, -2.0, -1.5)
        Finally
            cleanup()
        End Try
    End Sub

    ' a function made on the sheet with a user's drags, clicks and keys: its calls run it, the functions tab offers
    ' it with its parameter, a rename renames its calls, and all of it stays after Save, Close and Open
    <Fact>
    Public Sub FunctionOnTheSheetIsCalledOfferedRenamedAndKept()
        Dim f = IO.Path.Combine(IO.Path.GetTempPath(), "fn" & Guid.NewGuid.ToString("N") & ".12b")
        Dim fn As blockC = Nothing, pr As blockC = Nothing, pt As Point
        Dim below = Function(b As blockC) New Point(b.bx + sheet.X + 2, b.by + sheet.Y + b.bLength + 2)
        Dim callers = Function() String.Join(",", mlib.tabL("functions").secL("").blkL.Where(Function(b) b.iscaller).Select(Function(b) b.nameArg))
        ' a click on parameter i of block b, then v typed and Enter
        Dim edit = Sub(b As blockC, i As Integer, v As String)
                       App.run(Sub()
                                   sheet.Refresh()
                                   pt = New Point(b.bParam(i).xs + 3, b.bParam(i).ymid)
                               End Sub)
                       xdotool(clickat(sheet, pt), "type """ & v & """", "key Return")
                   End Sub
        Dim runs = Sub(t As String)
                       run("Run")
                       Assert.True(pumpUntil(Function() term() = t AndAlso Not emulator.run, 15000), term())
                   End Sub
        Try
            App.run(Sub()
                        App.ready()
                        dragto(libpt("functions", "block.function"), New Point(300, 60))
                        fn = _blks.Last
                        dragto(libpt("functions", "block.return"), below(fn))
                        dragto(libpt("control", "block.start"), New Point(300, 200))
                        Dim st = _blks.Last
                        dragto(libpt("terminal", "terminal.dec"), below(st))
                        pr = st.nB(0)
                        dragto(libpt("terminal", "terminal.dec"), below(pr))
                    End Sub)
            edit(fn, 0, "dbl")
            edit(fn, 1, "n")
            edit(fn.nB(0), 0, "n * 2")
            edit(pr, 0, "dbl(21)")
            App.run(Sub()
                        Assert.Equal("dbl($)", callers())
                        Dim p = pr.nB(0).bParam(0), c = mlib.find("functions::dbl($)")
                        dragto(libpt("functions", "functions::dbl($)"), New Point(p.xmid - c.bWidth \ 2 + 2, p.ymid - c.bTopHeight \ 2 + 2))
                    End Sub)
            edit(pr.nB(0).bParam(0).iblock(0), 0, "5")
            runs("4210")
            edit(fn, 0, "twice")
            Assert.Equal("twice($)", pr.bParam(0).iblock(0).nameArg)
            runs("4210")
            saveCloseOpen(f)
            App.run(Sub() Assert.Equal("twice($)", callers()))
            runs("4210")
        Finally
            App.run(Sub()
                        mm.doCmd("Stop")
                        App.ready()
                    End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub ProblemIsShownOnItsBlock()
        Try
            Dim bl As List(Of blockC) = Nothing
            App.run(Sub() bl = program("terminal.str|""x""", "block.wait_time|1000", "terminal.dec|1 +* 2", "terminal.str|""y"""))
            run("Run")
            Assert.True(pumpUntil(Function() term() = "x" AndAlso Not emulator.run, 8000), term())
            App.pump(300)
            Assert.Equal("x", term())
            Assert.Contains(bl(2), drw.drawPausedParams.Select(Function(p) p.myBlock))
        Finally
            cleanup()
        End Try
    End Sub

    <Fact>
    Public Sub SimFieldDrawsItsWallsAndTheRobot()
        App.run(Sub()
                    Dim b = place("ui.sim", Nothing, 0, "line 0,0 60,0")
                    Dim vp = b.bParam(0).vp
                    Using bmp As New Bitmap(200, 200), g = Graphics.FromImage(bmp)
                        vp.measure()
                        vp.draw(g, 0, 0)
                        ' the wall runs right from the centre; the robot's heading line crosses it
                        Assert.Equal(Color.Red.ToArgb, bmp.GetPixel(150, 100).ToArgb)
                        Assert.Equal(Color.Black.ToArgb, bmp.GetPixel(100, 107).ToArgb)
                        Assert.Equal(Color.Yellow.ToArgb, bmp.GetPixel(150, 150).ToArgb)
                    End Using
                End Sub)
        cleanup()
    End Sub

    <Fact>
    Public Sub RaspberryPiPinsWriteTheGpioFiles()
        Dim root = IO.Path.Combine(IO.Path.GetTempPath(), "gpio" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(root)
        Environment.SetEnvironmentVariable("GPIO_ROOT", root)
        Dim old As compilerC = Nothing
        Try
            App.run(Sub()
                        old = d
                        d = New vplib.rpiC
                        program("pins.set_high|17", "pins.set_low|18")
                    End Sub)
            run("Run")
            Assert.True(pumpUntil(Function() IO.File.Exists(IO.Path.Combine(root, "gpio18", "value")), 8000))
            Assert.Equal("1", IO.File.ReadAllText(IO.Path.Combine(root, "gpio17", "value")))
            Assert.Equal("out", IO.File.ReadAllText(IO.Path.Combine(root, "gpio17", "direction")))
            Assert.Equal("0", IO.File.ReadAllText(IO.Path.Combine(root, "gpio18", "value")))
        Finally
            cleanup()
            App.run(Sub() d = old)
            Environment.SetEnvironmentVariable("GPIO_ROOT", Nothing)
        End Try
    End Sub
End Class
