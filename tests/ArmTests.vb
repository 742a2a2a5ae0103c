' The Arm Controller of the arm block, its code, the 3-D block with its models, and the motion blocks that move
' those models in a simulated run.
Public Class ArmTests
    Private Shared ReadOnly brd As board.StandInBoard = board.StandInBoard.the

    Private Shared Function mouse(b As MouseButtons, x As Single, y As Single) As MouseEventArgs
        Return New MouseEventArgs(b, 1, CInt(x), CInt(y), 0)
    End Function
    ' the arm, its timeline and the shared 3-D view (fields of the program's Friend module uiarmm)
    Private Shared Function am(n As String) As Object
        Return GetType(armC).Assembly.GetType("blocks.uiarmm").GetField(n).GetValue(Nothing)
    End Function
    Private Shared Function arm() As armC
        Return am("armmod")
    End Function
    Private Shared Function timel() As timec
        Return am("timel")
    End Function

    ' a new program: a start block and below it the blocks "class|value|value..."; the Welcome screen closed
    Private Shared Function program(ParamArray cls() As String) As blockC
        While App.form.winStack.Count > 0
            App.form.winStack(App.form.winStack.Count - 1).cc.close()
        End While
        mm.doCmd("New")
        drag.createfromlib(mlib.find("block.start"), New Point(300, 150))
        Dim prev As blockC = drag.fgndItems(0)
        For Each c In cls
            Dim parts = c.Split("|"c)
            drag.createfromlib(mlib.find(parts(0)), New Point(300, 150))
            Dim b As blockC = drag.fgndItems(0)
            For i = 1 To parts.Length - 1
                action.doparam(b.bParam(i - 1), parts(i), -1, True, True)
            Next
            action.insertb(b, prev, 0)
            prev = b
        Next
        drag.fgndItems.Clear()
        Return prev
    End Function

    ' the run stopped, the program closed and the mode rt it had before
    Private Shared Sub stopclose(rt As runE)
        mm.doCmd("Stop")
        curTab.doclose(DialogResult.No)
        curhw.runtype = rt
    End Sub

    ' the 3-D view as the GL control draws it: how many sampled pixels are not white, and a checksum
    Private Shared Function shot() As String
        Dim gl As Object = ctl(am("uu"), "GlControl1")
        gl.Refresh()
        Dim b As Bitmap = gl.GrabScreenshot(), n = 0, sum As Long = 0
        For x = 0 To b.Width - 1 Step 2
            For y = 0 To b.Height - 1 Step 2
                Dim c = b.GetPixel(x, y)
                If c.R < 200 OrElse c.G < 200 OrElse c.B < 200 Then n += 1 : sum += CLng(x * 7 + y * 13) * (c.ToArgb And &HFFFFFF)
            Next
        Next
        Return n & ":" & sum
    End Function

    ' a user's click on the block's arm parameter (xdotool): the Arm Controller it opens
    Private Shared Function clickarm(b As blockC) As Form
        Dim n = 0, p = b.bParam(0)
        App.run(Sub()
                    n = App.form.winStack.Count
                    sheet.Refresh()
                End Sub)
        xdotool(clickat(sheet, New Point(p.xv + sheet.X + 5, p.y + sheet.Y + 5)))
        Return CType(App.form.winStack(n).cc, Form)
    End Function
    ' the pixels of the dialog's "3D Model" box as the screen shows them
    Private Shared Function boxshot(f As Form) As String
        Dim r = ""
        App.run(Sub()
                    Dim g As Control = ctl(f, "GroupBox1")
                    Dim b As New Bitmap(g.Width, g.Height)
                    Graphics.FromImage(b).CopyFromScreen(g.PointToScreen(Point.Empty), Point.Empty, b.Size)
                    Dim ms As New IO.MemoryStream
                    b.Save(ms, Imaging.ImageFormat.Bmp)
                    r = Convert.ToBase64String(ms.ToArray)
                End Sub)
        Return r
    End Function

    ' the numbers between the brackets of a line of code
    Private Shared Function args(l As String) As Integer()
        Return l.Substring(l.IndexOf("(") + 1).TrimEnd(")"c, ";"c, " "c).Split(","c).Select(Function(x) CInt(x)).ToArray
    End Function

    <Fact>
    Public Sub ArmControllerEditsPlaysAndStoresTheMotion()
        Dim b As blockC = Nothing, f As Form = Nothing, v0 As String = Nothing, rt = curhw.runtype
        App.run(Sub()
            b = program("ui.arm")
            xdotool(clickat(vplib.PortManager.portdrop))
            xdotool(clickat(vplib.PortManager.portdrop.DropDownItems.Cast(Of ToolStripItem).First(Function(it) it.Text = "Board")))
            curhw.runtype = runE.device
            v0 = b.bParam(0).value
            f = clickarm(b)
            Assert.Equal(5, timel.states.Count)
            Assert.Equal("arm", CType(ctl(f, "nameT"), TextBox).Text)
            ' a right click on the timeline adds a frame, shown in the frame text; Cancel keeps the value
            raise(ctl(f, "timePanel"), "MouseDown", mouse(MouseButtons.Right, 60, 50))
            raise(ctl(f, "timePanel"), "MouseUp", mouse(MouseButtons.Right, 60, 50))
            Assert.Equal(6, timel.states.Count)
            Assert.StartsWith("0.75 ", CType(ctl(f, "framesT"), TextBox).Text)
            press(f, "Cancel_Button")
            Assert.Equal(v0, b.bParam(0).value)
            f = clickarm(b)
            Assert.Equal(5, timel.states.Count)
            ' "Update Real Arm" connects to the board through the runner and sends it the arm's servo values
            brd.ints = Nothing
            CType(ctl(f, "Update"), CheckBox).Checked = True
            press(f, "playB")
        End Sub)
        App.pump(1000)
        App.run(Sub()
            Assert.Equal("Connected and will update arm", CType(ctl(f, "conStat"), Label).Text)
            Assert.InRange(timel.curt, 0.2, 5)
            press(f, "pauseB")
            Dim t = timel.curt
            Application.DoEvents()
            Assert.Equal(t, timel.curt)
            Assert.Equal(arm.getints, brd.ints)
            Assert.Equal(String.Join(",", brd.ints), CType(ctl(f, "actValueT"), TextBox).Text)
            CType(ctl(f, "lengthT"), TextBox).Text = "3 4 4 5 1"
            raise(ctl(f, "timePanel"), "MouseDown", mouse(MouseButtons.Right, 700, 50))
            raise(ctl(f, "timePanel"), "MouseUp", mouse(MouseButtons.Right, 700, 50))
            press(f, "OK_Button")
            Assert.Contains("5.99 314 16 47 17 1 ;8.75 ", b.bParam(0).value)
            Assert.Contains(" length=3 4 4 5 1 name=_arm_ ", b.bParam(0).value)
            curTab.doclose(DialogResult.No)
            curhw.runtype = rt
        End Sub)
    End Sub

    ' left drag turns one joint towards the mouse (forward kinematics); right drag on the hand puts the hand's end
    ' where the mouse is (inverse kinematics), and leaves the arm as it is where the hand cannot reach
    <Fact>
    Public Sub JointAndHandDragging()
        App.run(Sub()
            Dim f = clickarm(program("ui.arm"))
            ' the arm put at the pose of a time on the timeline, clicked
            xdotool(clickat(ctl(f, "timePanel"), New Point(60, 100)))
            Dim pn = ctl(f, "Panel2"), segs = arm.segments
            Dim p0 = segs(2).pL(0), t1 = segs(1).trn, t2 = segs(2).trn
            raise(pn, "MouseDown", mouse(MouseButtons.Left, p0.X, p0.Y))
            For i = 1 To 10
                raise(pn, "MouseMove", mouse(MouseButtons.Left, p0.X, p0.Y + 3 * i))
            Next
            Assert.Equal(t1, segs(1).trn)
            Assert.NotEqual(t2, segs(2).trn)
            Assert.True(segs(2).pL(0).Y > p0.Y + 10)
            raise(pn, "MouseUp", mouse(MouseButtons.Left, p0.X, p0.Y + 30))
            Dim h = segs(3).pL(0)
            raise(pn, "MouseDown", mouse(MouseButtons.Right, h.X, h.Y))
            For i = 1 To 5
                raise(pn, "MouseMove", mouse(MouseButtons.Right, h.X - 3 * i, h.Y + 4 * i))
            Next
            Assert.InRange(segs(3).pL(0).X, h.X - 18, h.X - 12)
            Assert.InRange(segs(3).pL(0).Y, h.Y + 17, h.Y + 23)
            Dim t3 = segs(1).trn
            raise(pn, "MouseMove", mouse(MouseButtons.Right, 0, 0))
            Assert.Equal(t3, segs(1).trn)
            raise(pn, "MouseUp", mouse(MouseButtons.Right, 0, 0))
            press(f, "Cancel_Button")
            curTab.doclose(DialogResult.No)
        End Sub)
    End Sub

    ' the block's code: a sweep for each sample of the motion with the five joints and the time, as servo pulses
    ' on the Propeller and as 50..150 in the C form elsewhere
    <Fact>
    Public Sub ArmBlockGivesItsSweeps()
        App.run(Sub()
            Dim b = program("ui.arm")
            clickmenu("View", "Code")
            Dim sw = form.vs.txt.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.Trim.StartsWith("_arm_sweep(")).ToList
            clickmenu("View", "Blocks")
            Assert.Equal(50, sw.Count)
            Assert.All(sw, Sub(l) Assert.All(args(l).Take(5), Sub(v) Assert.InRange(v, 900, 2100)))
            Dim nm = d.name
            Try
                d.name = "Arduino"
                Dim c = CType(b.bParam(0).vp, gpArm).getcode(Nothing)
                Assert.Equal(sw.Count, c.Length)
                Assert.All(c, Sub(l) Assert.StartsWith("_arm.sweep(", l))
                Assert.All(c, Sub(l) Assert.All(args(l).Take(5), Sub(v) Assert.InRange(v, 50, 150)))
                Assert.Equal(sw.Select(Function(l) args(l)(5)), c.Select(Function(l) args(l)(5)))
            Finally
                d.name = nm
            End Try
            curTab.doclose(DialogResult.No)
        End Sub)
    End Sub

    ' the 3-D block shows the hexapod; its configurator switches it to the arm, the SCARA or an .obj file; a left
    ' drag on the view turns the model
    <Fact>
    Public Sub ThreeDBlockShowsEachModelAndTurns()
        Dim objf = IO.Path.Combine(IO.Path.GetTempPath(), "tetra12.obj")
        IO.File.WriteAllText(objf, String.Join(vbLf, {"v 0 0 0", "v 1 0 0", "v 0 1 0", "v 0 0 1", "g t", "f 1 3 2", "f 1 2 4", "f 1 4 3", "f 2 3 4"}))
        App.run(Sub()
            program()
            drag.createfromlib(mlib.find("gui.sim2"), New Point(300, 100))
            Dim b As blockC = drag.fgndItems(0)
            drag.fgndItems.Clear()
            Dim v = CType(am("uu"), UI3D)
            Assert.Same(sheet, v.Parent)
            Assert.IsType(Of ui3Dhex)(v.mobj)
            Dim seen As New List(Of String) From {shot()}
            Dim kinds = {GetType(ui3Darm), GetType(ui3Dscara), GetType(ui3DObj)}, models = {"Robot Arm", "SCARA", objf}
            For i = 0 To 2
                Dim n As Integer = App.form.winStack.Count
                sheet.Refresh()
                App.mouse("down", New Point(b.cgui.rect.X + 3, b.cgui.rect.Y + 3))
                App.mouse("up", New Point(b.cgui.rect.X + 3, b.cgui.rect.Y + 3))
                Dim f = CType(App.form.winStack(n).cc, Form), mc = CType(ctl(f, "modelC"), ComboBox)
                If i < 2 Then mc.SelectedItem = models(i) Else mc.SelectedIndex = -1 : mc.Text = objf
                CType(ctl(f, "titleT"), TextBox).Text = "view " & i
                press(f, "OK_Button")
                Assert.Equal(models(i), b.bParam(2).value)
                Assert.Equal("view " & i, b.cgui.title)
                Assert.IsType(kinds(i), v.mobj)
                seen.Add(shot())
            Next
            Dim gl As Control = ctl(v, "GlControl1")
            raise(gl, "MouseDown", mouse(MouseButtons.Left, 50, 50))
            raise(gl, "MouseMove", mouse(MouseButtons.Left, 110, 50))
            raise(gl, "MouseUp", mouse(MouseButtons.Left, 110, 50))
            seen.Add(shot())
            Assert.All(seen, Sub(s) Assert.InRange(CInt(s.Split(":"c)(0)), 1, 100000))
            Assert.Equal(seen.Count, seen.Distinct.Count)
            curTab.doclose(DialogResult.No)
        End Sub)
    End Sub

    ' a simulated run: the hexapod's legs, the arm's joints and the SCARA move as the blocks say (the SCARA counting
    ' from where its zero was set; a sweep of 0 ms, its time from a variable, lands at once), the arm block plays its
    ' motion, and the 3-D block shows the arm moved
    <Fact>
    Public Sub SimulatedRunMovesTheModels()
        Dim before As String = Nothing, t0 = Now, rt = curhw.runtype
        App.run(Sub()
            program("motion.tbug.set|63|1|20", "motion.tbug.move|200", "motion.tscara.speed|20",
                    "motion.tscara.move|50|0|100", "motion.tscara.target|20|30|100", "motion.tscara.zero",
                    "motion.tscara.move|10|0|0", "motion.tarm.sweep|30|20|10|5|50|200", "vars.set_var|z|0", "motion.tarm.sweep|30|20|10|5|50|z", "block.wait_time|1500",
                    "ui.arm|frame=0.1 10 20 30 40 1;0.3 50 60 70 80 1 length=3 4.75 4.75 5.75 1.0 name=_a_ servo=0 -90 90;1 -90 90;2 -90 90;3 -90 90;4 -90 90")
            drag.createfromlib(mlib.find("gui.sim2"), New Point(400, 100))
            Dim g As blockC = drag.fgndItems(0)
            drag.fgndItems.Clear()
            action.doparam(g.bParam(2), "Robot Arm", -1, True, True)
            before = shot()
            curhw.runtype = runE.sim
            clickrun()
        End Sub)
        Dim sw As Integer() = Nothing
        Do
            App.pump(50)
            sw = arm.getj
        Loop Until sw.SequenceEqual({30, 20, 10, 5, 50}) OrElse Now > t0.AddSeconds(10)
        Assert.Equal({30, 20, 10, 5, 50}, sw)
        App.run(Sub()
            Assert.All(hexm.hexmod.leg, Sub(l) Assert.Equal({0.0, 20.0, 0.0}, {l.angle, l.hip, l.knee}))
            With scaram.scaramod
                ' 0.09 a step: 20 + 10 steps on x, 30 on y, z at the top
                Assert.Equal({2.7, 2.7, 0.0}, {Math.Round(.x, 6), Math.Round(.y, 6), Math.Round(.z, 6)})
                Assert.Equal(.x, 4 * Math.Cos(.shoulderRad) + 5 * Math.Cos(.shoulderRad + .elbowRad), 6)
                Assert.Equal(.y, 4 * Math.Sin(.shoulderRad) + 5 * Math.Sin(.shoulderRad + .elbowRad), 6)
            End With
        End Sub)
        Do
            App.pump(100)
        Loop While emulator.run AndAlso Now < t0.AddSeconds(15)
        App.run(Sub()
            Assert.False(emulator.run)
            Dim j = arm.getj
            For i = 0 To 3
                Assert.InRange(j(i), 50 + 10 * i - 4, 50 + 10 * i + 4)
            Next
            Assert.NotEqual(before, shot())
            stopclose(rt)
        End Sub)
    End Sub

    ' the run of a sheet with a program info block, a terminal, the 3-D arm and two stacks, one of them printing without
    ' a pause: the window goes on answering, the arm blocks move the arm and both stacks print
    <Fact>
    Public Sub SimulatedRunWithProgramInfoAndTwoStacks()
        Dim rt As runE, ok As Boolean, hi = 0, t0 = Now
        App.run(Sub()
            rt = curhw.runtype
            program("motion.tarm.go|0|90|0|0|50", "motion.tarm.sweep|0|0|0|0|50|3000", "terminal.str|""hello""")
            Dim at = Function(c As String, x As Integer, y As Integer) As blockC
                         drag.createfromlib(mlib.find(c), New Point(x, y))
                         Return drag.fgndItems(0)
                     End Function
            at("gui.showvars", 400, 400)
            at("gui.terminal", 100, 600)
            action.doparam(at("gui.sim2", 400, 100).bParam(2), "Robot Arm", -1, True, True)
            Dim rp = at("block.repeat", 100, 400), pn = at("terminal.dec", 100, 400)
            action.insertb(rp, at("block.start", 100, 400), 0)
            action.doparam(pn.bParam(0), "0", -1, True, True)
            action.insertb(pn, rp, 1)
            drag.fgndItems.Clear()
            curhw.runtype = runE.sim
            clickrun()
        End Sub)
        Do
            Dim r = App.form.BeginInvoke(Sub()
                                             Application.DoEvents()
                                             hi = Math.Max(hi, arm.getj(1))
                                             ok = arm.getj.SequenceEqual({0, 0, 0, 0, 50}) AndAlso extd.getterminal(0).Contains("0hello0")
                                         End Sub)
            Assert.True(r.AsyncWaitHandle.WaitOne(10000), "the window stopped answering")
            Threading.Thread.Sleep(50)
        Loop Until ok OrElse Now > t0.AddSeconds(20)
        Assert.True(ok)
        Assert.InRange(hi, 45, 90)
        App.run(Sub() stopclose(rt))
    End Sub

    ' two frames made in the controller (Clear, Add, Add, the base turned) are in the file after Save, come back on
    ' File > Recent Files, and a simulated run plays them on the sheet's 3-D arm
    <Fact>
    Public Sub ArmFramesAreKeptInTheFileAndPlayedInARun()
        Dim b As blockC = Nothing, f As Form, fr As String = Nothing, before As String = Nothing, rt = curhw.runtype
        Dim fn = IO.Path.Combine(IO.Path.GetTempPath(), "armframes.12b")
        App.run(Sub() b = program("ui.arm"))
        f = clickarm(b)
        press(f, "clearB")
        press(f, "addB")
        press(f, "addB")
        Dim bb As Control = ctl(f, "baseB")
        xdotool(clickat(bb, New Point(bb.Width - 25, bb.Height \ 2)), clickat(bb, New Point(bb.Width - 25, bb.Height \ 2)))
        App.run(Sub()
                    fr = CType(ctl(f, "framesT"), TextBox).Text
                    Assert.Equal(2, timel.states.Count)
                    Assert.NotEqual(timel.states(0).trn(0), timel.states(1).trn(0))
                End Sub)
        press(f, "OK_Button")
        ' Save As's step once its dialog gave the name, then File > Save
        App.run(Sub() curTab.setFile(fn, extd.dir))
        clickmenu("File", "Save")
        App.run(Sub()
                    clickmenu("File", "Close")
                    clickmenu("File", "Recent Files", fn)
                    b = _blks.Single(Function(x) x.l.clas = "ui.arm")
                    Assert.StartsWith("frame=" & fr.Replace(vbCrLf, ";"), b.bParam(0).value)
                    drag.createfromlib(mlib.find("gui.sim2"), New Point(600, 100))
                    Dim g As blockC = drag.fgndItems(0)
                    drag.fgndItems.Clear()
                    action.doparam(g.bParam(2), "Robot Arm", -1, True, True)
                    arm.setj(0, 0, 0, 0, 50)
                    before = shot()
                    curhw.runtype = runE.sim
                    clickrun()
                End Sub)
        Assert.True(pumpUntil(Function() emulator.run))
        Assert.True(pumpUntil(Function() Not emulator.run, 15000))
        App.run(Sub()
                    ' the arm ends in the pose of the last frame
                    Dim w = fr.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)(1).Split(" "c)
                    For i = 0 To 3
                        Assert.InRange(arm.segments(i).deg, (CInt(w(i + 1)) + 180) Mod 360 - 182, (CInt(w(i + 1)) + 180) Mod 360 - 178)
                    Next
                    Assert.NotEqual(before, shot())
                    stopclose(rt)
                End Sub)
    End Sub

    ' the dialog's own 3-D model follows Play and the base slider
    <Fact>
    Public Sub ArmControllers3DModelFollowsPlayAndSlider()
        Dim b As blockC = Nothing
        App.run(Sub() b = program("ui.arm"))
        Dim f = clickarm(b)
        ' the time put at the start with a click on the timeline
        xdotool(clickat(ctl(f, "timePanel"), New Point(10, 100)))
        Dim s0 = boxshot(f)
        press(f, "playB")
        App.pump(1000)
        press(f, "pauseB")
        Dim s1 = boxshot(f)
        Assert.NotEqual(s0, s1)
        Dim bb As Control = ctl(f, "baseB")
        xdotool(clickat(bb, New Point(bb.Width - 25, bb.Height \ 2)))
        Assert.NotEqual(s1, boxshot(f))
        press(f, "Cancel_Button")
        App.run(Sub() curTab.doclose(DialogResult.No))
    End Sub

    ' Restart, once Play has reached the end, plays from the beginning again
    <Fact>
    Public Sub ArmRestartAfterTheEndPlaysAgain()
        Dim b As blockC = Nothing
        App.run(Sub() b = program("ui.arm|frame=0.1 10 20 30 40 1;2 50 60 70 80 1 length=3 4.75 4.75 5.75 1.0 name=_a_ servo=0 -90 90;1 -90 90;2 -90 90;3 -90 90;4 -90 90"))
        Dim f = clickarm(b)
        press(f, "playB")
        Assert.True(pumpUntil(Function() CType(f, UIarm).atend))
        press(f, "restartB")
        App.run(Sub()
                    Assert.InRange(timel.curt, 0.02, 1.5)
                    Assert.False(CType(f, UIarm).atend)
                End Sub)
        press(f, "Cancel_Button")
        App.run(Sub() curTab.doclose(DialogResult.No))
    End Sub

    ' Clear, then OK: the arm block keeps an empty frame list and gives no sweep, the sheet's 3-D view comes back;
    ' saved, closed and opened again, the controller shows no frames and Add starts a new list; a simulated run
    ' goes on with the rest of its stack
    <Fact>
    Public Sub ClearedArmIsKeptSavedAndRun()
        Dim b As blockC = Nothing, rt As runE
        Dim fn = IO.Path.Combine(IO.Path.GetTempPath(), "armclear" & Guid.NewGuid.ToString("N") & ".12b")
        App.run(Sub()
                    rt = curhw.runtype
                    program("ui.arm", "terminal.str|""done""")
                    drag.createfromlib(mlib.find("gui.sim2"), New Point(600, 100))
                    action.doparam(drag.fgndItems(0).bParam(2), "Robot Arm", -1, True, True)
                    drag.fgndItems.Clear()
                End Sub)
        Dim f = clickarm(_blks.Single(Function(x) x.l.clas = "ui.arm"))
        press(f, "clearB")
        press(f, "OK_Button")
        App.run(Sub()
                    b = _blks.Single(Function(x) x.l.clas = "ui.arm")
                    Assert.StartsWith("frame= length=", b.bParam(0).value)
                    Assert.Empty(CType(b.bParam(0).vp, gpArm).getcode(Nothing))
                    Assert.Same(sheet, CType(am("uu"), Control).Parent)
                End Sub)
        saveCloseOpen(fn)
        f = clickarm(_blks.Single(Function(x) x.l.clas = "ui.arm"))
        App.run(Sub()
                    Assert.Equal("", CType(ctl(f, "framesT"), TextBox).Text)
                    Assert.Equal("3 4.75 4.75 5.75 1.0", CType(ctl(f, "lengthT"), TextBox).Text)
                End Sub)
        press(f, "addB")
        App.run(Sub() Assert.Equal(1, timel.states.Count))
        press(f, "Cancel_Button")
        App.run(Sub() curhw.runtype = runE.sim)
        clickrun()
        Assert.True(pumpUntil(Function() extd.getterminal(0).Contains("done"), 15000), extd.getterminal(0))
        App.run(Sub() stopclose(rt))
    End Sub

    ' frames added and the base turned in the controller of a block just placed, across the 10-s autosave of the
    ' changed program, all stay: in the controller, after OK, and after Save, Close and Open
    <Fact>
    Public Sub ArmFramesMadeAcrossTheAutosaveStay()
        Dim b As blockC = Nothing, fr As String = Nothing
        App.run(Sub() b = program("ui.arm"))
        Dim f = clickarm(b), bb As Control = ctl(f, "baseB")
        press(f, "clearB")
        For i = 0 To 1
            press(f, "addB")
            xdotool(clickat(bb, New Point(bb.Width - 25, bb.Height \ 2)))
            App.pump(6000)
        Next
        App.run(Sub()
                    Assert.Equal(2, timel.states.Count)
                    Assert.NotEqual(0, timel.states(1).trn(0))
                    fr = CType(ctl(f, "framesT"), TextBox).Text
                End Sub)
        press(f, "OK_Button")
        saveCloseOpen(IO.Path.Combine(IO.Path.GetTempPath(), "armtick" & Guid.NewGuid.ToString("N") & ".12b"))
        f = clickarm(_blks.Single(Function(x) x.l.clas = "ui.arm"))
        App.run(Sub() Assert.Equal(fr, CType(ctl(f, "framesT"), TextBox).Text))
        press(f, "Cancel_Button")
        App.run(Sub() curTab.doclose(DialogResult.No))
    End Sub

    ' a frame line typed into the frames box after Ctrl+Enter is kept on OK (no exception, the program stays open)
    ' and is a frame of the reopened controller
    <Fact>
    Public Sub TypedFrameLineIsAFrameAfterOK()
        Dim b As blockC = Nothing
        App.run(Sub() b = program("ui.arm"))
        Dim f = clickarm(b), n = 0
        App.run(Sub() n = timel.states.Count)
        xdotool(clickat(ctl(f, "framesT"), New Point(5, 5)), "key ctrl+End", "key ctrl+Return", "type ""9.50 120 20 20 20 1""")
        press(f, "OK_Button")
        App.run(Sub() b = _blks.Single(Function(x) x.l.clas = "ui.arm"))
        f = clickarm(b)
        App.run(Sub()
                    Assert.Equal(n + 1, timel.states.Count)
                    Assert.Equal(9.5, timel.states.Last.t)
                End Sub)
        press(f, "Cancel_Button")
        App.run(Sub() curTab.doclose(DialogResult.No))
    End Sub
End Class
