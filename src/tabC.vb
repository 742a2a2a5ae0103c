' Keeps each open editor tab's own copy of the editor's global state: blocks, selection, sheet
' offset, undo history, defined arrays and vars, imports, hardware and program info. write() moves
' that state out of globals into the tab and read() puts it back, and switchto always writes the
' current tab before reading the next one, so only the current tab's data is live in globals.
' Shared methods draw the tab strip, turn clicks into scrolling, switching, closing or a context
' menu, and run that menu's commands. Closing goes through a dialog callback, and closeall calls
' itself again from doclose to close tabs one after another. Saved last-write times are compared
' to the files on disk, and the user is asked whether to reload.
Imports System.Text.RegularExpressions
Imports vpwidget
Imports vplib

Public Class tabC
    ''' <summary>
    ''' Shared counter: each constructor takes the current value as its id and then increments it,
    ''' so ids are unique while the program runs.
    ''' </summary>
    Shared tabid As Integer
    Public viewcodef As vcc
    Public web As webc
    ''' <summary>
    ''' dx is the tab's drawn width in pixels, set by setname. _x and _y hold the sheet offset saved
    ''' by write.
    ''' </summary>
    Public name As String, file As String, dir As String, dx As Integer, _x As Integer, _y As Integer, id As Integer
    Public myd As compilerC
    Public __blks As List(Of blockC), vars() As String
    Public _selected As List(Of blockC)
    ''' <summary>
    ''' _undopos starts at -1 in init, matching an empty _undoH.
    ''' </summary>
    Public _undoH As List(Of action), _undopos As Integer
    Public _curhw As hardwarec
    Public Shared showcur As Boolean
    Public _definedArrays As Dictionary(Of String, arrayC)
    Public _definedVars As Dictionary(Of String, varc)
    Public _importL As importedC
    ''' <summary>
    ''' autochanged starts True so that the first autosave of a tab writes a file.
    ''' </summary>
    Public ischanged As Boolean, named As Boolean, autochanged As Boolean = True
    Public wdate As Date
    Public _pifo As programInfo

    ''' <summary>
    ''' The code view is checked only when it belongs to this tab. If its file has been deleted, the
    ''' view is dropped and the tab's own file is checked. If its timestamp changed, the method
    ''' returns after prompting, and check2 runs later only if docheck1 gets No.
    ''' </summary>
    Public Sub checkchanged()
        importedFileC.checkchanged()
        Dim vv As vcc = globals.curTab.viewcodef
        If vv IsNot Nothing AndAlso vv.tab Is Me Then
            If Not System.IO.File.Exists(vv.file) Then
                globals.curTab.viewcodef = Nothing
                check2()
                Return
            End If
            Dim hh As Date = System.IO.File.GetLastWriteTime(vv.file)
            ' The new time is stored before the prompt, so one change on disk asks only once even
            ' if the user declines.
            If hh <> vv.d Then
                vv.d = hh
                MessageBox2.Show("Do you want to reload it?", "File changed", MessageBoxButtons.YesNo, AddressOf docheck1)
                Return
            End If
        End If
        check2()
    End Sub
    Private Sub docheck1(v As DialogResult)
        Dim vv As vcc = globals.curTab.viewcodef
        If v = DialogResult.Yes Then
            ' Yes reloads the viewed file and marks the tab changed, and check2 is skipped.
            files.load12b(False, True, vv.file, IO.Path.GetDirectoryName(vv.file), True, False, True)
            ischanged = True
            Return
        End If
        check2()
    End Sub

    Private Sub check2()
        ' Unnamed tabs point at a temp file and have wdate set to Now, so they are never checked.
        If Not named Then Return
        Dim hh As Date = System.IO.File.GetLastWriteTime([file])
        If wdate = hh Then Return
        wdate = hh
        MessageBox2.Show("Do you want to reload it?", "File changed", MessageBoxButtons.YesNo, AddressOf dorev)
    End Sub
    Private Sub dorev(v As DialogResult)
        If v = DialogResult.Yes Then
            globals.mm.dorevert()
        End If
    End Sub
    ''' <summary>
    ''' Must run before the first read(): it creates the empty containers that read() hands to
    ''' globals and captures the current global hardware.
    ''' </summary>
    Public Sub init()
        __blks = New List(Of blockC)
        _selected = New List(Of blockC)
        _x = 0
        _y = 0
        _undoH = New List(Of action)
        _undopos = -1
        _definedArrays = New Dictionary(Of String, arrayC)
        _definedVars = New Dictionary(Of String, varc)
        _importL = New importedC
        _pifo = New programInfo
        _curhw = globals.curhw
        globals.mlib.devl(globals.curhw.name)
    End Sub
    ''' <summary>
    ''' Vertical offset added to every y in the per-tab draw. With -9, the tab rectangle drawn at
    ''' 9+ty starts at row 0.
    ''' </summary>
    Shared ty As Integer = -9
    ''' <summary>
    ''' The hardware is switched and the device list refreshed before the blocks are restored. The
    ''' lists and dictionaries are handed over by reference, so edits made through globals land in
    ''' this tab's own objects until write() takes them back.
    ''' </summary>
    Public Sub read()
        globals.curhw = _curhw
        globals.curhw.switchhw()
        globals.mlib.devl(globals.curhw.name)
        globals._blks = __blks
        For Each b As GUIBase.gui In New blksgui()
            b.activate()
        Next
        globals.selected = _selected
        globals.sheet.X = _x
        globals.sheet.Y = _y
        action.switchto(_undoH, _undopos)
        globals.definedArrays = _definedArrays
        globals.definedVars = _definedVars
        globals.importL = _importL
        globals.importL.update(False, dir)
        globals.importL.updcolor()
        globals.mlib.updatePos()
        globals.pifo = _pifo
    End Sub

    ''' <summary>
    ''' Autosaves first, then takes the live objects back from globals and deactivates the block
    ''' GUIs, mirroring read().
    ''' </summary>
    Public Sub write()
        globals.curTab.autosave(globals.switchcg)
        __blks = globals._blks
        For Each b As GUIBase.gui In New blksgui()
            b.deactivate()
        Next
        _selected = globals.selected
        _x = globals.sheet.X
        _y = globals.sheet.Y
        action.switchfrom(_undoH, _undopos)
        _definedArrays = globals.definedArrays
        _definedVars = globals.definedVars
        _importL = globals.importL
        _pifo = globals.pifo
    End Sub
    ''' <summary>
    ''' The literal "New" marks an unnamed tab. Its file becomes globid plus id plus ".12b" in the
    ''' temp folder, so tab id 3 gets globid &amp; "3.12b", and its name stays "New". For a named
    ''' file, a path ending in robot.12b gives the tab name robot.
    ''' </summary>
    Public Sub setFile(s As String, d As String)
        named = s <> "New"
        If Not named Then
            [file] = globals.pcmb(New String() {IO.Path.GetTempPath(), globals.globid + CStr(id) + ".12b"})
            extd.dbg("create new file:" + [file])
            wdate = Date.Now
        Else
            [file] = s
            extd.dbg("create new file:" + [file])
            wdate = IO.File.GetLastWriteTime([file])
            s = IO.Path.GetFileNameWithoutExtension(s)
        End If
        dir = d
        setname(s)
        ischanged = False
    End Sub
    Public Sub setname(s As String)
        name = s
        ' Width is the measured text width of the name plus an asterisk, plus 11, with a minimum
        ' of 30, so the change marker and the 12-pixel close box at the right still fit.
        dx = Math.Max(30, extd.MeasureString(name + "*", vplib.headerf).Width + 11)
    End Sub

    ''' <summary>
    ''' Lays out tabs from index startt, starting at libx+8, and stops after the first tab that
    ''' crosses the right edge of the drawing area. When showcur is set and the current tab was not
    ''' drawn, startt moves one step toward it and the layout repeats from Main until it is visible.
    ''' </summary>
    Public Shared Sub draw(g As Graphics)
        Dim ms As Integer, i As Integer, s As Boolean, tab As tabC
        If globals.tabL.Count = 0 Then Return
        ' Keeps startt a valid index after tabs have been closed.
        If globals.startt > globals.tabL.Count - 1 Then globals.startt = globals.tabL.Count - 1
Main:
        ms = globals.libx + 8
        s = False
        For i = globals.startt To globals.tabL.Count - 1
            tab = globals.tabL(i)
            If tab Is globals.curTab Then s = True
            tab.draw(g, ms, tab Is globals.curTab)
            ' i is incremented before Exit For so that endt (i - 1) is the overflowing tab that
            ' was drawn. When the loop ends normally, i already equals Count.
            If ms > globals.drw.drawr.Right Then i += 1 : Exit For
        Next
        Dim ind As Integer = globals.tabL.IndexOf(globals.curTab)
        If Not showcur Or s Or ind = -1 Then
        Else
            ' For example, with startt 4 and the current tab at 1, startt becomes 3, then 2, then
            ' 1 over three passes.
            globals.startt += If(ind < globals.startt, -1, 1)
            GoTo Main
        End If
        showcur = False
        globals.endt = i - 1
        ' When nothing overflows and nothing is hidden on the left, the scroll arrows are hidden.
        If ms < globals.drw.drawr.Right And globals.startt = 0 Then globals.showts = False : Return
        globals.showts = True
        ms = globals.drw.drawr.Right - 26
        g.FillRectangle(Brushes.LightBlue, ms, 0, 27, 16)
        g.DrawString("< >", bfont, Brushes.Black, ms, 0)
    End Sub

    Public Shared Sub click(loc As Point, eb As MouseButtons, dstart As Boolean)
        Dim dx As Integer, i As Integer, tab As tabC
        ' dx is measured from 25 pixels left of the right edge, so a positive value falls in the
        ' arrow box. Above 12 is the right half, which scrolls right.
        dx = loc.X - globals.drw.drawr.Right + 25
        If dstart And dx > 0 And globals.showts Then
            If dx > 12 Then
                If globals.startt < globals.tabL.Count - 1 Then globals.startt += 1
            Else    'left arrow
                If globals.startt > 0 Then globals.startt -= 1
            End If
            globals.sheet.dorefresh("tab scroll change", False)
            Return
        End If
        ' Subtracts each visible tab's width until dx lands inside one, so afterwards dx is the
        ' offset within that tab.
        dx = loc.X - globals.libx - 8
        For i = globals.startt To globals.endt
            tab = globals.tabL(i)
            If dx > tab.dx Then dx -= tab.dx : Continue For
            ' A right click swaps tabs with write/read directly and opens the menu. "-" entries
            ' appear as separators, and every item sends its text to doCmd.
            If eb = MouseButtons.Right And globals.drag.fgndItems.Count = 0 Then
                If globals.curTab IsNot tab Then
                    globals.curTab.write()
                    globals.curTab = tab
                    globals.curTab.read()
                End If
                globals.sheet.dorefresh("tab change", False)
                globals.ctxMenu.MenuItems.Clear()
                Dim ops As String = "New,-,Close me,-,Save me,Save me As,Save All,-,Revert,Copy Code Image,Open as Text,Expand All,Collapse All", ss() As String = ops.Split(","c), mi As MenuItem, s As String
                For Each s In ss
                    mi = New MenuItem
                    mi.Text = s
                    AddHandler mi.Click, AddressOf doCmd
                    globals.ctxMenu.MenuItems.Add(mi)
                Next s
                globals.ctxMenu.Show(globals.sheet, loc)
            ElseIf eb = MouseButtons.Left Then
                If tab Is globals.curTab And globals.drag.fgndItems.Count = 0 And dstart Then
                    ' Only a press on the current tab within its last 12 pixels, where draw puts
                    ' the close box, closes it. A left click on any other tab switches to it.
                    If dx > tab.dx - 12 Then closet()
                Else
                    switchto(tab)
                End If
            End If
            globals.sheet.doUrefresh("tab click")
            Return
        Next
    End Sub
    Public Shared Sub closet()
        globals.curTab.close()
    End Sub
    Public Shared Sub doCmd(sender As Object, e As EventArgs)
        ' While recording, the command is logged as "t," plus its text before it runs.
        If recCmds.rec Then recCmds.cmds.Add("t," & TryCast(sender, MenuItem).Text)
        doCmd(TryCast(sender, MenuItem).Text)
    End Sub
    Public Shared Sub doCmd(mode As String)
        Dim toptopblocks As List(Of blockC), myt As tabC, t As tabC
        globals.sheet.clearbug()
        Select Case mode
            Case "Collapse All"
                ' Only top-level blocks whose state differs are toggled.
                toptopblocks = globals.gettop()
                For Each b In toptopblocks
                    If Not b.collapsed Then action.expand(b, False, False)
                Next
                globals.sheet.dorefresh("collapse", False)
            Case "Expand All"
                toptopblocks = globals.gettop()
                For Each b In toptopblocks
                    If b.collapsed Then action.expand(b, True, False)
                Next
                globals.sheet.dorefresh("collapse", False)
            Case "Open as Text"
                ' An unnamed tab only has a temp file, so it is refused.
                If Not globals.curTab.named Then
                    extd.msg("Please save file before opening as text", "Error")
                Else
                    Try
                        ' Tries an external text editor first and falls back to Notepad if
                        ' starting it throws. The quotes keep paths with spaces as one argument.
                        Process.Start("notepad++", """" + globals.curTab.file + """")
                    Catch
                        Process.Start("notepad", """" + globals.curTab.file + """")
                    End Try
                End If
            Case "Copy Code Image"
                Try
                    extd.doevent()
                    Dim im As Bitmap = files.getCodeImg(0, Nothing)
                    extd.pasteimg(im)
                Catch ex As Exception
                    extd.errmsg(ex, "Problem copying graph to clipboard", "")
                End Try
            Case "Revert"
                globals.mm.dorevert()
            Case "New"
                createNewTab()
            Case "Close me"
                closet()
            Case "Save me"
                globals.mm.dosave()
            Case "Save me As"
                globals.mm.doSaveAs()
            Case "Save All"
                ' Each tab is made current so that dosave sees its state in globals, and the
                ' original tab is restored afterwards.
                myt = globals.curTab
                For Each t In globals.tabL
                    switchto(t)
                    globals.mm.dosave()
                Next
                switchto(myt)
        End Select
        globals.sheet.doUrefresh("tab click")
    End Sub
    ''' <summary>
    ''' True while a closeall chain runs. doclose calls closeall again after each close, and Cancel
    ''' clears the flag, which stops the chain.
    ''' </summary>
    Public Shared closeal As Boolean
    Private Shared excc As tabC
    ''' <summary>
    ''' Always works on tabL(0): makes it current and closes it. The chain stops when that tab is
    ''' exc. With no tabs left and no exc, the main window closes.
    ''' </summary>
    Public Shared Sub closeall(Optional exc As tabC = Nothing)
        excc = exc
        closeal = True
        Tracer("closeF" & globals.tabL.Count, 0)
        If globals.tabL.Count Then
            Dim t As tabC = globals.tabL(0)
            If t IsNot globals.curTab Then switchto(t) : globals.sheet.doUrefresh("tab click")
            If globals.curTab IsNot exc Then globals.curTab.close() Else closeal = False
        Else
            If exc Is Nothing Then globals.mm.Close()
        End If

    End Sub
    ''' <summary>
    ''' A tab with no changes closes at once, as if the user answered No.
    ''' </summary>
    Public Sub close()
        If Not ischanged Then doclose(DialogResult.No) : Return
        MessageBox2.Show("Save changes to """ + If(named, file, "Untitled") + """?", "Save first?", MessageBoxButtons.YesNoCancel, AddressOf doclose)
    End Sub
    ''' <summary>
    ''' Acts on globals.curTab. After a possible save, write() is called before removal, then the
    ''' neighbour to the left is selected: closing index 3 selects index 2, and closing index 0
    ''' selects the tab that moves to index 0.
    ''' </summary>
    Public Sub doclose(v As DialogResult)
        Dim t As tabC = globals.curTab, i As Integer
        If v = DialogResult.Cancel Then closeal = False : Return
        If v = DialogResult.Yes Then globals.mm.dosave()
        write()
        i = Math.Max(globals.tabL.IndexOf(t) - 1, 0)
        globals.tabL.Remove(t)
        Tracer("closeG" & globals.tabL.Count, 0)
        If globals.tabL.Count = 0 Then
            ' Closing a single last tab replaces it with a new one. During closeall the list is
            ' left empty so the chain can end.
            If Not closeal Then createNewTab()
        Else
            switchto(globals.tabL(i))
        End If
        Tracer("closeG", 0)
        If closeal Then closeall(excc)
        globals.sheet.doUrefresh("close")
    End Sub
    ''' <summary>
    ''' init before switchto, so read() finds valid containers. setFile runs last and gives the tab
    ''' its temp file and the name "New".
    ''' </summary>
    Public Shared Sub createNewTab()
        Dim t As New tabC
        t.init()
        globals.tabL.Add(t)
        switchto(t)
        globals.donew(True)
        globals.curTab.setFile("New", extd.dir)
    End Sub
    Public Shared Sub switchrandom()
        Dim r As New Random()
        ' r.Next Mod Count yields an index from 0 to Count-1, so at least one tab is needed.
        switchto(globals.tabL(r.Next Mod globals.tabL.Count))
    End Sub
    ''' <summary>
    ''' Clears debug, property and widget data and stops the emulator before swapping. If t is
    ''' Nothing, the current tab is only written and stays current.
    ''' </summary>
    Public Shared Sub switchto(t As tabC)
        Dim removedk As List(Of String), m As compilerC, x As tabC, rk As String
        globals.sheet.clearbug()
        extd.disconnectProp()
        vpwidget.globals.d.dat.clear()
        emulatorglob.emu.stopc(True)
        vpwidget.globals.trace("switch")
        If globals.curTab IsNot Nothing Then globals.curTab.write()
        If t Is Nothing Then Return
        globals.curTab = t
        globals.curTab.read()
        If t.myd IsNot Nothing Then
            ' Mark-and-sweep: devices held by no tab are disposed. Keys are collected first
            ' because removing entries while enumerating the dictionary throws.
            If extd.devices.Count > 1 Then
                For Each m In extd.devices.Values
                    m.mark = False
                Next
                For Each x In globals.tabL
                    If x.myd IsNot Nothing Then x.myd.mark = True
                Next
                removedk = New List(Of String)
                For Each pp In extd.devices
                    If pp.Value.mark Then Continue For
                    pp.Value.dispose2()
                    removedk.Add(pp.Key)
                Next
                For Each rk In removedk
                    extd.devices.Remove(rk)
                Next
            End If

            vpwidget.globals.d = t.myd
            PortManager.updateport()
            runM.upd()
        End If
        ' changescroll flags the scrollbar updates as programmatic. The Try absorbs an
        ' ArgumentOutOfRangeException when the negated sheet offset is outside a bar's range.
        globals.mm.changescroll = True
        Try
            globals.mm.scrollH.Value = -globals.sheet.X
            globals.mm.scrollV.Value = -globals.sheet.Y
        Catch
        End Try
        globals.mm.changescroll = False
        globals.sheet.resizescrollbars()
        globals.drag.hoverB = Nothing
        ' Makes the next draw scroll the strip until the current tab is visible.
        showcur = True

        globals.UIcodeGen.dir = globals.curTab.dir
        globals.UIcodeGen.quickMakeCG()
        globals.curTab.checkchanged()
    End Sub
    ''' <summary>
    ''' Saves only when something changed since the last autosave, writing through the given code
    ''' generator to "12bauto_" plus the safe file name in the temp folder. Errors are ignored.
    ''' Returns the path, or Nothing when no save was needed.
    ''' </summary>
    Public Function autosave(cg As codeGenC) As String
        If Not autochanged Then Return Nothing
        Dim name As String, fn As String
        autochanged = False
        name = GetSafeFileName([file])
        fn = globals.pcmb(New String() {IO.Path.GetTempPath(), "12bauto_" + name})
        Try
            With cg
                .dir = dir
                .fc.fn = fn
                .dosave()
            End With
        Catch ex As Exception

        End Try
        Return fn
    End Function
    ''' <summary>
    ''' Always re-arms autosave. The first change also flags every tab whose file equals the current
    ''' tab's file, since tabs can share a file.
    ''' </summary>
    Public Sub changed()
        If Not autochanged Then autochanged = True
        If ischanged Then Return
        For Each o In globals.tabL
            If o.file = globals.curTab.file Then o.ischanged = True
        Next
        ischanged = True
    End Sub
    ''' <summary>
    ''' Clears the flag on every tab whose file equals the current tab's file.
    ''' </summary>
    Public Sub saved()
        For Each o In globals.tabL
            If o.file = globals.curTab.file Then o.ischanged = False
        Next
    End Sub
    ''' <summary>
    ''' The selected tab gets a blue frame, a light fill and a dark-red close box at x+dx-12,
    ''' matching click's 12-pixel test. x is ByRef and advanced by dx so the next tab follows.
    ''' </summary>
    Public Sub draw(g As Graphics, ByRef x As Integer, sel As Boolean)
        If sel Then
            g.DrawRectangle(Pens.Blue, x, 9 + ty, dx - 2, 16)
            g.FillRectangle(New SolidBrush(Color.FromArgb(255, 235, 235, 255)), x + 1, 10 + ty, dx - 3, 16)
            g.DrawString(name + If(ischanged, "*", ""), bfont, Brushes.Black, x + 3, 9 + ty)
            g.FillRectangle(Brushes.DarkRed, x + dx - 12, 10 + ty, 10, 10)
            g.DrawString("x", bcfont, Brushes.White, x + dx - 12, 7 + ty)
        Else
            g.FillRectangle(Brushes.LightGray, x, 9 + ty, dx - 2, 16)
            g.DrawString(name + If(ischanged, "*", ""), bfont, Brushes.Gray, x + 7, 9 + ty)
        End If
        x += dx
    End Sub

    Public Sub New()
        id = tabid
        tabid += 1
    End Sub

    Public Class webc
        Public title As String, url As String, uid As String, id As String, classid As String, ss As String, runs As Integer, bugcomp As Integer, bugload As Integer, joins As Integer, texts As Integer
        Public start As DateTime = Date.Now
        ''' <summary>
        ''' Drops the first character and pads to a multiple of 4 with "=": 10 remaining characters
        ''' get 2. The regex is greedy, so any extra "|" ends up in the earlier groups and the last
        ''' field may be empty.
        ''' </summary>
        Sub New(s As String)
            Dim l As Integer, r() As Byte, m As Match
            s = s.Substring(1)
            l = s.Length Mod 4
            If l > 0 Then s += New String("="c, 4 - l)
            r = Convert.FromBase64String(s)
            ss = System.Text.Encoding.ASCII.GetString(r)
            m = Regex.Match(ss, "(.+)\|(.+)\|(.+)\|(.*)")
            classid = m.Groups(1).Value
            id = m.Groups(2).Value
            uid = m.Groups(3).Value
            title = m.Groups(4).Value
            ' classid "0" selects the address form without class and user parts.
            If classid = "0" Then
                url = String.Format("http://programs.example/ols/12b/_{0}.12b", id)
            Else
                url = String.Format("http://programs.example/ols/12b/{0}_{1}_{2}.12b", classid, id, uid)
            End If

            ' ss first holds the decoded text and is then replaced by the Base64 of this formatted
            ' string.
            makess(String.Format("1234u{0}c{1}a{2}+{3}", classid, id, uid, "Upload"))
        End Sub
        Private Sub makess(s As String)
            Dim r() As Byte = System.Text.Encoding.UTF8.GetBytes(s)
            ss = System.Convert.ToBase64String(r)
        End Sub
        Sub New(s As String, b As Boolean)
            ' Keeps s as ss with no decoding or parsing, so the other fields stay unset.
            ss = s
        End Sub

        Sub New()
            ' Default values with classid "0", which build ss the same way as the parsing
            ' constructor.
            classid = "0"
            id = "0"
            uid = "1"
            makess(String.Format("1234u{0}c{1}a{2}+{3}", classid, id, uid, "Upload"))
        End Sub
    End Class
End Class
