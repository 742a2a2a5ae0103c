' Guided tutorials (File > Tutorials), the Test window (File > Test) replaying a recorded session and
' a file round trip, and the /run player loading an exported program.
Public Class TutorialTests
    Private Shared Function panel() As tutorialp
        Return sheet.Controls.OfType(Of tutorialp).FirstOrDefault()
    End Function

    ' a user's wait block dropped under the start block on the sheet; the start block
    Private Shared Function waitUnderStart() As blocks.blockC
        Dim st As blocks.blockC = _blks(0)
        dragto(libpt("control", "block.wait_time"), New Point(st.bx + sheet.X + 2, st.by + sheet.Y + st.bLength + 2))
        Return st
    End Function

    <Fact>
    Public Sub TutorialFromMenuAdvancesWhenTheRightBlocksArePlacedAndRecordsProgress()
        Dim t As tutorialp = Nothing
        App.run(Sub()
                    ready()
                    clickmenu("File", "Tutorials", "first.12b")
                    t = panel()
                    Assert.NotNull(t)
                    ' the tutorial's own blocks became steps and left the sheet
                    Assert.Equal(0, _blks.Count)
                    Assert.Equal(2, tutor.show.Count)
                    Assert.StartsWith("Drag the start block", t.Controls("msg").Text)
                End Sub)
        App.pump(700)
        App.run(Sub()
                    Assert.StartsWith("You need to drag the right block", t.Controls("reas").Text)
                    ' a wrong block first: the step stays
                    dragto(libpt("control", "block.wait_time"), New Point(300, 300))
                End Sub)
        App.pump(700)
        App.run(Sub()
                    Assert.Equal("You need to drag the right block from the library", t.Controls("reas").Text)
                    App.form.doCmd("Select All")
                    App.form.doCmd("Delete")
                    dragto(libpt("control", "block.start"), New Point(300, 300))
                End Sub)
        App.pump(700)
        App.run(Sub()
                    Assert.StartsWith("Attach a wait block", t.Controls("msg").Text)
                    Assert.Equal("wait $ ms", waitUnderStart().nB(0).nameArg)
                End Sub)
        App.pump(700)
        App.run(Sub()
                    Assert.StartsWith("Congratulations", t.Controls("msg").Text)
                    ' progress.xml is written and read back into the list that More tutorials shows
                    xdotool(clickat(t.Controls("moreB"), New Point(5, 5)))
                    Assert.Null(panel())
                    Dim lv = ctl(Of ListView)(App.form, "tutChoose")
                    Assert.Equal({"first", "completed"}, {lv.Items(0).Text, lv.Items(0).SubItems(1).Text})
                    ready()
                    curTab.ischanged = False
                End Sub)
    End Sub

    <Fact>
    Public Sub TutorialOverAChangedProgramOpensInATabOfItsOwn()
        Dim t As tutorialp = Nothing, first As tabC = Nothing
        App.run(Sub()
                    ready()
                    dragto(libpt("control", "block.start"), New Point(300, 300))
                    first = curTab
                    Assert.True(first.ischanged)
                    clickmenu("File", "Tutorials", "first.12b")
                    t = panel()
                    ' a new tab with the tutorial's own steps; the program stays in its tab, changed
                    Assert.NotSame(first, curTab)
                    Assert.Equal("block.start", tutor.show(0).addb.l.clas)
                    Assert.Equal(1, first.__blks.Count)
                    Assert.True(first.ischanged)
                    dragto(libpt("control", "block.start"), New Point(300, 300))
                End Sub)
        App.pump(700)
        App.run(Sub()
                    Assert.StartsWith("Attach a wait block", t.Controls("msg").Text)
                    xdotool(clickat(t.Controls("moreB"), New Point(5, 5)))
                    ready()
                    curTab.doclose(DialogResult.No)
                    ready()
                    curTab.ischanged = False
                End Sub)
    End Sub

    ' with no progress.xml, first.12b opened from the File menu and its first step (start) done; the file's path
    Private Shared Function atSecondStep() As String
        Dim progress = pcmb({vpwidget.globals.extd.userdir, "tutorials", "progress.xml"})
        App.run(Sub()
                    ready()
                    IO.File.Delete(progress)
                    clickmenu("File", "Tutorials", "first.12b")
                    dragto(libpt("control", "block.start"), New Point(300, 300))
                End Sub)
        App.pump(700)
        Return progress
    End Function
    Private Shared Function completed(progress As String) As Boolean
        Return IO.File.Exists(progress) AndAlso IO.File.ReadAllText(progress).Contains("completed")
    End Function

    ' at the second step with the start block deleted, Do it for me and Show me find nowhere to attach the wait
    ' block: the step stays, and the panel goes on checking until the user does it
    <Fact>
    Public Sub DoItAndShowMeWithNowhereToAttachKeepTheStep()
        Dim progress = atSecondStep()
        App.run(Sub()
                    App.form.doCmd("Select All")
                    App.form.doCmd("Delete")
                    xdotool(clickat(panel().Controls("doB"), New Point(5, 5)), clickat(panel().Controls("showme"), New Point(5, 5)))
                    Assert.StartsWith("Attach a wait block", panel().Controls("msg").Text)
                    Assert.False(completed(progress))
                    dragto(libpt("control", "block.start"), New Point(300, 300))
                    waitUnderStart()
                End Sub)
        App.pump(700)
        App.run(Sub()
                    Assert.True(completed(progress))
                    xdotool(clickat(panel().Controls("Button1"), New Point(5, 5)))
                    curTab.doclose(DialogResult.No)
                    ready()
                    curTab.ischanged = False
                End Sub)
    End Sub

    <Fact>
    Public Sub MoreTutorialsStopsTheOldPanelFromChecking()
        Dim progress = atSecondStep()
        App.run(Sub()
                    ' at the second step, More tutorials loads the tutorial again, and its new panel is closed
                    Assert.StartsWith("Attach a wait block", panel().Controls("msg").Text)
                    xdotool(clickat(panel().Controls("moreB"), New Point(5, 5)))
                    xdotool(clickat(ctl(Of Button)(App.form, "loadB"), New Point(5, 5)))
                    xdotool(clickat(panel().Controls("Button1"), New Point(5, 5)))
                    Assert.Null(panel())
                    dragto(libpt("control", "block.start"), New Point(300, 300))
                    waitUnderStart()
                End Sub)
        App.pump(700)
        App.run(Sub()
                    ' no panel checks the blocks, so the tutorial is not completed
                    Assert.False(completed(progress))
                    curTab.doclose(DialogResult.No)
                    ready()
                    curTab.ischanged = False
                End Sub)
    End Sub

    <Fact>
    Public Sub TutorialOpenedOverAnotherShowsOnlyItsOwnPanel()
        Dim progress = atSecondStep()
        App.run(Sub()
                    ' at the second step, the tutorial is opened again from the File menu
                    Assert.StartsWith("Attach a wait block", panel().Controls("msg").Text)
                    clickmenu("File", "Tutorials", "first.12b")
                    Assert.Single(sheet.Controls.OfType(Of tutorialp))
                    Assert.StartsWith("Drag the start block", panel().Controls("msg").Text)
                    dragto(libpt("control", "block.start"), New Point(300, 300))
                End Sub)
        App.pump(700)
        App.run(Sub()
                    Assert.StartsWith("Attach a wait block", panel().Controls("msg").Text)
                    Assert.False(completed(progress))
                    xdotool(clickat(panel().Controls("Button1"), New Point(5, 5)))
                    ' both tutorial tabs closed, so no Delete leaves its block among the dragged ones
                    curTab.doclose(DialogResult.No)
                    curTab.doclose(DialogResult.No)
                    ready()
                    curTab.ischanged = False
                End Sub)
    End Sub

    ' the setting for File > Test's folder, pointed at a new one with its ui and files folders
    Private Shared Function autodir() As String
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "autotest" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(dir, "ui"))
        IO.Directory.CreateDirectory(IO.Path.Combine(dir, "files"))
        autotestFC.autotestdir = dir
        autotestFC.testUI.uidir = IO.Path.Combine(dir, "ui") & "/"
        Return dir
    End Function
    Private Shared Function ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub TestWindowReplaysARecordedSessionAndAFileRoundTrip()
        Dim dir = autodir()
        IO.Directory.CreateDirectory(IO.Path.Combine(dir, "files", "demo"))
        IO.File.Copy(IO.Path.Combine(extd.docsdir, "samples", "DemoBoard", "blink.12b"), IO.Path.Combine(dir, "files", "demo", "blink.12b"))
        Dim f As autotestFC = Nothing
        Dim tabs As Integer
        App.run(Sub()
                    ready()
                    tabs = tabL.Count
                    menu("File", "Test").PerformClick() ' a hidden item: no click of a user reaches it
                    f = autotestF
                    Dim list = ctl(Of CheckedListBox)(f, "testB")
                    ' Files: the program is reloaded, saved again, compared and compiled
                    Assert.Equal(IO.Path.Combine(dir, "files", "demo", "blink.12b"), CStr(list.Items(0)))
                    press(f, "runB")
                    Assert.Equal(CheckState.Unchecked, list.GetItemCheckState(0))
                    Assert.Equal(tabs, tabL.Count)
                    ' UI: a session is recorded from the sheet's mouse and the main commands
                    ctl(Of TabControl)(f, "testType").SelectedIndex = 1
                    ctl(Of TextBox)(f, "namet").Text = "drag"
                    press(f, "recordUIB")
                    dragto(libpt("control", "block.start"), New Point(300, 300))
                    App.form.doCmd("Copy")
                    App.form.doCmd("Paste")
                    press(f, "stopUIB")
                    Assert.Equal(2, _blks.Count)
                    Dim saved = IO.File.ReadAllLines(IO.Path.Combine(dir, "ui", "drag.txt"))
                    Assert.StartsWith("2blk 0top", saved(0))
                    Assert.Contains(saved, Function(l) l.StartsWith("md,"))
                    Assert.Contains("c,Paste", saved)
                    Assert.Equal({"drag.txt"}, list.Items.Cast(Of String).ToArray)
                    ' replayed on an empty sheet: the same blocks, so it passes
                    ready()
                    list.SetItemChecked(0, True)
                    press(f, "runB")
                    Assert.EndsWith("=Passed", ctl(Of TextBox)(f, "statusT").Text)
                    Assert.Equal(CheckState.Unchecked, list.GetItemCheckState(0))
                    ' replayed over the blocks already there: another result, so it fails and stays checked
                    list.SetItemChecked(0, True)
                    press(f, "runB")
                    Assert.EndsWith("=Fail", ctl(Of TextBox)(f, "statusT").Text)
                    Assert.Equal(CheckState.Checked, list.GetItemCheckState(0))
                    f.Close()
                    ready()
                    curTab.ischanged = False
                End Sub)
    End Sub

    <Fact>
    Public Sub TestWindowCycleRunsTheBoardCommandsUntilStopped()
        autodir()
        Dim f As autotestFC = Nothing
        Dim rt0 As runE, bt As tabC = Nothing
        App.run(Sub()
                    ready()
                    globals.gfn = IO.Path.Combine(extd.docsdir, "samples", "DemoBoard", "blink.12b")
                    globals.loadgfn()
                    rt0 = curhw.runtype
                    bt = curTab
                    curhw.runtype = runE.device
                    mm.doCmd("Port Manager")
                    xdotool(clickat(vplib.PortManager.portdrop))
                    xdotool(clickat(vplib.PortManager.portdrop.DropDownItems.Cast(Of ToolStripItem).First(Function(it) it.Text = "Board")))
                    App.form.doCmd("Test")
                    f = autotestF
                    ctl(Of TabControl)(f, "testType").SelectedIndex = 2
                    Assert.Equal(CheckState.Checked, ctl(Of CheckedListBox)(f, "testB").GetItemCheckState(0))
                End Sub)
        ' Run's Click loops until Stop: the window's own loop takes the click, and the status is read from here
        Process.Start("xdotool", clickat(ctl(Of Button)(f, "runB"), New Point(5, 5))).WaitForExit()
        Dim t0 = Now
        While Not ctl(Of TextBox)(f, "statusT").Text.StartsWith("Result for 4:") AndAlso (Now - t0).TotalSeconds < 60
            Threading.Thread.Sleep(200)
        End While
        press(f, "StopB")
        App.pump(3000)
        App.run(Sub()
                    Dim log = Clipboard.GetText()
                    ' Burn, Run, the link's counts, Stop, Tab: each gives its line
                    Assert.Contains("Result for 0:", log)
                    Assert.Matches("Result for 2:\+IOStats=tx=\d+,rx=\d+:", log)
                    Assert.Contains("Result for 4:", log)
                    Assert.Equal(CheckState.Checked, ctl(Of CheckedListBox)(f, "testB").GetItemCheckState(0))
                    f.Close()
                    mm.doCmd("Stop")
                    curhw.runtype = rt0
                    ' the Tab step switched to some tab: back to the program's
                    tabC.switchto(bt)
                    curTab.doclose(DialogResult.No)
                End Sub)
    End Sub

    ' the text xwininfo prints for the windows of this display
    Private Shared Function windows() As String
        Dim si As New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(si)
            Dim s = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return s
        End Using
    End Function

    <Fact>
    Public Sub RunPlayerOpensAnExportedProgramSizedByItsBackgroundAndRunsIt()
        Dim dir = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "player" & Guid.NewGuid.ToString("N"))).FullName
        Dim f = IO.Path.Combine(dir, "temprun.12b")
        ' the <stacks> XML that Save As .exe writes for the background block, and its image beside it
        App.run(Sub()
                    Dim doc As New Xml.XmlDocument
                    Dim xn = doc.CreateElement("stacks"), xd = doc.CreateElement("stack")
                    doc.AppendChild(xn) : xn.AppendChild(xd)
                    mlib.find("gui.background").getXmlforkids(xd, Nothing, doc, True, False)
                    CType(xd.SelectSingleNode("node/param[@name='size']"), Xml.XmlElement).SetAttribute("value", "333,222")
                    doc.Save(f)
                End Sub)
        IO.File.WriteAllBytes(f & ".binary", {1, 2, 3})
        Dim si As New ProcessStartInfo("sh", String.Format("-c 'exec mono blocks.exe /run ""{0}"" 2>""{0}.err""'", f)) With {.UseShellExecute = False, .WorkingDirectory = IO.Path.GetDirectoryName(GetType(main).Assembly.Location)}
        si.EnvironmentVariables("HOME") = dir
        Using p = Process.Start(si)
            Try
                Dim t0 = Now
                While Not windows().Contains(" 333x222+") AndAlso (Now - t0).TotalSeconds < 60 AndAlso Not p.HasExited
                    Threading.Thread.Sleep(500)
                End While
                Assert.Contains(" 333x222+", windows())
                ' the run (the upload to the board) ends without an error
                Threading.Thread.Sleep(3000)
                Assert.False(p.HasExited)
                Assert.DoesNotContain("Problem", IO.File.ReadAllText(f & ".err"))
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub
End Class
