' Program files: save, close and open again, examples, exports, the command-line exports, the
' session kept by autosave, and imported functions as blocks.
Public Class FileTests
    Private Shared Function tmpdir() As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "filetests" & Guid.NewGuid.ToString("N"))).FullName
    End Function

    ' a copy of an example program in a folder of its own
    Private Shared Function example(dev As String, name As String) As String
        Dim f = IO.Path.Combine(tmpdir(), name)
        IO.File.Copy(IO.Path.Combine(extd.docsdir, "samples", dev, name), f)
        Return f
    End Function

    ' class and parameter values of each block on the sheet
    Private Shared Function sig() As String
        Return String.Join(";", globals._blks.Select(Function(b) b.l.clas & "(" & String.Join(",", b.bParam.Select(Function(p) p.value)) & ")"))
    End Function


    ' closes the dialogs over the sheet (the Welcome screen), so the sheet and palette are drawn
    Private Shared Sub ready()
        While App.form.winStack.Count > 0
            App.form.winStack(App.form.winStack.Count - 1).cc.close()
        End While
    End Sub

    Private Shared Sub device(hw As String)
        curhw = hardwarec.gethw(hw)
        curhw.switchhw()
    End Sub

    ' File > Save As to each file in turn; then the tab is closed and the device is the DemoBoard again
    Private Shared Sub saveAsAndClose(ParamArray files As String())
        Try
            For Each f In files
                App.run(Sub() clickmenu("File"))
                filedialog(clickat(menu("File", "Save As")), f)
            Next
        Finally
            App.run(Sub()
                        tabC.doCmd("Close me")
                        device("Propeller.DemoBoard")
                    End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub SavedProgramClosedAndOpenedFromRecentFilesHasTheSameBlocks()
        Dim f = example("DemoBoard", "blink.12b")
        Dim before As String = Nothing
        App.run(Sub()
                    ready()
                    ' the command line, in its "blocks:" form
                    Assert.Equal(0, globals.parseCommandLine({"blocks.exe", "blocks:" & f}, True))
                    Assert.Equal(f, curTab.file)
                    before = sig()
                    Assert.Contains("pins.set_high(16)", before)
                    ' the tab menu's Copy Code Image (Mono gives the picture back to no reader here)
                    Clipboard.Clear()
                    tabC.doCmd("Copy Code Image")
                    Assert.True(Clipboard.ContainsImage())
                    tabC.doCmd("Collapse All")
                    clickmenu("File", "Save")
                    clickmenu("File", "Close")
                    Assert.DoesNotContain(tabL, Function(t) t.file = f)
                End Sub)
        App.pump()
        App.run(Sub()
                    ' opening the File menu fills Recent Files (its Click handler)
                    clickmenu("File", "Recent Files", f)
                    Assert.Equal(f, curTab.file)
                    Assert.Equal(before, sig())
                    Assert.True(gettop().Single().collapsed)
                    ' changed outside: on the next activation the tab asks, and Yes reloads it
                    IO.File.WriteAllText(f, IO.File.ReadAllText(f).Replace("_high(16)", "_high(17)"), Text.Encoding.Unicode)
                    IO.File.SetLastWriteTime(f, Now.AddMinutes(1))
                    curTab.checkchanged()
                    xdotool(clickat(App.form.Controls.Find("dialogp", True)(0).Controls.OfType(Of Button).Single(Function(x) x.Text = "Yes"), New Point(5, 5)))
                    Assert.Contains("pins.set_high(17)", sig())
                    tabC.doCmd("Close me")
                End Sub)
    End Sub

    ' Each device's example opens from File > Examples and is saved in the device's own language
    ' (a .zip holds the program's source); the picture and the XML come from the same blocks.
    <Theory>
    <InlineData("Propeller.DemoBoard", ".spin", "    _high(16)")>
    <InlineData("Arduino.Nano", ".cpp", "digitalWrite(13, HIGH);")>
    <InlineData("BS2.BOE", ".bs2", "    HIGH 15")>
    <InlineData("PICAXE.Picaxe28", ".bas", "    high 1")>
    <InlineData("NXT.Mindstorm", ".nxc", "    OnFwd(1,50);")>
    <InlineData("NXT.Mindstorm", ".c", "    PlayTone(440,200);")>
    <InlineData("Aseba.Thymio", ".aesl", "#_move_mm(100,50)")>
    <InlineData("RPi.PiB", ".spin", "    _high(17)")>
    <InlineData("Propeller.DemoBoard", ".zip", "new.spin")>
    Public Sub ExampleOfTheDeviceOpensFromTheMenuAndIsSavedInItsLanguage(hw As String, ext As String, line As String)
        Dim d = tmpdir()
        App.run(Sub()
                    device(hw)
                    Dim dir = menu("File", "Examples").DropDownItems.OfType(Of ToolStripMenuItem).Single()
                    Assert.Equal(curhw.getvar("samples"), dir.Text)
                    clickmenu("File", "Examples", dir.Text, dir.DropDownItems(0).Text)
                    Assert.False(curTab.named)
                End Sub)
        App.pump()
        saveAsAndClose({ext, ".xml", ".png"}.Select(Function(e) IO.Path.Combine(d, "out" & e)).ToArray)
        Assert.Contains(line, IO.File.ReadAllText(IO.Path.Combine(d, "out" & ext)))
        Dim x As New Xml.XmlDocument
        x.Load(IO.Path.Combine(d, "out.xml"))
        Assert.NotEmpty(x.SelectNodes("/blocks/stacks/stack/node[@class='block.start']"))
        Using im = Drawing.Image.FromFile(IO.Path.Combine(d, "out.png"))
            Assert.InRange(im.Width, 40, 2000)
            Assert.InRange(im.Height, 40, 2000)
        End Using
    End Sub

    ' a file's code block whose code starts with an empty line, and one at the end of the file, open with their code
    <Fact>
    Public Sub CodeBlocksWithAnEmptyFirstLineOpen()
        Dim f = IO.Path.Combine(tmpdir(), "code.12b")
        ' an indented data section with a blank line opens too
        IO.File.WriteAllText(f, String.Join(vbCrLf, {"'**hardware=Propeller.DemoBoard:0**'", "CON", "VAR", "OBJ", "  {data d}", "  1", "", "  {/data}", "PUB main'*(78,298)", "  _init", "  {code}", "", "  x := 1", "  {/code}", "  {code}"}), Text.Encoding.Unicode)
        App.run(Sub()
                    ready()
                    globals.parseCommandLine({"blocks.exe", "blocks:" & f}, True)
                    Dim code = _blks.Where(Function(b) b.l.clas = "block.code").Select(Function(b) b.bParam(0).value).ToList()
                    tabC.doCmd("Close me")
                    Assert.Equal({"x := 1", ""}, code)
                End Sub)
    End Sub

    ' more tabs than the strip shows, the strip scrolled on twice and the first tab shown closed from its menu: the
    ' tab to its left becomes current, and the strip scrolls back to show it
    <Fact>
    Public Sub ClosingTheFirstTabShownScrollsTheStripBackToTheNewCurrentTab()
        Dim scroll, first As Point, shown As Boolean
        App.run(Sub()
                    ready()
                    While Not showts
                        tabC.doCmd("New")
                        sheet.Refresh()
                    End While
                    scroll = New Point(drw.drawr.Right - 5, drw.drawr.Y \ 2)
                End Sub)
        xdotool(clickat(sheet, scroll), clickat(sheet, scroll))
        App.run(Sub() first = New Point(libx + 8 + tabL(startt).dx \ 2, drw.drawr.Y \ 2))
        mouse("down", first, MouseButtons.Right)
        Process.Start("sh", "-c ""sleep 1; xdotool key Down Down; sleep 0.5; xdotool key Return""")
        Process.Start("xdotool", "mouseup 3").WaitForExit()
        Threading.Thread.Sleep(3000)
        Dim r = App.form.BeginInvoke(Sub()
                                         sheet.Refresh()
                                         shown = tabL.IndexOf(curTab) = 1 AndAlso startt = 1
                                     End Sub)
        Assert.True(r.AsyncWaitHandle.WaitOne(10000), "the window stopped answering")
        Assert.True(shown)
        App.run(Sub()
                    While tabL.Count > 1
                        tabC.doCmd("Close me")
                    End While
                End Sub)
    End Sub

    ' on the Aseba, an if whose branch waits (a move) and is not taken goes on to the elseif's test
    <Fact>
    Public Sub AsebaElseifIsTestedAfterAFalseIf()
        Dim d = tmpdir(), f = IO.Path.Combine(d, "ifs.12b"), o = IO.Path.Combine(d, "ifs.aesl")
        IO.File.WriteAllText(f, String.Join(vbCrLf, {"'**hardware=Aseba.Thymio:0**'", "CON", "VAR", "OBJ", "PUB main'*(240,40)", "  _init", "  if 1", "    _motor.move_mm(100,50)", "  elseif 2", "    _motor.cruise(300)", "  _motor.turn_deg(90,50)", ""}), Text.Encoding.Unicode)
        App.run(Sub()
                    ready()
                    globals.parseCommandLine({"blocks.exe", "blocks:" & f}, True)
                End Sub)
        saveAsAndClose(o)
        ' each timer tick adds 1 to _pc before it runs the state of that number
        Dim ll = IO.File.ReadAllLines(o).Select(Function(l) l.Trim).ToList()
        Dim jump = ll(ll.IndexOf("else", ll.IndexOf("if (1) then")) + 1)
        Dim test = ll.FindIndex(Function(l) l.StartsWith(String.Format("elseif(_pc=={0})then", CInt(jump.Substring(4)) + 1)))
        Assert.Equal("if (2) then", ll(test + 1))
    End Sub

    <Fact>
    Public Sub ArduinoCodeOfMoreThanNineBlocksNeedsALicence()
        Dim f = IO.Path.Combine(tmpdir(), "big.cpp")
        Try
            App.run(Sub()
                        device("Arduino.Nano")
                        globals.parseCommandLine({"blocks.exe", example("Nano", "blink.12b")}, True)
                        sheet.doCmd("Select All")
                        sheet.doCmd("Copy")
                        sheet.doCmd("Paste")
                        Assert.True(_blks.Count > 9)
                        clickmenu("File")
                    End Sub)
            ' File > Save As: an error box says so, its OK closes it
            filedialog(clickat(menu("File", "Save As")), f)
            Assert.True(pumpUntil(Function() App.form.winStack.Any(Function(w) CType(w.cc, Form).Text = "Error")))
            Dim dp = App.form.Controls.Find("dialogp", True)(0)
            Assert.Contains("purchase a license", dp.Controls.OfType(Of TextBox).Single.Text)
            xdotool(clickat(dp.Controls.OfType(Of Button).Single, New Point(5, 5)))
            Assert.False(IO.File.Exists(f))
        Finally
            App.run(Sub()
                        curTab.ischanged = False
                        tabC.doCmd("Close me")
                        device("Propeller.DemoBoard")
                    End Sub)
        End Try
    End Sub

    ' blocks.exe /png file and /xml file, from a shell
    <Fact>
    Public Sub CommandLinePngAndXmlWriteOutFilesAndEnd()
        Dim f = example("DemoBoard", "blink.12b")
        For Each kind In {"png", "xml"}
            Dim out = IO.Path.Combine(extd.appdir, "out." & kind)
            If IO.File.Exists(out) Then IO.File.Delete(out)
            Dim exe = IO.Path.Combine(IO.Path.GetDirectoryName(extd.appdir), "blocks.exe")
            Using p = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" /{1} ""{2}""", exe, kind, f)) With {.UseShellExecute = False})
                Assert.True(p.WaitForExit(90000))
            End Using
            Assert.True(IO.File.Exists(out), out)
            If kind = "xml" Then Assert.Contains("pins.set_low", IO.File.ReadAllText(out))
            If kind = "png" Then Using im = Drawing.Image.FromFile(out) : Assert.True(im.Width > 40) : End Using
        Next
    End Sub

    ' f dragged from another program (../shared/tools/dropfile.cs, built here, at 900,860) and dropped on the sheet
    Private Shared Sub dropfile(f As String)
        Dim src = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(FileTests).Assembly.Location), "..", "..", "..", "..", "shared", "tools", "dropfile.cs")
        Dim exe = IO.Path.Combine(tmpdir(), "dropfile.exe"), at As Point
        Process.Start("mcs", String.Format("-r:System.Windows.Forms -r:System.Drawing -out:{0} {1}", exe, src)).WaitForExit()
        App.run(Sub() at = sheet.PointToScreen(New Point(sheet.Width \ 2, 150)))
        Using p = Process.Start("mono", String.Format("{0} ""{1}""", exe, f))
            Process.Start("xdotool", "search --sync --name dragsrc").WaitForExit()
            For Each a In {"mousemove 950 900", "mousedown 1", "mousemove 900 800", String.Format("mousemove {0} {1}", at.X - 5, at.Y), String.Format("mousemove {0} {1}", at.X, at.Y), "mouseup 1"}
                Threading.Thread.Sleep(300)
                Process.Start("xdotool", a).WaitForExit()
            Next
            pumpUntil(Function() curTab.file = f)
            p.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub DroppedFileOpensAndAutoSaveKeepsTheSessionForTheNextStart()
        Dim f = example("DemoBoard", "blink.12b")
        App.run(Sub() ready())
        dropfile(f)
        App.run(Sub()
                    Assert.Equal(f, curTab.file)
                    vplib.Globals.setETC("autofn", "", False)
                End Sub)
        ' the autosave of every 10 seconds lists the current tab, named: "+-" and its own file
        Dim t = Now.AddSeconds(15)
        While Not vplib.Globals.getETC("autofn").Contains(f) AndAlso Now < t
            Threading.Thread.Sleep(200)
        End While
        App.run(Sub()
                    Try
                        Assert.Contains("+-" & f, vplib.Globals.getETC("autofn").Split(""""c))
                        tabC.doCmd("New")
                        App.form.doCmd("AutoSave")
                        Dim l = vplib.Globals.getETC("autofn").Split(""""c)
                        Assert.Contains("-" & f, l)
                        ' an unnamed tab is kept in its autosave copy
                        Dim n = l.Single(Function(s) s.StartsWith("+")).Substring(1)
                        Assert.True(IO.File.Exists(IO.Path.Combine(IO.Path.GetTempPath(), "12bauto_" & vplib.Globals.GetSafeFileName(n))))
                    Finally
                        tabC.doCmd("Close me")
                        tabC.doCmd("Close me")
                    End Try
                End Sub)
    End Sub

    ' Imported files: a Spin file's pub functions become caller blocks in the palette, and a
    ' program with two imports keeps both when it is saved and opened again.
    <Fact>
    Public Sub ImportedSpinFunctionsBecomePaletteBlocksAndStayAfterSaving()
        Dim f = example("DemoBoard", "blink.12b")
        Dim dir = IO.Path.GetDirectoryName(f)
        IO.File.WriteAllLines(IO.Path.Combine(dir, "motors.spin"), {"PUB forward(speed)", "  return speed", "PUB halt", "  return 0"})
        IO.File.WriteAllLines(IO.Path.Combine(dir, "beeper.spin"), {"PUB beep(hz, ms)", "  return hz"})
        ' the import line as the Import Blocks table leaves it in the program
        Dim l = IO.File.ReadAllLines(f).ToList
        l.Insert(l.IndexOf("DAT"), "{import:motors.spin*Red*functions*,beeper.spin*Blue*functions*}")
        IO.File.WriteAllLines(f, l, Text.Encoding.Unicode)
        Dim palette = Function() String.Join(",", mlib.tabL("functions").secL("").blkL.Select(Function(b) b.nameArg))
        For i = 1 To 2
            App.run(Sub()
                        ready()
                        globals.parseCommandLine({"blocks.exe", f}, True)
                        sheet.doUrefresh("test")
                        Try
                            Assert.Equal(2, importL.fileL.Count)
                            Assert.Contains("motors.forward", palette())
                            Assert.Contains("motors.halt", palette())
                            Assert.Contains("beeper.beep", palette())
                            clickmenu("File", "Save")
                        Finally
                            tabC.doCmd("Close me")
                        End Try
                        sheet.doUrefresh("test")
                        Assert.DoesNotContain("motors.", palette())
                    End Sub)
        Next
    End Sub

    <Fact>
    Public Sub ArduinoFunctionArgumentsWithoutATypeAreDeclaredInt()
        Dim f = IO.Path.Combine(tmpdir(), "fn.12b")
        IO.File.WriteAllLines(f, {"'**hardware=Arduino.Nano:0**'", "VAR", "PUB main'*(240,40)", "  _init", "PUB twice(x, y)'*(240,200)", "  return x", "DAT"}, Text.Encoding.Unicode)
        App.run(Sub()
                    device("Arduino.Nano")
                    globals.parseCommandLine({"blocks.exe", f}, True)
                End Sub)
        saveAsAndClose(f & ".cpp")
        Assert.Matches("int twice\(int x, *int +y\)", IO.File.ReadAllText(f & ".cpp"))
    End Sub

    ' wait, grabbed by its middle and dropped flush below start, joins it; Save As .12b and Open keep the chain
    <Fact>
    Public Sub PlainProgramKeepsItsChainAfterSaveCloseAndOpen()
        Dim f = IO.Path.Combine(tmpdir(), "plain.12b")
        App.run(Sub()
                    ready()
                    tabC.doCmd("New")
                    dragto(libpt("control", "block.start"), New Point(300, 300))
                    Dim st As blocks.blockC = _blks(_blks.Count - 1)
                    Dim g = libpt("control", "block.wait_time")
                    dragto(New Point(g.X + 18, g.Y + 6), New Point(st.bx + sheet.X + 22, st.by + sheet.Y + st.bLength + 9))
                End Sub)
        saveCloseOpen(f)
        App.run(Sub()
                    Dim top = gettop()
                    App.form.doCmd("Close")
                    Assert.Equal("block.wait_time", top.Single().nB(0).l.clas)
                End Sub)
    End Sub

    ' Save As .exe of a named program with a background block (the message box after it answered
    ' OK): a packing that fails says so and leaves no file; x.exe unpacks the program with its device
    ' into a folder app beside the program's files, and /run there plays it, sized by its background.
    <Fact>
    Public Sub SaveAsExePacksTheProgramThatUnpacksAndPlays()
        Dim d = tmpdir(), x = IO.Path.Combine(d, "x.exe"), dev As String = Nothing
        Dim u = IO.Directory.CreateDirectory(IO.Path.Combine(d, "app")).FullName
        Dim saveAs = Function() As String
                         App.run(Sub() clickmenu("File"))
                         filedialog(clickat(menu("File", "Save As")), x)
                         Dim box As Form = Nothing
                         Dim t = Now.AddSeconds(60)
                         While box Is Nothing AndAlso Now < t
                             Threading.Thread.Sleep(200)
                             App.run(Sub() box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "Success!" OrElse f.Text = "Error"))
                         End While
                         xdotool(clickat(box.Controls.OfType(Of Button).Single, New Point(5, 5)))
                         Return box.Text
                     End Function
        Dim sh = Function(cmd As String) As String
                     Dim si As New ProcessStartInfo("sh", "-c '" & cmd & "'") With {.UseShellExecute = False, .WorkingDirectory = u, .RedirectStandardOutput = True}
                     si.EnvironmentVariables("HOME") = d
                     Using p = Process.Start(si)
                         Return p.StandardOutput.ReadToEnd()
                     End Using
                 End Function
        App.run(Sub()
                    ready()
                    tabC.doCmd("New")
                    dragto(libpt("gui", "gui.background"), New Point(400, 300))
                    clickmenu("File")
                    dev = curhw.devicexml
                End Sub)
        filedialog(clickat(menu("File", "Save As")), IO.Path.Combine(d, "prog.12b"))
        ' no 7-Zip to be found (xdotool is)
        Dim path = Environment.GetEnvironmentVariable("PATH")
        Process.Start("ln", "-s /usr/bin/xdotool " & d).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", d)
        Try
            Assert.Equal("Error", saveAs())
        Finally
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
        Assert.False(IO.File.Exists(x))
        Assert.Equal("Success!", saveAs())
        App.run(Sub() App.form.doCmd("Close"))
        For Each f In IO.Directory.GetFiles(IO.Path.GetDirectoryName(extd.appdir))
            IO.File.Copy(f, IO.Path.Combine(d, IO.Path.GetFileName(f)))
        Next
        sh("chmod +x ../x.exe && ../x.exe")
        Assert.True(IO.File.Exists(IO.Path.Combine(u, "temprun.12b")))
        Assert.Equal(IO.File.ReadAllBytes(dev), IO.File.ReadAllBytes(IO.Path.Combine(u, "device.xml")))
        Dim ps As New ProcessStartInfo("sh", "-c 'exec mono ../blocks.exe /run temprun.12b 2>err'") With {.UseShellExecute = False, .WorkingDirectory = u}
        ps.EnvironmentVariables("HOME") = d
        Using p = Process.Start(ps)
            Try
                Dim geo = ""
                Dim t0 = Now
                While Not geo.Contains("Width: 400") AndAlso (Now - t0).TotalSeconds < 60 AndAlso Not p.HasExited
                    Threading.Thread.Sleep(500)
                    geo = sh("xwininfo -name ""12Blocks Runtime"" 2>/dev/null")
                End While
                Assert.Contains("Height: 300", geo)
                Assert.DoesNotContain("Problem", IO.File.ReadAllText(IO.Path.Combine(u, "err")))
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub
End Class
