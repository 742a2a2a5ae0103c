' The start: main window, palette, program tab.
Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensWithThePaletteOfTheLibrary()
        ' cmd.xml in the application directory is read straight from disk, so the palette is
        ' checked against the file itself. Every node class listed there must be found by the
        ' palette's lookup.
        Dim library As New Xml.XmlDocument
        library.Load(IO.Path.Combine(extd.appdir, "cmd.xml"))
        App.run(Sub()
                    Assert.True(App.form.Visible)
                    Assert.NotNull(globals.curTab)
                    ' The XPath //tab//node matches node elements at any depth under any tab
                    ' element, so nested sections are checked too.
                    For Each n As Xml.XmlElement In library.SelectNodes("//tab//node")
                        Assert.NotNull(globals.mlib.find(n.GetAttribute("class")))
                    Next
                    Assert.Contains("control", globals.mlib.tabL.Keys)
                End Sub)
    End Sub

    ' closes the dialogs over the sheet (the Welcome screen among them)
    Private Shared Sub nodialogs()
        ' Each pass closes the topmost dialog. Closing must remove its entry from winStack, or
        ' this loop would never end.
        While App.form.winStack.Count > 0
            App.form.winStack(App.form.winStack.Count - 1).cc.close()
        End While
    End Sub

    ' answers the modal windows that action a opens, one after the other, with answer: fills in the
    ' window's text box (if it has one) and clicks its default button, else cancels it. Returns their
    ' texts.
    Private Shared Function answering(answers As String(), a As System.Action) As List(Of String)
        Dim seen As New List(Of String), last As Form = Nothing
        ' The test uses a Windows Forms timer, which ticks on the UI thread. It therefore keeps
        ' firing while a modal dialog's own message loop runs inside a().
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   ' The answered form (last) is skipped, as are the main window,
                                   ' hidden forms and everything once all answers are used. With
                                   ' the Exit For below, each tick handles at most one new dialog.
                                   If f Is App.form OrElse f Is last OrElse Not f.Visible OrElse seen.Count >= answers.Length Then Continue For
                                   last = f
                                   Dim txt As String = f.Text
                                   For Each c As Control In f.Controls
                                       ' Each control's text is recorded before a text box gets
                                       ' its answer, so seen holds what the dialog showed. For
                                       ' example, "Title|label|oldtext|OK".
                                       txt &= "|" & c.Text
                                       ' The answer is indexed by seen.Count before the Add, so
                                       ' the nth dialog gets answers(n-1).
                                       If TypeOf c Is TextBox Then c.Text = answers(seen.Count)
                                   Next
                                   seen.Add(txt)
                                   ' A Nothing answer cancels even when the form has a default
                                   ' button. An empty string still clicks it.
                                   If f.AcceptButton IsNot Nothing AndAlso answers(seen.Count - 1) IsNot Nothing Then
                                       Dim b As Button = f.AcceptButton, p = b.PointToScreen(New Point(b.Width \ 2, b.Height \ 2))
                                       ' The default button is clicked with a real pointer event
                                       ' at its centre on screen, through xdotool.
                                       Process.Start("xdotool", String.Format("mousemove {0} {1} click 1", p.X, p.Y))
                                   Else
                                       ' Setting DialogResult on a modal form closes it.
                                       f.DialogResult = DialogResult.Cancel
                                   End If
                                   Exit For
                               Next
                           End Sub
        t.Start()
        ' The timer is stopped in Finally, so it cannot answer later dialogs if a() throws.
        Try
            a()
        Finally
            t.Stop()
        End Try
        Return seen
    End Function

    <Fact>
    Public Sub TheSheetBackgroundFollowsTheWindowSizeAlsoUnderADialog()
        ' The original size is kept so the Finally block can restore it whatever assertion fails.
        Dim sz As Size, bgnd As Control = Nothing
        Try
            App.run(Sub()
                        nodialogs()
                        sz = App.form.Size
                        bgnd = App.form.Controls.Find("dialogbgnd", True)(0)
                        App.form.Size = New Size(sz.Width + 60, sz.Height + 40)
                        ' After a resize, the background bitmap must have the sheet's new size.
                        Assert.Equal(sheet.Size, drw.gfxBgnd.Size)
                    End Sub)
            clickmenu("Help", "About")
            App.run(Sub()
                        App.form.Size = sz
                        Assert.Equal(sheet.Size, drw.gfxBgnd.Size)
                        ' the open dialog shows the new background, not the disposed one
                        Assert.Same(drw.gfxBgnd, bgnd.BackgroundImage)
                        ' Refresh redraws the dialog background with that bitmap, which would fail
                        ' if it had been disposed.
                        bgnd.Refresh()
                    End Sub)
        Finally
            App.run(Sub()
                        App.form.Size = sz
                        nodialogs()
                    End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub ShowingTheWelcomeScreenKeepsTheDeviceAndItsMode()
        App.run(Sub()
                    ' The previous mode is saved here and put back in Finally, so later tests
                    ' start from it.
                    Dim rt = curhw.runtype
                    Try
                        curhw.runtype = runE.emulate
                        ' the presets list other devices (NXT, read anew) and other modes of the demo board
                        hardwarec.clearhw("NXT.Mindstorm")
                        mm.showdialog2(New Welcome)
                        ' Showing the Welcome screen must leave both the chosen mode and the
                        ' device unchanged.
                        Assert.Equal(runE.emulate, curhw.runtype)
                        Assert.Equal(curhw.platform, d.name)
                    Finally
                        nodialogs()
                        curhw.runtype = rt
                    End Try
                End Sub)
    End Sub

    <Fact>
    Public Sub TheDeviceLinkAboveThePaletteOpensTheDeviceManager()
        App.run(Sub()
                    nodialogs()
                    App.form.Refresh()
                End Sub)
        ' The point sits halfway across libx and halfway down drawC.ty. Moving there first sets
        ' mlib.hoverbutton, and the down and up then act on that hover button.
        Dim p As New Point(libx \ 2, drawC.ty \ 2)
        mouse("move", p)
        App.run(Sub() Assert.Equal(curhw.name, mlib.hoverbutton.name))
        mouse("down", p)
        mouse("up", p)
        App.run(Sub()
                    ' Exactly one dialog is open, and it is the device manager.
                    Assert.Equal(1, App.form.winStack.Count)
                    Assert.IsType(Of hardware)(App.form.winStack(0).cc)
                    nodialogs()
                End Sub)
    End Sub

    <Fact>
    Public Sub CancellingEditFontKeepsTheBlockFonts()
        App.run(Sub()
                    nodialogs()
                    Dim f = vplib.Globals.bfont
                    ' The single Nothing answer cancels the one dialog. The block font must still
                    ' be the same object afterwards.
                    Dim seen = answering({Nothing}, Sub() clickmenu("Edit", "Font"))
                    Assert.Equal(1, seen.Count)
                    Assert.Same(f, vplib.Globals.bfont)
                End Sub)
    End Sub

    <Fact>
    Public Sub HelpRegisterAsksForNameAndKeyAndTheLicenceServerRefuses()
        App.run(Sub()
                    nodialogs()
                    ' Three windows follow in order: the first gets "A User", the second
                    ' "ABCD-1234", and the third is confirmed with an empty text.
                    Dim seen = answering({"A User", "ABCD-1234", ""}, Sub() clickmenu("Help", "Register"))
                    Assert.Equal(3, seen.Count)
                    Assert.Contains("days left", seen(0))
                    Assert.Contains("Licence key", seen(1))
                    ' An empty stored name after all three answers shows that the key was not
                    ' accepted.
                    Assert.Equal("", vplib.Reg.getname())
                    Assert.Contains("Unregistered", vplib.Register.rgstrgetAbout())
                End Sub)
    End Sub

    ' a first start that lies in the future leaves no evaluation days (Help > About)
    <Fact>
    Public Sub AFirstStartInTheFutureDoesNotLengthenTheEvaluation()
        App.run(Sub()
                    nodialogs()
                    ' The first start is set 100 days ahead, in the invariant yyyy-MM-dd form.
                    vplib.Globals.setstr("firststart", Date.Today.AddDays(100).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture))
                End Sub)
        ' The Help menu is opened with a click before its About item is clicked.
        App.xdotool(App.clickat(App.menu("Help")))
        App.xdotool(App.clickat(App.menu("Help", "About")))
        App.run(Sub()
                    ' Single also asserts that About is the only window on the stack.
                    Assert.IsType(Of About)(App.form.winStack.Single.cc)
                    Assert.Equal("Unregistered: the evaluation period has ended", App.form.Controls.Find("LabelVersion", True).Single.Text)
                    nodialogs()
                End Sub)
    End Sub
End Class
