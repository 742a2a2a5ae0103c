' The wizards of visual parameters: each opens from its block with a click on the parameter,
' takes input through its own controls, and gives the block its value and code.
Public Class WizardTests
    Implements IDisposable
    ''' <summary>
    ''' b and p are the block the current test placed last and the parameter whose visual parameter
    ''' it clicked; Dispose reads both, so a test that sets b to Nothing, as after a file is closed
    ''' and reopened, keeps Dispose from removing a block that is no longer on the sheet.
    ''' </summary>
    Private b As blockC, p As param

    ''' <summary>
    ''' The new block is taken from the foreground list and the list is cleared, so the next
    ''' createfromlib or openw finds its own block at index 0.
    ''' </summary>
    Private Function openw(cls As String) As Form
        drag.createfromlib(mlib.find(cls), New Point(400, 300))
        b = drag.fgndItems(0)
        drag.fgndItems.Clear()
        ' Nothing entries in bParam are skipped; First throws if the class has no parameter with a
        ' visual parameter, so openw only suits wizard blocks.
        p = b.bParam.First(Function(x) x IsNot Nothing AndAlso x.vp IsNot Nothing)
        Return clickp(p)
    End Function
    ' a user's click on the parameter q of a block on the sheet (the Welcome screen closed): the dialog it opens
    Private Shared Function clickp(q As param) As Form
        ' Windows are closed from the top of the stack down; the loop ends only as each close
        ' takes its window off winStack, and the count check at the end depends on the stack
        ' starting empty.
        While App.form.winStack.Count > 0
            App.form.winStack(App.form.winStack.Count - 1).cc.close()
        End While
        sheet.Refresh()
        ' xv and y are the parameter's place on the sheet, moved by the sheet's X and Y and 5
        ' pixels inward; e.g. xv 120, y 40 with the sheet at 200,60 gives the point 325,105.
        xdotool(App.clickat(sheet, New Point(q.xv + sheet.X + 5, q.y + sheet.Y + 5)))
        ' The click must have opened exactly one window, the wizard; its cc is cast to Form, which
        ' throws if the wizard is not a form.
        Assert.Equal(1, App.form.winStack.Count)
        Return CType(App.form.winStack(0).cc, Form)
    End Function

    ' The last block a test placed leaves the sheet with it; its poll thread (sim, tuio) stops.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit builds a new instance for each test and disposes it after, so this runs once per
        ' test; removal goes through App.run like the test bodies.
        If b IsNot Nothing Then App.run(Sub() remove(b))
        If p IsNot Nothing Then p.vp.deactivate()
    End Sub


    ''' <summary>
    ''' f is an Object, so the same call reaches into a dialog, an editor control or a visual
    ''' parameter; the cast throws if the named control is not a TextBox.
    ''' </summary>
    Private Shared Sub settext(f As Object, name As String, t As String)
        CType(ctl(f, name), TextBox).Text = t
    End Sub

    ' The block as saved, with the code its visual parameter gives.
    Private Function saved() As Xml.XmlElement
        ' A fresh document and chain element are built on each call, so the XML shows the
        ' parameter's value and code at the moment of the call.
        Dim doc As New Xml.XmlDocument
        Return b.getXmlforkids(doc.CreateElement("chain"), Nothing, doc, False, False)
    End Function

    Private Shared Sub remove(ParamArray b() As blockC)
        ' ParamArray lets one block or an array be removed in one removal action, as the sync test
        ' does with its function blocks.
        Call (New addblockAct).rmb(b.ToList, Nothing, Nothing).finish(True, False)
    End Sub

    ''' <summary>
    ''' Left button, one click, no wheel delta; x and y are in the target control's own coordinates,
    ''' for handlers fired through raise without a real pointer.
    ''' </summary>
    Private Shared Function mouse(x As Integer, y As Integer) As MouseEventArgs
        Return New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
    End Function

    <Fact>
    Public Sub ColourButtonSetsTheNumber()
        App.run(Sub()
            Dim f = openw("create.color")
            ' The colour buttons are found by Tag among the scroll bar's siblings; String.Equals
            ' returns False for a Nothing Tag, so untagged controls are passed over.
            For Each c As Control In CType(ctl(f, "HScrollBar1"), Control).Parent.Controls
                If "red".Equals(c.Tag) Then xdotool(App.clickat(c, New Point(5, 5)))
            Next
            press(f, "OK_Button")
            ' 16711680 is &HFF0000, the highest byte of the 24 set, as the red button gives it.
            Assert.Equal("16711680", p.value)
            Assert.Contains("value=""16711680""", saved().OuterXml)
        End Sub)
    End Sub

    <Fact>
    Public Sub CommentAndCodeEditorsKeepTheirLines()
        App.run(Sub()
            ' Both editors run the same steps; each block is removed at the end of its turn so the
            ' next openw works on a block of its own.
            For Each cls In {"block.comment", "block.code"}
                    Dim f = openw(cls)
                Dim ed As editcomment = ctl(f, "mtb")
                ' The editor sits in the OK button's grandparent, the same container as the
                ' dialog's buttons.
                Assert.Same(CType(ctl(f, "OK_Button"), Control).Parent.Parent, ed.Parent)
                settext(ed, "textb", "a := 1" & vbLf & "b := 2")
                press(f, "OK_Button")
                ' The LF typed in the box comes back in the value as a CR between the lines.
                Assert.Equal("a := 1" & vbCr & "b := 2", p.value)
                Dim h = CType(p.vp, gpComment).md.height
                p.vp.newvalue("a := 1")
                ' newvalue sets a one-line value without the dialog, and the measured height must
                ' shrink from the two-line one.
                Assert.True(h > CType(p.vp, gpComment).md.height)
                remove(b)
            Next
            Dim f2 = "/tmp/wiz-pic.png"
            Using bm As New Bitmap(40, 30)
                bm.Save(f2, Drawing.Imaging.ImageFormat.Png)
            End Using
            Dim c As New commentD, t As New commentD
            ' With size 0,0 the picture keeps its file's own height: the 40 by 30 bitmap adds 30
            ' to the height of the caption text alone.
            c.parse("<pic caption=""robot"" file=""" & f2 & """ size=""0,0"">", False, "")
            t.parse("robot", False, "")
            Assert.Equal(t.height + 30, c.height)
        End Sub)
    End Sub

    <Fact>
    Public Sub DanceButtonsAppendMovesAndClearEmpties()
        App.run(Sub()
            Dim f = openw("ui.dance")
            ' The two buttons append their letters in press order, f then r; Button5 then empties
            ' the value, and an empty value must still measure to a positive width.
            press(f, "Button1") : press(f, "Button4")
            Assert.Equal("fr", p.value)
            press(f, "Button5")
            press(f, "OK_Button")
            Assert.Equal("", p.value)
            p.vp.measure()
            Assert.True(p.vp.size.Width > 0)
        End Sub)
    End Sub

    <Fact>
    Public Sub MenuWizardAddsAChoice()
        App.run(Sub()
            Dim f = openw("ui.menu")
            ' OK with no choice yet closes and leaves the menu empty
            press(f, "OK_Button")
            ' OK with no choice closes the dialog and leaves the value empty, so the wizard is
            ' opened again with clickp.
            Assert.Empty(App.form.winStack)
            Assert.Equal("", p.value)
            f = clickp(p)
            settext(f, "newvar", "speed")
            press(f, "addv")
            settext(f, "button", "1") : settext(f, "max", "20")
            press(f, "OK_Button")
            ' Only name, button and max were typed; min=0, step=1 and the empty code are what the
            ' wizard fills in.
            Assert.Equal("speed(button=1,min=0,max=20,step=1,code=)", p.value)
            Assert.Equal("choose!", saved().GetAttribute("icode"))
        End Sub)
    End Sub

    <Fact>
    Public Sub ScoreKeyboardWritesNotesAndRestsGiveWaits()
        App.run(Sub()
            ' The device name is saved and set so the generated code takes the tone and pauset
            ' form; Finally puts it back even when an assertion fails.
            Dim dn = vpwidget.globals.d.name
            Try
                vpwidget.globals.d.name = "Arduino"
                Dim f = openw("sound.play_score")
                settext(f, "scoreT", "")
                Dim kb As Control = ctl(f, "keyboardP")
                kb.Refresh()
                ' A press near the panel's lower left corner gives c; the space appended after it
                ' is a rest.
                raise(kb, "MouseDown", mouse(5, kb.Height - 5))
                raise(kb, "MouseUp", mouse(5, kb.Height - 5))
                CType(ctl(f, "scoreT"), TextBox).AppendText(" ")
                press(f, "OK_Button")
                Assert.Equal("""c """, p.value)
                ' The note gives a tone and a pause of 500, and the rest one more pause of 500.
                Assert.Equal("tone(_audiopin,262,490);" & vbCrLf & "pauset(500);" & vbCrLf & "pauset(500);", saved().GetAttribute("icode"))
            Finally
                vpwidget.globals.d.name = dn
            End Try
        End Sub)
    End Sub

    ' the tune wizard: F# from its keyboard, "ab" typed and Enter press OK; the tune's string stays on one line
    <Fact>
    Public Sub ScoreEnterPressesOKAndTheTuneStaysOnOneLine()
        Dim f As Form = Nothing
        App.run(Sub() f = openw("sound.play_score"))
        ' The main window is focused first so the typed keys and Return reach the dialog; the
        ' keyboard click at 155,20 adds f# after the score's starting cdefg, and ab is typed after
        ' it.
        App.xdotool("windowfocus " & App.form.Handle.ToString, clickat(f, "keyboardP", 155, 20), clickat(f, "scoreT", 400, 40), "type ab", "key Return")
        App.run(Sub()
                    Assert.DoesNotContain(App.form.winStack, Function(x) x.cc Is f)
                    Assert.Equal("""cdefgf#ab""", p.value)
                    Dim fn = IO.Path.Combine(IO.Path.GetTempPath(), "wiz-tune.12b")
                    ' save12b writes the whole program, so the check sees the tune as one string
                    ' in one play call.
                    codeGenC.save12b(fn, vpwidget.globals.extd.dir)
                    Assert.Contains("_snd.play(string(""cdefgf#ab""))", IO.File.ReadAllText(fn))
                End Sub)
    End Sub

    ' a tune whose note's length divides down to 0 ("88c"), played: the wizard stays open and keeps it
    <Fact>
    Public Sub ScoreWithANoteOfNoLengthPlays()
        Dim f As Form = Nothing
        App.run(Sub() f = openw("sound.play_score"))
        ' ctrl+a selects the score's text, so 88c replaces it; Button1 plays it, and the pause
        ' lets the play run before the dialog is checked.
        App.xdotool("windowfocus " & App.form.Handle.ToString, clickat(f, "scoreT", 400, 40), "key ctrl+a", "type 88c", clickat(f, "Button1", 5, 5))
        Threading.Thread.Sleep(1000)
        App.run(Sub()
                    Assert.Contains(App.form.winStack, Function(x) x.cc Is f)
                    Assert.Equal("""88c""", p.value)
                    press(f, "OK_Button")
                End Sub)
    End Sub

    ' the move, vision and colour wizards: a number typed into the box and Enter press OK, the block keeps it
    <Fact>
    Public Sub MoveVisionAndColourWizardsTakeANumberAndEnter()
        ' a negative colour number: its low 24 bits give the colour, white
        For Each w In {({"motion.motor.turn", "valueT", "45", "45"}), ({"ui.opencv", "valueT", "45", "45"}), ({"create.color", "colorT", "45", "45"}), ({"create.color", "colorT", "-1", "16777215"})}
            ' Each row holds the block class, the text box, what is typed and the value expected;
            ' -1 in two's complement is all ones, and its low 24 bits give 16777215, which is 2^24
            ' minus 1.
            Dim f As Form = Nothing
            App.run(Sub() f = openw(w(0)))
            ' The -- ends xdotool's option parsing, so a typed -1 is taken as text and not as an
            ' option.
            App.xdotool("windowfocus " & App.form.Handle.ToString, clickat(f, w(1), 5, 5), "key ctrl+a", "type -- " & w(2), "key Return")
            App.run(Sub()
                        Assert.DoesNotContain(App.form.winStack, Function(x) x.cc Is f)
                        Assert.Equal(w(3), p.value)
                        remove(b)
                    End Sub)
        Next
    End Sub

    <Fact>
    Public Sub TweenCurvesGiveTablesAndTheEndTest()
        App.run(Sub()
            Dim f = openw("ui.tween")
            ' 2500 in the milliseconds box shows up as the value's +2500; prefix.
            settext(f, "mst", "2500")
            xdotool(clickat(f, "pic", 94, 19)) ' a waypoint on x, about 628,81
            press(f, "OK_Button")
            Assert.StartsWith("+2500;", p.value)
            Dim x = saved()
            ' The output code is split on CRLF so each table line can be found by its leading
            ' name.
            Dim ll() As String = x.GetAttribute("ocode").Split({vbCrLf}, StringSplitOptions.None)
            Dim times = ll.First(Function(l) l.StartsWith("_time")).Split(","c).Length
            ' The comma count of the _time line must equal that of both _val lines, so each time
            ' has an x and a y value.
            Assert.Equal({times, times}, ll.Where(Function(l) l.StartsWith("_val")).Select(Function(l) l.Split(","c).Length)) ' a value for each time
            Dim id = ctl(p.vp, "mt").id
            ' The end test compares the state with the number of times less two; e.g. a table of 5
            ' times gives if _state>3.
            Assert.Contains(String.Format("      if _state{0}>{1}", id, times - 2), ll)
            Assert.StartsWith("_inittween" & id, x.GetAttribute("icode"))
        End Sub)
    End Sub

    <Fact>
    Public Sub DependentTweenIsOnePathForBothVariables()
        App.run(Sub()
            ' Cancel leaves the wizard without a change; newvalue then sets the text as a file
            ' holds it, and OK on the reopened dialog must hand it back unchanged.
            press(openw("ui.tween"), "Cancel_Button")
            p.vp.newvalue("!+1000;0..100 0,0 50,50 100,100 1000,0") ' as a file keeps it
            press(clickp(p), "OK_Button")
            Assert.Equal("!+1000;0..100 0,0 50,50 100,100 1000,0", p.value)
            Dim ll() As String = Nothing, id = ctl(p.vp, "mt").id
            CType(p.vp, gpTween).getcode(ll)
            ' tab takes the line starting with the name and a space, the third space-separated
            ' field, and splits it on commas.
            Dim tab = Function(n As String) ll.First(Function(l) l.StartsWith(n & " ")).Split(" "c)(2).Split(","c)
            ' Each time divided by 80000, integer division, must equal the x entry at the same
            ' index; e.g. 800000 gives 10.
            Assert.Equal(tab("_time" & id).Select(Function(t) CStr(CLng(t) \ 80000)), tab("_val" & id & "x")) ' x runs with time
            Assert.Equal("0", tab("_val" & id & "y").Last)
        End Sub)
    End Sub

    ' No block of the program's own libraries has a "speech" parameter; a file can name one.
    <Fact>
    Public Sub SpeechParameterTakesAWordFile()
        App.run(Sub()
            drag.createfromlib(mlib.find("sound.speak_text"), New Point(400, 300))
            b = drag.fgndItems(0) : drag.fgndItems.Clear()
            Dim sp = b.bParam(0)
            ' The type is set by hand so the click opens the word-file wizard; p stays Nothing
            ' here, so Dispose only removes the block.
            sp.type = "speech"
            Dim f = clickp(sp)
            settext(f, "fileN", "hello")
            press(f, "OK_Button")
            ' winStack's count and the value are compared together: the dialog closed and the
            ' value is the typed name.
            Assert.Equal({0, "hello"}, {App.form.winStack.Count, sp.value})
            Assert.Contains("hello.say", saved().OuterXml)
        End Sub)
    End Sub

    <Fact>
    Public Sub MapperPointsGiveACaseStatement()
        App.run(Sub()
            Dim f = openw("ui.mapper")
            ' The points are typed out of order; the value lists them sorted by x and joined with
            ' spaces, and the case statement has one arm per point in that order.
            settext(f, "ptsT", "10,5" & vbLf & "0,0" & vbLf & "20,40")
            press(f, "OK_Button")
            Assert.Equal("0,0 10,5 20,40", p.value)
            Assert.Equal(String.Join(vbCrLf, {"case x", " 0:x:=0", " 10:x:=5", " 20:x:=40"}), saved().GetAttribute("icode"))
            remove(b)
            f = openw("ui.controller")
            ' The controller takes CRLF between lines as well and gives the same space-joined
            ' form.
            settext(f, "ptsT", "0,1" & vbCrLf & "5,6")
            press(f, "OK_Button")
            Assert.Equal("0,1 5,6", p.value)
        End Sub)
    End Sub

    <Fact>
    Public Sub TuioRowsFollowTheFiducialsSentToThePort()
        ' vp is kept outside App.run so the UDP send and the last check run on the test's own
        ' thread.
        Dim vp As gpTuio = Nothing
        App.run(Sub()
            Dim f = openw("ui.tuio")
            settext(f, "colorT", "3=tx,ty,ta")
            press(f, "OK_Button")
            Assert.Equal("3=tx,ty,ta", p.value)
            vp = p.vp
            vp.all.update()
        End Sub)
        ' OSC /tuio/2Dobj set s_id=7 id=3 x y a
        Dim m As New IO.MemoryStream
        ' Each string is written in ASCII and padded with zero bytes to a multiple of four; 4 -
        ' len Mod 4 always adds at least one zero, e.g. 11 bytes of address get 1, and 3 bytes of
        ' set get 1, to make 4.
        For Each s In {"/tuio/2Dobj", ",siifff", "set"}
            Dim bs = Text.Encoding.ASCII.GetBytes(s)
            m.Write(bs, 0, bs.Length) : m.Write(New Byte(3) {}, 0, 4 - bs.Length Mod 4)
        Next
        For Each bs In {BitConverter.GetBytes(7), BitConverter.GetBytes(3), BitConverter.GetBytes(0.5F), BitConverter.GetBytes(0.25F), BitConverter.GetBytes(CSng(Math.PI / 2))}
            ' BitConverter gives little-endian bytes on this platform and OSC sends its ints and
            ' floats big-endian, so each 4-byte argument is reversed.
            Array.Reverse(bs) : m.Write(bs, 0, 4)
        Next
        Using u As New Net.Sockets.UdpClient
            ' Port 3333 is the usual TUIO port; the pause after it gives the block's poll thread
            ' time to take the message.
            u.Send(m.ToArray, CInt(m.Length), "127.0.0.1", 3333)
        End Using
        Threading.Thread.Sleep(300)
        vp.all.update()
        ' The row shows x 0.5 as 500, y 0.25 as 250 and the angle pi/2 in degrees as 90.
        Assert.Equal("3=500,250,90", vp.all.all(0).str)
    End Sub

    ' a tuio block dropped from the palette under start, left without rows, then Run on the board: it runs
    <Fact>
    Public Sub TuioFromThePaletteUnderStartRuns()
        App.run(Sub()
            App.ready()
            dragto(libpt("control", "block.start"), New Point(300, 300))
            Dim st As blockC = _blks.Last
            ' The tuio block is dropped just under the start block's bottom edge so it joins that
            ' chain.
            dragto(libpt("wizards", "ui.tuio"), New Point(st.bx + sheet.X + 2, st.by + sheet.Y + st.bLength + 2))
            ' b is the start block so Dispose removes the chain, and p is the tuio's parameter so
            ' Dispose stops its poll thread.
            b = st : p = st.nB(0).bParam(0)
            xdotool(App.clickat(vplib.PortManager.portdrop))
            xdotool(App.clickat(vplib.PortManager.portdrop.DropDownItems.Cast(Of ToolStripItem).First(Function(it) it.Text = "Board")))
        End Sub)
        clickrun()
        ' pumpUntil waits up to 60000 ms for the status label to read Running before the Stop
        ' click.
        Assert.True(App.pumpUntil(Function() App.form.Controls.Find("statusL", True)(0).Text = "Running", 60000))
        xdotool(App.clickat(toolbar("Stop")))
    End Sub

    <Fact>
    Public Sub LcdPictureDrawsPixelsIntoItsBytes()
        App.run(Sub()
            Dim f = openw("lcd.draw.bgnd")
            Dim pic As Control = ctl(f, "pic")
            For Each pt In {New Point(2, 3), New Point(5, 19)}
                ' Each cell is 5 pixels square, so pt*5+1 lands inside cell pt; cell 2,3 sets bit
                ' 3 of the third byte, the 0x08 in the value.
                raise(pic, "MouseDown", mouse(pt.X * 5 + 1, pt.Y * 5 + 1))
                raise(pic, "MouseUp", mouse(pt.X * 5 + 1, pt.Y * 5 + 1))
            Next
            press(f, "OK_Button")
            Assert.StartsWith("0x00, 0x00, 0x08, 0x00, ", p.value)
            ' The value must hold 504 bytes, each with its comma.
            Assert.Equal(84 * 6, p.value.Split(","c).Length - 1)
            Dim again As New pickSprite2.pxc
            again.read(p.value, True)
            ' Reading the text back and writing it again must give the same text.
            Assert.Equal(p.value.Trim, again.str().Trim)
        End Sub)
    End Sub

    <Fact>
    Public Sub SpriteAndVectorAreSavedAsMediaFiles()
        App.run(Sub()
            IO.Directory.CreateDirectory(mediadir)
            Dim f = openw("ui.sprite")
            ' A click at 9,1 sets one cell; the sprite's header and first bytes are checked after
            ' OK writes the file.
            raise(ctl(f, "pic"), "MouseDown", mouse(9, 1))
            raise(ctl(f, "pic"), "MouseUp", mouse(9, 1))
            settext(f, "filen", "wizspr")
            press(f, "OK_Button")
            Assert.Equal("wizspr", p.value)
            Dim bs = IO.File.ReadAllBytes(IO.Path.Combine(mediadir, "wizspr.sprite"))
            Assert.Equal({1, 8, 0, 0, 0, &H10}, bs.Take(6).Select(Function(x) CInt(x)).ToArray)
            Assert.Contains("wizspr.sprite", saved().OuterXml)
            remove(b)
            f = openw("ui.vector")
            raise(ctl(f, "pic"), "MouseDown", mouse(10, 10))
            raise(ctl(f, "pic"), "MouseUp", mouse(10, 10))
            settext(f, "filen", "wizvec")
            press(f, "OK_Button")
            Assert.Equal("wizvec", p.value)
            Assert.True(IO.File.Exists(IO.Path.Combine(mediadir, "wizvec.vector")))
        End Sub)
    End Sub

    ' the sprite wizard: a new name typed, six cells clicked, OK: the sprite is written, shown on its block and
    ' in the dialog opened again
    <Fact>
    Public Sub SpriteDrawnUnderANewNameIsSavedOnOK()
        Dim f As Form = Nothing
        App.run(Sub() f = openw("ui.sprite"))
        App.xdotool("windowfocus " & App.form.Handle.ToString, clickat(f, "filen", 5, 5), "type ship")
        For i = 0 To 5
            ' Cells are 8 pixels wide, so x = 8i+4 hits the middle of cells 0 to 5 in the top row.
            App.xdotool(clickat(f, "pic", 8 * i + 4, 4))
        Next
        App.xdotool(clickat(f, "OK_Button", 5, 5))
        App.run(Sub()
                    Assert.Equal("ship", p.value)
                    Assert.Equal({1, 8, 0, 0, &H50, &H55}, IO.File.ReadAllBytes(IO.Path.Combine(mediadir, "ship.sprite")).Take(6).Select(Function(x) CInt(x)))
                    ' cells counts the set pixels; the block's own view and the reopened dialog
                    ' must both show all six.
                    Dim cells = Function(o As Object) CType(o, pickSprite.px).pix.Count(Function(x) x > 0)
                    Assert.Equal({6, 6}, {cells(ctl(p.vp, "v")), cells(ctl(clickp(p), "pxx"))})
                End Sub)
    End Sub

    ' a click at (px, py) in the control n of dialog f
    Private Shared Function clickat(f As Form, n As String, px As Integer, py As Integer) As String
        Dim pt As Point
        ' The point is turned into screen coordinates on the UI thread; the returned text is an
        ' xdotool command so several clicks, keys and typing go in one call.
        App.run(Sub() pt = CType(ctl(f, n), Control).PointToScreen(New Point(px, py)))
        Return String.Format("mousemove {0} {1} click 1", pt.X, pt.Y)
    End Function

    ' The vector wizard: a name and Tab load that drawing, the points clicked next are saved under the name when
    ' Enter in the name box presses OK.
    <Fact>
    Public Sub VectorNameTabLoadsAndEnterSavesTheDrawing()
        Dim f As Form = Nothing
        App.run(Sub() f = openw("ui.vector"))
        ' the window has the keyboard, as a window manager gives it to the window clicked
        App.xdotool("windowfocus " & App.form.Handle.ToString, clickat(f, "filen", 5, 5), "type wizstar", "key Tab")
        ' After Tab the vector wizard must still be the top window, with the named drawing loaded.
        Assert.IsType(Of pickVec)(App.form.winStack.Last.cc)
        App.xdotool(clickat(f, "pic", 30, 30), clickat(f, "pic", 120, 60), clickat(f, "filen", 5, 5), "key Return")
        App.run(Sub()
                    Assert.DoesNotContain(App.form.winStack, Function(x) x.cc Is f)
                    Assert.Equal("wizstar", p.value)
                    ' Two clicks give 14 bytes: three entries of 4 and 2 more; the three clicks of
                    ' the next test give four entries, 18 bytes.
                    Assert.Equal(3 * 4 + 2, IO.File.ReadAllBytes(IO.Path.Combine(mediadir, "wizstar.vector")).Length)
                End Sub)
    End Sub

    ' the vector wizard: a new name typed, three points clicked, OK: the drawing is written, shown on its block and
    ' in the dialog opened again
    <Fact>
    Public Sub VectorDrawnUnderANewNameIsSavedOnOK()
        Dim f As Form = Nothing
        App.run(Sub() f = openw("ui.vector"))
        App.xdotool("windowfocus " & App.form.Handle.ToString, clickat(f, "filen", 5, 5), "type star", clickat(f, "pic", 30, 30), clickat(f, "pic", 200, 40), clickat(f, "pic", 120, 200), clickat(f, "OK_Button", 5, 5))
        App.run(Sub()
                    Assert.Equal("star", p.value)
                    Assert.Equal(4 * 4 + 2, IO.File.ReadAllBytes(IO.Path.Combine(mediadir, "star.vector")).Length)
                    ' The block's view and the reopened dialog must hold the same four points.
                    Assert.Equal({4, 4}, {CType(ctl(p.vp, "v"), pickVec.vecI).vec.Count, CType(ctl(clickp(p), "vec"), pickVec.vecI).vec.Count})
                End Sub)
    End Sub

    <Fact>
    Public Sub GcodePointsAreKeptAndBecomeTargets()
        App.run(Sub()
            Dim f = openw("ui.gcode")
            settext(f, "nameT", "pick")
            ' insb puts in a first point, g91 0,0,0, under the name typed; the line appended after
            ' it is the second.
            press(f, "insb")
            CType(ctl(f, "gcodeT"), TextBox).AppendText("g91 10,20,-5" & vbLf)
            press(f, "OK_Button")
            Assert.Equal("pick;g91 0,0,0;g91 10,20,-5;", p.value)
            Assert.Equal("_scara.target(0,0,0);" & vbCrLf & "_scara.target(10,20,-5);", saved().GetAttribute("icode"))
            Dim fn = IO.Path.Combine(IO.Path.GetTempPath(), "wiz-gcode.12b")
            codeGenC.save12b(fn, vpwidget.globals.extd.dir)
            Dim txt = IO.File.ReadAllText(fn)
            ' The saved program keeps the whole value in a gcode comment line as well as the
            ' target calls.
            Assert.Contains("'gcode pick;g91 0,0,0;g91 10,20,-5;", txt)
            Assert.Contains("_scara.target(10,20,-5);", txt)
        End Sub)
    End Sub

    ' the simulator's field: Enter starts the next wall's line, OK keeps them all
    <Fact>
    Public Sub SimulatorWallsOnePerLine()
        Dim f As Form = Nothing
        App.run(Sub() f = openw("ui.sim"))
        ' Each wall is typed in quotes so its spaces stay in one xdotool argument; Return starts
        ' the second line.
        App.xdotool("windowfocus " & App.form.Handle.ToString, clickat(f, "TextBox1", 5, 5), "key ctrl+a", "type ""line 0,0 50,0""", "key Return", "type ""line 0,0 0,50""", clickat(f, "OK_Button", 5, 5))
        App.run(Sub()
            Assert.Equal("line 0,0 50,0;line 0,0 0,50", p.value)
            Assert.Equal(2, CType(ctl(p.vp, "diteml"), IList).Count)
        End Sub)
    End Sub

    <Fact>
    Public Sub SwarmMapShowsAColumnPerDevice()
        App.run(Sub()
            ' The device, the tab's device and a copy of the device list are kept, since OK on
            ' this wizard changes the global device; Finally puts all three back.
            Dim d0 = vpwidget.globals.d, my0 = curTab.myd
            Dim devs As New Dictionary(Of String, compilerC)(vpwidget.globals.extd.devices)
            Try
                Dim f = openw("ui.swarm")
                settext(f, "scoreT", "name=bot1,map[x=bot2.y,s=bot3.speed,t=bot2.t]")
                press(f, "OK_Button")
                p.vp.measure()
                Assert.Equal("bot1", vpwidget.globals.d.nick)
                Assert.Equal({"bot2", "bot3"}, vpwidget.globals.d.map.devToVar.Keys.ToArray)
                ' 156 pixels wide: three columns of 50 and 6 more.
                Assert.Equal(3 * 50 + 6, p.vp.size.Width)
            Finally
                vpwidget.globals.d = d0 : curTab.myd = my0
                vpwidget.globals.extd.devices.Clear()
                For Each kv In devs
                    vpwidget.globals.extd.devices(kv.Key) = kv.Value
                Next
            End Try
        End Sub)
    End Sub

    <Fact>
    Public Sub SyncKeysTimeTheFunctionsIntoTasks()
        App.run(Sub()
            Dim fs As New List(Of blockC)
            For Each n In {"wave", "spin"}
                ' Two function blocks, wave then spin, 60 pixels apart; key 1 stands for the first
                ' and key 2 for the second.
                drag.createfromlib(mlib.find("block.function"), New Point(400, 100 + 60 * fs.Count))
                drag.fgndItems(0).bParam(0).value = n
                fs.Add(drag.fgndItems(0))
            Next
            Dim f = openw("block.sync")
            xdotool(clickat(f, "eventT", 5, 5)) ' the window takes the keys once its text box was clicked
            press(f, "recb")
            ' Key 2 is pressed first, then key 1 after 120 ms, so spin starts near 0 and runs at
            ' least 100 ms, and wave follows with the last task's length of 1000.
            raise(ctl(f, "recb"), "KeyDown", New KeyEventArgs(Keys.D2))
            Threading.Thread.Sleep(120)
            raise(ctl(f, "recb"), "KeyDown", New KeyEventArgs(Keys.D1))
            press(f, "OK_Button")
            Dim t1 = b.nB(0), t2 = t1.nB(0)
            Assert.Equal({"block.timed_task", "spin"}, {t1.l.clas, t1.bParam(1).value})
            Assert.Equal({"wave", "1000"}, {t2.bParam(1).value, t2.bParam(2).value})
            Assert.True(vali(t1.bParam(0).value) < 100 AndAlso vali(t1.bParam(2).value) >= 100)
            ' The pause between the keys is about 0.12 s, so the last start is under one second.
            Assert.True(CDbl(p.value) < 1) ' the slot: the last start, in seconds
            remove(fs.ToArray)
        End Sub)
    End Sub

    ' timed tasks recorded with keys, then File > Save As, Close and Open: the same blocks and times come back,
    ' and the code waits for each task's time, counted from the timed tasks block, before it starts the task
    <Fact>
    Public Sub TimedTasksComeBackAfterSaveCloseOpenAndStartAtTheirTimes()
        ' The file name takes a GUID so each run writes a file of its own.
        Dim fn = IO.Path.Combine(IO.Path.GetTempPath(), "wiz-timed" & Guid.NewGuid.ToString("N") & ".12b"), f As Form = Nothing, was As String = Nothing
        ' chain walks from the sync block down its first child links and joins each block's class
        ' and parameter values, so one string compares the whole chain.
        Dim chain = Function()
                        Dim l As New List(Of String), k = _blks.Find(Function(x) x.l.clas = "block.sync")
                        While k IsNot Nothing
                            l.Add(k.l.clas & ":" & String.Join(",", k.bParam.Select(Function(q) q.value))) : k = k.nB(0)
                        End While
                        Return String.Join(";", l)
                    End Function
        App.run(Sub()
            App.ready()
            For Each n In {"f", "g"}
                drag.createfromlib(mlib.find("block.function"), New Point(300, 100 + 100 * _blks.Count))
                drag.fgndItems(0).bParam(0).value = n
            Next
            f = openw("block.sync")
        End Sub)
        App.xdotool(clickat(f, "eventT", 5, 5), clickat(f, "recb", 5, 5), "key 1", "key 2", clickat(f, "OK_Button", 5, 5))
        App.run(Sub() was = chain())
        ' The sync value, then f and g each with a start and a length, g with the last task's
        ' length of 1000.
        Assert.Matches("^block.sync:[\d.]+;block.timed_task:\d+,f,\d+;block.timed_task:\d+,g,1000$", was)
        saveCloseOpen(fn)
        ' The block placed earlier was in the tab just closed, so Dispose must not remove it.
        b = Nothing
        App.run(Sub()
                    Assert.Equal(was, chain())
                    ' a block joined after the timed tasks
                    drag.createfromlib(mlib.find("terminal.str"), New Point(100, 100))
                    Dim k = drag.fgndItems(0)
                    drag.fgndItems.Clear()
                    ' The string block is joined at the chain's tail, after the timed tasks.
                    action.insertb(k, _blks.Find(Function(x) x.l.clas = "block.sync").tail, 0)
                    For i = 1 To 2 ' the dialog opened again and OK: the same chain, and no old at-block left on the sheet
                        ' Pressed twice to show OK does not add timed tasks again: the chain gains
                        ' only the new block and the sheet holds two timed tasks.
                        press(clickp(_blks.Find(Function(x) x.l.clas = "block.sync").bParam.First(Function(q) q.vp IsNot Nothing)), "OK_Button")
                    Next
                    Assert.Equal({was & ";terminal.str:" & k.bParam(0).value, "2"}, {chain(), CStr(_blks.FindAll(Function(x) x.l.clas = "block.timed_task").Count)})
                    App.form.doCmd("Close")
                End Sub)
        ' s holds each block's values: s(0)(0) the sync value, s(1)(0) and s(1)(2) f's start and
        ' length, s(2)(0) g's start.
        Dim s = was.Split(";"c).Select(Function(x) x.Split(":"c)(1).Split(","c)).ToArray
        ' Each task waits for its start counted from _sync; e.g. a start of 40 gives waitcnt(_sync
        ' + clkfreq / 1000 * 40) before the task.
        Assert.Contains(String.Format("  _sync := cnt 'sync {0}{1}  waitcnt(_sync + clkfreq / 1000 * {2}){1}  f 'at {2} ms for {3} ms{1}  waitcnt(_sync + clkfreq / 1000 * {4}){1}  g 'at {4} ms for 1000 ms",
                                      s(0)(0), vbCrLf, s(1)(0), s(1)(2), s(2)(0)), IO.File.ReadAllText(fn))
    End Sub
End Class
