' Devices: the port choice, compile and upload to the stand-in board, a compile error on its block, Control
' Device and the Device Manager.
Public Class DeviceTests
    Private Shared ReadOnly brd As board.StandInBoard = board.StandInBoard.the

    Private Shared Function status() As String
        Return App.form.Controls.Find("statusL", True)(0).Text
    End Function
    Private Shared Function ctl(n As String) As Control
        Return App.form.Controls.Find(n, True)(0)
    End Function

    ' closes the dialogs over the sheet (the Welcome screen), opens the example f (blink) of sample folder board in
    ' Device mode and picks port p through Device > Configure Com Port
    Private Shared rt0 As runE
    Private Shared Sub openblink(p As String, Optional board As String = "DemoBoard", Optional f As String = "blink.12b")
        While App.form.winStack.Count > 0
            App.form.winStack(App.form.winStack.Count - 1).cc.close()
        End While
        ' a "close all" left unfinished by another test would make each tab close close them all, and a
        ' dialog it closed without its close event would leave the state of an open one
        tabC.closeal = False
        extd.stresult = stresults.ok
        globals.gfn = IO.Path.Combine(extd.docsdir, "samples", board, f)
        globals.loadgfn()
        rt0 = curhw.runtype
        curhw.runtype = runE.device
        App.xdotool(App.clickat(vplib.PortManager.portdrop))
        App.xdotool(App.clickat(vplib.PortManager.portdrop.DropDownItems.Cast(Of ToolStripItem).First(Function(it) it.Text = p)))
    End Sub
    ' a user's click on tab i of the Device Manager, and on its OK when ok
    Private Shared Sub picktab(i As Integer, Optional ok As Boolean = True)
        Dim t = CType(ctl("dev_tab"), TabControl), r As Rectangle
        App.run(Sub() r = t.GetTabRect(i))
        App.xdotool(App.clickat(t, New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)))
        If ok Then App.xdotool(App.clickat(ctl("OK_Button"), New Point(5, 5)))
    End Sub
    ' a user's click on the toolbar button with text t
    Private Shared Sub click(t As String)
        App.xdotool(App.clickat(toolbar(t)))
    End Sub

    ' a user's click on Run of an NXT program; once it runs, nbc's .rxe is on the board
    Private Shared Sub runnxt()
        click("Run")
        Assert.True(App.pumpUntil(Function() status() = "Running", 60000), status())
        App.run(Sub()
                    Assert.Equal("", d.lresult.Compile.Error)
                    Assert.Equal("MindstormsNXT", Text.Encoding.ASCII.GetString(brd.ram, 0, 13))
                End Sub)
    End Sub

    ' a new program of the stacks s, each "class=parameter;parameter,class=..." from its top block down (an empty
    ' parameter keeps its default), the blocks made as when dropped from the palette
    Private Shared Sub program(ParamArray s As String())
        mm.doCmd("New")
        For Each st In s
            Dim prev As blockC = Nothing
            For Each c In st.Split(","c)
                drag.createfromlib(mlib.find(c.Split("="c)(0)), New Point(100, 100))
                Dim b As blockC = drag.fgndItems(0), v = c.Split("="c).Skip(1).SelectMany(Function(x) x.Split(";"c)).ToArray
                For i = 0 To v.Length - 1
                    If v(i) > "" Then action.doparam(b.bParam(i), v(i), -1, True, True)
                Next
                If prev IsNot Nothing Then action.insertb(b, prev, 0)
                prev = b
            Next
        Next
        drag.fgndItems.Clear()
    End Sub

    ' the mode as it was, the example closed
    Private Shared Sub done()
        curhw.runtype = rt0
        curTab.doclose(DialogResult.No)
    End Sub

    <Fact>
    Public Sub BurnRunResetAndStopOnTheBoard()
        App.run(Sub()
                    openblink("Board")
                    Assert.Equal("Port=Board", vplib.PortManager.portdrop.Text)
                End Sub)
        click("Burn")
        App.pumpUntil(Function() status() = "Running")
        Dim burnt As Byte() = Nothing, r As Integer
        App.run(Sub()
                    Assert.Equal("Running", status())
                    Assert.Equal("SPIN", Text.Encoding.ASCII.GetString(brd.eeprom, 0, 4))
                    Assert.EndsWith("loaded into EEPROM", d.lresult.build)
                    Assert.Contains("program started", extd.getterminal(0))
                    burnt = brd.eeprom
                End Sub)
        click("Run")
        App.run(Sub()
                    Assert.EndsWith("loaded into RAM", d.lresult.build)
                    Assert.Same(burnt, brd.eeprom)
                    r = brd.resets
                End Sub)
        ' a reset loses the program in RAM and starts the burnt one
        App.clickmenu("Device", "Reset Hardware")
        App.run(Sub()
                    Assert.Equal(r + 1, brd.resets)
                    Assert.Same(burnt, brd.ram)
                End Sub)
        click("Disconnect")
        App.run(Sub() Assert.False(d.connected))
        App.clickmenu("Device", "Connect/Disconnect")
        App.run(Sub() Assert.True(d.connected))
        App.clickmenu("Device", "Connect/Disconnect")
        App.run(Sub() Assert.False(d.connected))
        click("Stop")
        App.pumpUntil(Function() status() = "Stopped")
        App.run(Sub()
                    Assert.Equal("Stopped", status())
                    Assert.NotSame(brd.eeprom, brd.ram)
                    done()
                End Sub)
    End Sub

    <Fact>
    Public Sub CompileErrorIsShownOnItsBlock()
        Dim n As Integer
        App.run(Sub()
                    openblink("Board")
                    Dim b = globals._blks.First(Function(x) x.l.clas = "pins.set_high")
                    action.doparam(b.bParam(0), "(16", -1, True, True)
                    n = brd.loads
                End Sub)
        click("Run")
        App.run(Sub()
                    Dim b = globals._blks.First(Function(x) x.l.clas = "pins.set_high")
                    Assert.Equal(n, brd.loads)
                    Assert.True(d.lresult.Compile.line > 0)
                    Assert.EndsWith("'#" & b.id, d.lresult.Compile.l2)
                    Assert.Same(b, drw.drawPausedParams.Single.myBlock)
                    sheet.clearbug()
                    done()
                End Sub)
    End Sub

    ' what is not loaded: a compile-only run, and a port on which no board answers
    <Fact>
    Public Sub NothingLoadsWithoutABoardOrWhenOnlyCompiling()
        Dim n As Integer
        App.run(Sub()
                    openblink("Board")
                    n = brd.loads
                    mm.doCmd("Compile")
                    Assert.Equal("", d.lresult.Compile.Error)
                    Assert.Equal(n, brd.loads)
                    d.portd = portd.findcfg("/dev/ttyS0")
                End Sub)
        click("Run")
        App.run(Sub()
                    Assert.StartsWith("No device found on port", d.lresult.Compile.Error)
                    Assert.Equal(n, brd.loads)
                    sheet.clearbug()
                    d.portd = portd.findcfg("Board")
                    done()
                End Sub)
    End Sub

    <Fact>
    Public Sub ControlDeviceDrivesTheBoardAndInsertsTheScript()
        Dim bt = Function(c As String) App.clickat(ctl(c), New Point(5, 5))
        App.run(Sub() openblink("Board"))
        click("Control")
        Assert.True(App.pumpUntil(Function() App.form.Controls.Find("beepB", True).Length > 0))
        App.xdotool("windowfocus " & App.form.Handle.ToString, bt("beepB"), App.clickat(ctl("action1T"), New Point(50, 10)), "key End BackSpace BackSpace BackSpace", "type 300", bt("action1B"))
        App.run(Sub()
                    Assert.Equal(440, brd.tone)
                    Assert.Equal(300, brd.servos(0))
                    brd.setsensor(2, 77)
                End Sub)
        App.pump(800)
        Dim n As Integer
        App.run(Sub()
                    Assert.Equal("77", emu.bot.sensors(2).val)
                    brd.setsensor(2, 0)
                    n = globals._blks.Count
                End Sub)
        ' Forward, Right, Forward and Insert: the turn block shows the angle its code and the simulator use
        App.xdotool("windowfocus " & App.form.Handle.ToString, bt("Button2"), bt("Button1"), bt("Button2"), bt("insertB"))
        App.run(Sub()
                    Assert.Equal(n + 5, globals._blks.Count)
                    Dim turn = globals._blks.Single(Function(b) b.nameArg = "turn $ degrees at $").bParam(0)
                    Assert.Equal("100", turn.value)
                    Assert.Equal("100", turn.vp.value)
                End Sub)
        ' the last move runs out (1 s) and stops the motors
        Assert.True(App.pumpUntil(Function() brd.ml = 0, 5000))
        App.xdotool(bt("OK_Button"))
        App.run(Sub()
                    Assert.Equal(0, App.form.winStack.Count)
                    done()
                End Sub)
    End Sub

    ' the interpreter (a field of the program's Friend module emulatorglob)
    Private Shared Function emu() As emulator
        Return GetType(emulator).Assembly.GetType("blocks.emulatorglob").GetField("emu").GetValue(Nothing)
    End Function

    ' Hybrid: the blocks run here, the tone is played by the board, and a turn keeps the board's motors turning
    ' for the time it takes at the device's turn constant
    <Fact>
    Public Sub HybridModePlaysAndTurnsOnTheBoard()
        App.run(Sub()
                    openblink("Board")
                    mm.doCmd("New")
                    drag.createfromlib(mlib.find("block.start"), New Point(100, 100))
                    Dim st As blockC = drag.fgndItems(0)
                    drag.createfromlib(mlib.find("sound.play_tone"), New Point(100, 100))
                    Dim t As blockC = drag.fgndItems(0)
                    action.doparam(t.bParam(0), "880", -1, True, True)
                    action.insertb(t, st, 0)
                    drag.createfromlib(mlib.find("motion.motor.turn"), New Point(100, 100))
                    action.doparam(drag.fgndItems(0).bParam(0), "720", -1, True, True)
                    action.insertb(drag.fgndItems(0), t, 0)
                    curhw.runtype = runE.advanced
                End Sub)
        click("Run")
        App.run(Sub()
                    Assert.Equal("Controlling", status())
                    Assert.IsType(Of boardrunC)(emu.bot)
                    Assert.Equal(880, brd.tone)
                    Assert.Equal(500, Math.Abs(brd.ml))
                    Assert.Equal(-brd.ml, brd.mr)
                End Sub)
        ' 720 degrees at 500: 38 steps of 1/6 radian, 1.9 s
        Assert.True(App.pumpUntil(Function() brd.ml = 0, 5000))
        App.run(Sub()
                    mm.doCmd("Stop")
                    curTab.doclose(DialogResult.No)
                    done()
                End Sub)
    End Sub

    ' Device mode after a simulator run: Run loads the board on the port, not the simulated link
    <Fact>
    Public Sub DeviceRunAfterASimulatorRunLoadsTheBoard()
        Dim n As Integer
        App.run(Sub()
                    openblink("Board")
                    curhw.runtype = runE.sim
                End Sub)
        click("Run")
        App.run(Sub() Assert.IsType(Of simulateC)(d.com))
        click("Stop")
        App.run(Sub()
                    curhw.runtype = runE.device
                    n = brd.loads
                End Sub)
        click("Run")
        App.pumpUntil(Function() status() = "Running")
        App.run(Sub()
                    Assert.Equal("", d.lresult.Compile.Error)
                    Assert.Equal(n + 1, brd.loads)
                    mm.doCmd("Stop")
                    done()
                End Sub)
    End Sub

    ' RobotSim: the runner links to the simulator at the address of the setting simaddr
    <Fact>
    Public Sub RobotSimRunsAtTheAddressOfItsSetting()
        App.run(Sub()
                    openblink("Board")
                    Assert.Equal("127.0.0.1:13000,127.0.0.1:13001", vplib.Globals.simaddr)
                    curhw.runtype = runE.RS
                End Sub)
        click("Run")
        App.run(Sub()
                    Assert.Equal("Simulating", status())
                    Assert.IsType(Of cogMc)(emu.bot)
                    mm.doCmd("Stop")
                    done()
                End Sub)
    End Sub

    <Fact>
    Public Sub DeviceManagerSwitchesTheDevice()
        App.run(Sub() openblink("Board"))
        App.clickmenu("Device", "Device Manager")
        App.run(Sub() Assert.Equal("Propeller", CType(ctl("dev_tab"), TabControl).SelectedTab.Text))
        picktab(3, False)
        App.run(Sub() Assert.StartsWith("LEGO NXT", ctl("desc").Text))
        App.xdotool(App.clickat(ctl("OK_Button"), New Point(5, 5)))
        App.run(Sub()
                    Assert.IsType(Of vplib.nxtC)(d)
                    Assert.Equal("NXT.Mindstorm", curhw.name)
                    Assert.Equal("Board", d.portd.port)
                    ' the NXT's program is compiled by nbc and its .rxe loaded
                    mm.doCmd("New")
                    drag.createfromlib(mlib.find("block.start"), New Point(100, 100))
                    Dim st As blockC = drag.fgndItems(0)
                    drag.createfromlib(mlib.find("block.wait_time"), New Point(100, 100))
                    action.insertb(drag.fgndItems(0), st, 0)
                    curhw.runtype = runE.device
                End Sub)
        runnxt()
        App.run(Sub() curTab.doclose(DialogResult.No))
        App.clickmenu("Device", "Device Manager")
        picktab(5)
        App.run(Sub()
                    Assert.IsType(Of vplib.PropellerC)(d)
                    done()
                End Sub)
    End Sub

    ' Cancel, and the dialog's close box, after a look at another platform's tab leave the current device's
    ' compiler and its mode
    <Fact>
    Public Sub DeviceManagerCancelKeepsTheCompilerAndTheMode()
        App.run(Sub()
                    openblink("Board", "Nano")
                    curhw.runtype = runE.sim
                    runM.upd()
                End Sub)
        For Each c In {"Cancel_Button", "closeb"}
            App.clickmenu("Device", "Device Manager")
            picktab(4, False)
            App.run(Sub() Assert.Equal("PICAXE", CType(ctl("dev_tab"), TabControl).SelectedTab.Text))
            App.xdotool(App.clickat(ctl(c), New Point(5, 5)))
            App.run(Sub()
                        Assert.IsType(Of vplib.arduinoC)(d)
                        Assert.Equal(runE.sim, curhw.runtype)
                        Assert.Equal("Mode=Simulator", runM.portdrop.Text)
                        ' the device of the next start stays the one in use
                        Assert.Equal(curhw.name, vplib.Globals.getstr("hwfile"))
                    End Sub)
        Next
        App.run(Sub() done())
    End Sub

    ' on the NXT, Stop compiles and loads the stop program (a task main without blocks) as Run loaded the program
    <Fact>
    Public Sub NxtStopLoadsTheStopProgram()
        Dim img As Byte() = Nothing
        App.run(Sub() openblink("Board", "Mindstorm", "beep.12b"))
        runnxt()
        App.run(Sub() img = brd.ram)
        click("Stop")
        Assert.True(App.pumpUntil(Function() status() = "Stopped", 60000), d.lresult.Compile.Error)
        App.run(Sub()
                    Assert.Equal("", d.lresult.Compile.Error)
                    Assert.Equal("MindstormsNXT", Text.Encoding.ASCII.GetString(brd.ram, 0, 13))
                    Assert.InRange(brd.ram.Length, 1, img.Length - 1)
                    done()
                End Sub)
    End Sub

    ' Reset Hardware during a simulator run resets the board on the port; the run keeps its simulated link and
    ' goes on printing
    <Fact>
    Public Sub ResetHardwareDuringASimulatorRunKeepsTheRun()
        Dim r, n As Integer
        App.run(Sub()
                    openblink("Board")
                    mm.doCmd("New")
                    Dim blk = Function(c As String) As blockC
                                  drag.createfromlib(mlib.find(c), New Point(400, 300))
                                  Return drag.fgndItems(0)
                              End Function
                    Dim rp = blk("block.repeat"), pr = blk("terminal.str")
                    action.insertb(rp, blk("block.start"), 0)
                    action.insertb(pr, rp, 1)
                    action.doparam(pr.bParam(0), """hi""", -1, True, True)
                    action.insertb(blk("block.wait_time"), pr, 0)
                    drag.fgndItems.Clear()
                    curhw.runtype = runE.sim
                End Sub)
        click("Run")
        Assert.True(App.pumpUntil(Function() extd.getterminal(0).Contains("hi")))
        App.run(Sub() r = brd.resets)
        App.clickmenu("Device", "Reset Hardware")
        App.run(Sub()
                    Assert.Equal(r + 1, brd.resets)
                    n = extd.getterminal(0).Length
                End Sub)
        Assert.True(App.pumpUntil(Function() extd.getterminal(0).Length > n + 4), extd.getterminal(0))
        App.run(Sub()
                    Assert.Empty(drw.drawPausedParams)
                    Assert.Equal("Emulating", status())
                    mm.doCmd("Stop")
                    done()
                End Sub)
    End Sub

    ' the Arduino's program is compiled by avr-gcc with the Arduino core into Intel hex and loaded; an error is
    ' shown on its block
    <Fact>
    Public Sub ArduinoProgramCompilesAndUploads()
        App.run(Sub()
                    openblink("Board", "Nano")
                    Assert.IsType(Of vplib.arduinoC)(d)
                End Sub)
        click("Burn")
        App.pumpUntil(Function() status() = "Running")
        App.run(Sub()
                    Assert.Equal("", d.lresult.Compile.Error)
                    Assert.EndsWith("loaded into EEPROM", d.lresult.build)
                    Assert.StartsWith(":100000000C94", Text.Encoding.ASCII.GetString(brd.eeprom, 0, 13))
                    Dim b = globals._blks.First(Function(x) x.l.clas = "pins.set_high")
                    action.doparam(b.bParam(0), "(13", -1, True, True)
                End Sub)
        click("Run")
        App.pumpUntil(Function() drw.drawPausedParams.Count > 0)
        App.run(Sub()
                    Dim b = globals._blks.First(Function(x) x.l.clas = "pins.set_high")
                    Assert.EndsWith("//#" & b.id, d.lresult.Compile.l2)
                    Assert.Same(b, drw.drawPausedParams.Single.myBlock)
                    sheet.clearbug()
                    done()
                End Sub)
    End Sub

    ' GUI blocks (Debug > Insert) are comments in the Arduino's and the NXT's code: the program compiles on both,
    ' the terminal shows the board's answer, and the program's file reopens with both blocks
    <Fact>
    Public Sub GuiBlocksCompileOnTheArduinoAndTheNxtAndReopen()
        Dim f = IO.Path.Combine(IO.Path.GetTempPath, "gui" & Guid.NewGuid.ToString("N") & ".12b")
        App.run(Sub()
                    openblink("Board", "Nano")
                    mm.doCmd("New")
                    drag.createfromlib(mlib.find("block.start"), New Point(400, 300))
                    Dim st As blockC = drag.fgndItems(0)
                    For i = 1 To 2
                        drag.createfromlib(mlib.find("block.wait_time"), New Point(400, 300))
                        action.insertb(drag.fgndItems(0), st, 0)
                    Next
                End Sub)
        For Each item In {"Insert Terminal", "Insert View Values"}
            App.xdotool(App.clickat(menu("Debug")))
            App.xdotool(App.clickat(menu("Debug", item)))
        Next
        click("Run")
        App.pumpUntil(Function() status() = "Running" OrElse drw.drawPausedParams.Count > 0, 60000)
        App.run(Sub()
                    Assert.Equal("", d.lresult.Compile.Error)
                    Assert.Contains("program started (", extd.getterminal(0))
                    codeGenC.save12b(f, extd.dir)
                    curTab.doclose(DialogResult.No)
                    globals.gfn = f
                    globals.loadgfn()
                    Assert.Equal({"block.start", "gui.terminal", "gui.values"}, gettop.Select(Function(b) b.l.clas).OrderBy(Function(c) c))
                End Sub)
        App.clickmenu("Device", "Device Manager")
        picktab(3)
        runnxt()
        App.run(Sub()
                    curTab.doclose(DialogResult.No)
                    done()
                End Sub)
    End Sub

    ' on the Arduino a program of more than nine blocks needs a licence: Run shows the refusal, and the status
    ' does not say that it runs
    <Fact>
    Public Sub RunShowsTheLicenceRefusalOfALongProgram()
        App.run(Sub() openblink("Board", "Nano"))
        ' the six blocks copied beside themselves
        App.xdotool(App.clickat(sheet, New Point(600, 400)), "key ctrl+a", "key ctrl+c", "key ctrl+v", App.clickat(toolbar("Run")))
        App.run(Sub()
                    Assert.Equal(12, globals._blks.Count)
                    Assert.IsType(Of MessageBox2)(App.form.winStack.Single.cc)
                    Assert.Contains("purchase a license", ctl("dialogp").Controls.OfType(Of TextBox).Single.Text)
                    App.form.winStack.Single.cc.close()
                End Sub)
        App.pump(300)
        App.run(Sub()
                    Assert.Equal("Loaded file", status())
                    done()
                End Sub)
    End Sub

    ' on the NXT a start stack starts and runs a task of another stack; the program compiles and loads
    <Fact>
    Public Sub NxtStartStackStartsAndRunsATask()
        App.run(Sub()
                    openblink("Board", "Mindstorm", "beep.12b")
                    program("block.task=task1,block.wait_time=10", "block.start,block.start_task=task1,block.call_task=task1")
                End Sub)
        runnxt()
        App.run(Sub() done())
    End Sub

    ' on the Arduino a start stack runs a task and calls a function of other stacks; the program compiles and
    ' starts on the board
    <Fact>
    Public Sub ArduinoStartStackRunsATaskAndCallsAFunction()
        App.run(Sub()
                    openblink("Board", "Nano")
                    program("block.task=task1,terminal.str=""T""", "block.function=dbl;n,block.return=n * 2", "block.start,block.call_task=task1,terminal.dec=dbl(21)")
                End Sub)
        click("Run")
        App.pumpUntil(Function() status() = "Running" OrElse drw.drawPausedParams.Count > 0, 60000)
        App.run(Sub()
                    Assert.Equal("", d.lresult.Compile.Error)
                    Assert.Contains("program started (", extd.getterminal(0))
                    done()
                End Sub)
    End Sub

    ' on the Propeller a text is an array of 32, which the text blocks reach at its address: the program runs in the
    ' simulator and loads on the board
    <Fact>
    Public Sub PropellerTextIsAnArray()
        App.run(Sub()
                    openblink("Board")
                    program("block.start,string.set_str=;""ab"",string.concat=""cd"",terminal.str=s")
                    curhw.runtype = runE.sim
                End Sub)
        App.clickmenu("View", "Code")
        App.run(Sub()
                    Assert.Contains("long s[32]", App.form.vs.txt)
                    Assert.Contains("bytemove(@s, string(""ab""), ", App.form.vs.txt)
                    Assert.Contains("bytemove(@s + strsize(@s), string(""cd""), ", App.form.vs.txt)
                End Sub)
        App.clickmenu("View", "Blocks")
        click("Run")
        Assert.True(App.pumpUntil(Function() extd.getterminal(0).Contains("abcd"), 30000), extd.getterminal(0))
        click("Stop")
        App.run(Sub() curhw.runtype = runE.device)
        click("Run")
        App.pumpUntil(Function() status() = "Running", 30000)
        App.run(Sub()
                    Assert.Equal("", d.lresult.Compile.Error)
                    Assert.Equal("SPIN", Text.Encoding.ASCII.GetString(brd.ram, 0, 4))
                    mm.doCmd("Stop")
                    done()
                End Sub)
    End Sub

    ' on the BS2 a start stack runs a task of another stack: run task's GOSUB goes to the task's label, after the
    ' main program's END, and the task returns; a terminal (Debug > Insert) is a comment; the program uploads
    <Fact>
    Public Sub Bs2StartStackRunsATask()
        App.run(Sub()
                    openblink("Board", "BOE")
                    program("block.task=task1,block.wait_time=10", "block.start,block.call_task=task1")
                End Sub)
        App.xdotool(App.clickat(menu("Debug")))
        App.xdotool(App.clickat(menu("Debug", "Insert Terminal")))
        App.clickmenu("View", "Code")
        App.run(Sub() Assert.Matches("main:'\*\(-?\d+,-?\d+\)\r?\n  GOSUB task1\r?\nEND\r?\ntask1:'\*\(-?\d+,-?\d+\)\r?\n  PAUSE 10\r?\nRETURN\r?\n'\{terminal:""Terminal"",200,120\}'\*\(", App.form.vs.txt))
        App.clickmenu("View", "Blocks")
        click("Run")
        App.pumpUntil(Function() status() = "Running", 30000)
        App.run(Sub()
                    Assert.Equal("", d.lresult.Compile.Error)
                    Assert.Contains("task1:", Text.Encoding.UTF8.GetString(brd.ram))
                    curTab.doclose(DialogResult.No)
                    done()
                End Sub)
    End Sub

    ' a compile that takes longer than the 20 s a run had (an avr-gcc that first waits, as on a busy machine)
    ' still shows its error on its block
    <Fact>
    Public Sub ASlowCompileShowsItsErrorOnItsBlock()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, "slow" & Guid.NewGuid.ToString("N"))).FullName
        IO.File.WriteAllText(IO.Path.Combine(dir, "avr-gcc"), "#!/bin/sh" & vbLf & "sleep 25" & vbLf & "exec /usr/bin/avr-gcc ""$@""" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(dir, "avr-gcc")).WaitForExit()
        Dim path = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", dir & ":" & path)
        Dim b As blockC = Nothing, pin As Point
        Try
            App.run(Sub()
                        openblink("Board", "Nano")
                        b = globals._blks.First(Function(x) x.l.clas = "pins.set_high")
                        pin = New Point(b.bParam(0).xv + b.bParam(0).dx \ 2, b.bParam(0).y + b.bParam(0).height \ 2)
                    End Sub)
            App.xdotool(App.clickat(sheet, pin), "type (13", "key Return", App.clickat(toolbar("Run")))
            Assert.True(App.pumpUntil(Function() drw.drawPausedParams.Count > 0, 120000))
            App.run(Sub()
                        Assert.Equal("(13", b.bParam(0).value)
                        Assert.Same(b, drw.drawPausedParams.Single.myBlock)
                        Assert.Empty(App.form.winStack)
                        sheet.clearbug()
                        done()
                    End Sub)
        Finally
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub

    ' on a fresh home the Device Manager offers the NXT's sensors on each port; the one picked is kept
    <Fact>
    Public Sub DeviceManagerOffersTheNxtSensors()
        App.run(Sub() openblink("Board"))
        App.xdotool(App.clickat(ctl("liblink"), New Point(5, 5)))
        Dim t = CType(ctl("dev_tab"), TabControl)
        picktab(3, False)
        Dim nxt1 = CType(ctl("nxt1"), ComboBox)
        ' its list opened by the arrow, then its second row (the one after None)
        App.xdotool(App.clickat(nxt1, New Point(nxt1.Width - 8, nxt1.Height \ 2)), App.clickat(nxt1, New Point(30, nxt1.Height + 22)))
        App.run(Sub()
                    Assert.Equal("NXT", t.SelectedTab.Text)
                    Assert.Equal(17, nxt1.Items.Count)
                    Assert.Equal("Touch,None,None,None", vplib.Globals.getETC("hw.nxt.sense"))
                    App.form.winStack.Single.cc.close()
                    done()
                End Sub)
    End Sub
    ' Device Manager > Propeller > TBot > Update TBot firmware: without a .hex in the TBot's folder it says so; with
    ' one, the board takes two uploads, the loader and then the .hex, and the status box tells it
    <Fact>
    Public Sub TBotFirmwareIsUpdatedThroughTheDeviceManager()
        Dim answer = Function(title As String) As Integer
                         Dim box As Form = Nothing, n = brd.loads
                         Assert.True(App.pumpUntil(Function()
                                                       box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = title)
                                                       Return box IsNot Nothing
                                                   End Function, 60000), title)
                         App.xdotool(App.clickat(box.Controls.OfType(Of Button).Single, New Point(5, 5)))
                         Return n
                     End Function
        App.run(Sub() openblink("Board"))
        App.xdotool(App.clickat(ctl("liblink"), New Point(5, 5)))
        Dim l = CType(ctl("pro_devL"), ListBox), up = ctl("Button3"), r As Rectangle, loads = brd.loads
        App.run(Sub()
                    Assert.Equal({"DemoBoard", "Scribbler", "TBot"}, l.Items.Cast(Of String))
                    Assert.False(up.Visible)
                    r = l.GetItemRectangle(2)
                End Sub)
        App.xdotool(App.clickat(l, New Point(r.X + 5, r.Y + r.Height \ 2)), App.clickat(up, New Point(5, 5)))
        Assert.Equal(loads, answer("Error"))
        Dim hex = IO.Path.Combine(hardwarec.gethw("Propeller.TBot").fulldir, "fw.hex")
        IO.File.WriteAllText(hex, ":0400000001020304F2" & vbLf & ":00000001FF" & vbLf)
        Try
            App.xdotool(App.clickat(up, New Point(5, 5)))
            Assert.Equal(loads + 2, answer("Firmware Update Status"))
            Assert.Equal(IO.File.ReadAllBytes(hex), brd.eeprom)
        Finally
            IO.File.Delete(hex)
        End Try
        App.xdotool(App.clickat(ctl("Cancel_Button"), New Point(5, 5)))
        App.run(Sub() done())
    End Sub
End Class
