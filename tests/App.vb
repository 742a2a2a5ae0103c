' Starts the program once, as its start code does (Program.Main with no file on the command line),
' on a UI thread of its own, and runs test code on that thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
Public Module App
    Private ui As Threading.Thread
    Private opened As New Threading.ManualResetEvent(False)
    Public form As main

    Public Sub start()
        If ui IsNot Nothing Then Return
        ui = New Threading.Thread(Sub()
                                      Application.EnableVisualStyles()
                                      globals.parseCommandLine({"blocks.exe"}, False)
                                      form = New main
                                      AddHandler form.Shown, Sub() opened.Set()
                                      Application.Run(form)
                                  End Sub)
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        If Not opened.WaitOne(120000) Then Throw New TimeoutException("the main window did not open")
    End Sub

    ''' <summary>Runs a on the program's UI thread; an exception there fails the test.</summary>
    Public Sub run(a As System.Action)
        start()
        Dim ex As Exception = Nothing
        form.Invoke(Sub()
                        Try
                            a()
                        Catch e As Exception
                            ex = e
                        End Try
                    End Sub)
        If ex IsNot Nothing Then Throw New Exception(ex.ToString(), ex)
    End Sub

    ''' <summary>Lets the window handle what is queued for ms milliseconds.</summary>
    Public Sub pump(Optional ms As Integer = 200)
        Dim t = Now.AddMilliseconds(ms)
        Do
            form.Invoke(Sub() Application.DoEvents())
            Threading.Thread.Sleep(20)
        Loop While Now < t
    End Sub

    ' Lets the window handle its events until cond holds, for ms milliseconds at most; returns whether it held.
    Public Function pumpUntil(cond As Func(Of Boolean), Optional ms As Integer = 5000) As Boolean
        Dim t = Now.AddMilliseconds(ms)
        Dim ok As Boolean
        Do
            form.Invoke(Sub()
                            Application.DoEvents()
                            ok = cond()
                        End Sub)
            Threading.Thread.Sleep(20)
        Loop Until ok OrElse Now > t
        Return ok
    End Function

    ' a user's mouse event of the kind down, move or up at point p of control c (the sheet unless named), sent with
    ' xdotool; the window handles its events until c had it
    Public Sub mouse(kind As String, p As Point, Optional bt As MouseButtons = MouseButtons.Left, Optional c As Control = Nothing)
        Dim s As Point, b = If(bt = MouseButtons.Right, 3, If(bt = MouseButtons.Middle, 2, 1))
        run(Sub()
                If c Is Nothing Then c = sheet
                s = c.PointToScreen(p)
            End Sub)
        If kind = "move" AndAlso Control.MousePosition = s Then Return
        send(c, "Mouse" & StrConv(kind, VbStrConv.ProperCase) & p.ToString, String.Format("mousemove {0} {1}", s.X, s.Y) & If(kind = "move", "", String.Format(" mouse{0} {1}", kind, b)))
    End Sub
    Private want As Control, wantev As String, got As Boolean, hooked As New HashSet(Of Control)
    Private Sub seen(c As Control, ev As String)
        If c Is want AndAlso ev = wantev Then got = True
    End Sub
    ' sends the xdotool command cmd; the window handles its events until control c had the event ev (MouseDown,
    ' MouseMove, MouseUp, each with its point, or KeyDown or Click), after the program's own handlers
    Private Sub send(c As Control, ev As String, cmd As String)
        run(Sub()
                If hooked.Add(c) Then
                    AddHandler c.MouseDown, Sub(o, e) seen(c, "MouseDown" & e.Location.ToString)
                    AddHandler c.MouseMove, Sub(o, e) seen(c, "MouseMove" & e.Location.ToString)
                    AddHandler c.MouseUp, Sub(o, e) seen(c, "MouseUp" & e.Location.ToString)
                    AddHandler c.KeyDown, Sub() seen(c, "KeyDown")
                    AddHandler c.Click, Sub() seen(c, "Click")
                End If
                want = c : wantev = ev : got = False
            End Sub)
        Process.Start("xdotool", cmd).WaitForExit()
        If Not pumpUntil(Function() got) Then Throw New TimeoutException(ev & " did not reach " & c.Name & ": xdotool " & cmd)
    End Sub

    ' a press at a, moves in steps to b (the sheet paints between them), a release at b
    Public Sub dragto(a As Point, b As Point)
        mouse("down", a)
        For i As Integer = 1 To 6
            mouse("move", New Point(a.X + (b.X - a.X) * i \ 6, a.Y + (b.Y - a.Y) * i \ 6))
        Next
        mouse("up", b)
    End Sub

    ' the palette block of class c on palette tab tab, grabbed 2 px in from its top left corner
    Public Function libpt(tab As String, c As String) As Point
        mlib.setmode(tab)
        For Each b As blocks.blockC In mlib.curblocks
            If b.l.clas = c Then Return New Point(b.bx + 2, b.by + sheet.libScrollY + 2)
        Next
        Throw New Exception("not in the palette: " & c)
    End Function

    ' closes the Welcome screen and empties the sheet
    Public Sub ready()
        While form.winStack.Count > 0
            form.winStack(form.winStack.Count - 1).cc.close()
        End While
        form.doCmd("Select All")
        If _blks.Count > 0 Then form.doCmd("Delete")
        selected.Clear()
        sheet.Refresh()
    End Sub

    ' the item of the main menu reached through these texts
    Public Function menu(ParamArray path As String()) As ToolStripMenuItem
        Dim items As ToolStripItemCollection = form.MainMenuStrip.Items
        Dim it As ToolStripMenuItem = Nothing
        For Each t In path
            it = items.OfType(Of ToolStripMenuItem).First(Function(x) x.Text.Replace("&", "") = t)
            items = it.DropDownItems
        Next
        Return it
    End Function

    ' a user's input under Xvfb: each xdotool command in turn, the window handling its events after each
    Public Sub xdotool(ParamArray cmds As String())
        For Each c In cmds
            Process.Start("xdotool", c).WaitForExit()
            pump(300)
        Next
    End Sub
    ' the xdotool command of a click at point p of control c
    Public Function clickat(c As Control, p As Point) As String
        Dim s As Point
        run(Sub() s = c.PointToScreen(p))
        Return String.Format("mousemove {0} {1} click 1", s.X, s.Y)
    End Function
    ' ... at the middle of a toolbar or menu item (of a menu that is open)
    Public Function clickat(it As ToolStripItem) As String
        Dim r As Rectangle
        run(Sub() r = it.Bounds)
        Return clickat(it.Owner, New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2))
    End Function

    ' a user's clicks through the main menu, each item as its menu opens, to the item reached through these texts
    Public Sub clickmenu(ParamArray path As String())
        For i = 1 To path.Length
            xdotool(clickat(menu(path.Take(i).ToArray)))
        Next
    End Sub

    ' a user's click (xdotool command c; not inside run, the window's own loop shows the dialog) that opens a file
    ' dialog, then the path f typed into it and Enter; the keyboard goes back to the main window
    Public Sub filedialog(c As String, f As String)
        Process.Start("xdotool", c).WaitForExit()
        Process.Start("xdotool", "search --sync --onlyvisible --name ""^(Open|Save As)$"" windowfocus %1").WaitForExit()
        xdotool("type " & f, "key Return", "windowfocus " & form.Handle.ToString)
    End Sub

    ' the toolbar's button with text t (Nothing when it has none)
    Public Function toolbar(t As String) As ToolStripItem
        Return CType(form.Controls.Find("mainToolStrip", True)(0), ToolStrip).Items.Cast(Of ToolStripItem).FirstOrDefault(Function(i) i.Text = t)
    End Function
    ' a user's click on the toolbar's Run
    Public Sub clickrun()
        xdotool(clickat(toolbar("Run")))
    End Sub
    ' File > Save As with the path f, File > Close, File > Open of f: a user's clicks and typing (not inside run)
    Public Sub saveCloseOpen(f As String)
        clickmenu("File")
        filedialog(clickat(menu("File", "Save As")), f)
        clickmenu("File", "Close")
        clickmenu("File")
        filedialog(clickat(menu("File", "Open")), f)
    End Sub

    ' a user's drag with the left button from screen point a to b (xdotool)
    Public Sub xdrag(a As Point, b As Point)
        xdotool(String.Format("mousemove {0} {1} mousedown 1", a.X, a.Y), String.Format("mousemove {0} {1}", (a.X + b.X) \ 2, (a.Y + b.Y) \ 2), String.Format("mousemove {0} {1}", b.X - 5, b.Y), String.Format("mousemove {0} {1} mouseup 1", b.X, b.Y))
    End Sub

    ' a control of a dialog f by its name (the designer's Friend members)
    Public Function ctl(f As Object, name As String) As Object
        Const NP = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
        Dim pi = f.GetType.GetProperty(name, NP)
        Return If(pi IsNot Nothing, pi.GetValue(f), f.GetType.GetField(name, NP).GetValue(f))
    End Function
    ' a user's click at the middle of the button name of dialog f
    Public Sub press(f As Object, name As String)
        Dim c As Button = ctl(f, name), s As Point
        run(Sub() s = c.PointToScreen(New Point(c.Width \ 2, c.Height \ 2)))
        send(c, "Click", String.Format("mousemove {0} {1} click 1", s.X, s.Y))
    End Sub
    ' a user's input that reaches control c as its event ev: a mouse event (MouseDown, MouseMove, MouseUp) at e's
    ' point with e's button, or KeyDown of e's key, sent with xdotool
    Public Sub raise(c As Control, ev As String, e As EventArgs)
        If TypeOf e Is MouseEventArgs Then
            Dim m As MouseEventArgs = e
            mouse(ev.Substring(5).ToLower, m.Location, m.Button, c)
        Else
            Dim k = CType(e, KeyEventArgs).KeyCode
            send(c, ev, "key " & If(k >= Keys.D0 AndAlso k <= Keys.D9, CStr(k - Keys.D0), k.ToString))
        End If
    End Sub
End Module
