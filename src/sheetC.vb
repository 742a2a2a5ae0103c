' Hosts the block sheet: the control routes its mouse events to drag (and, while recCmds.rec is
' set, records them for replay), and paints everything through drw.paint. Right-clicks build a
' context menu whose items carry a command string in their Tag, which doCmd runs against the
' shared selected list and _blks. Copy, Cut and Paste move blocks through the clipboard as XML
' under the "12blocks" format, with text beside it. Scrolling copies mm's scrollbar values into X,
' Y and libScrollY, which block coordinates are offset by. A one-shot hover timer shows help for
' the block under the pointer.
Imports System.Xml
Imports vpwidget
Imports vplib

Partial Public Class sheetC
    Public hoverp As Point
    ''' <summary>
    ''' Vertical offset of the library strip, always the negated libScroll value (set in
    ''' resizescrollbars and doscroll).
    ''' </summary>
    Public libScrollY As Integer
    ''' <summary>
    ''' Horizontal sheet offset, the negated scrollH value; a block's screen x is bx + X, and Paste
    ''' subtracts it to turn a screen point into sheet coordinates.
    ''' </summary>
    Public X As Integer
    Public Y As Integer
    ''' <summary>
    ''' Delay in milliseconds that getHoverCursor gives hoverTimer before hover help appears.
    ''' </summary>
    Const hovtime As Integer = 500
    ''' <summary>
    ''' Keeps TbChanged from running again while it rewrites the box's own text and size.
    ''' </summary>
    Private tbu As Boolean

    ''' <summary>
    ''' Message panel for run messages; whether it is among sheet.Controls is what clearbug checks
    ''' to tell if it is showing.
    ''' </summary>
    Private mbm As New bugmsg
    ''' <summary>
    ''' An unnamed tab with no blocks is marked unchanged, so an emptied new sheet does not count as
    ''' modified.
    ''' </summary>
    Sub checkempty()
        If _blks.Count = 0 And Not curTab.named Then
            curTab.ischanged = False
            sheet.doUrefresh("open")
        End If
    End Sub
    Sub New()
        InitializeComponent()
        gr = sheet
        ' With OnPaintBackground overridden to do nothing, all painting happens in Painte through
        ' drw.paint, double-buffered, which avoids flicker.
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        DoubleBuffered = True
        hoverTimer = New System.Windows.Forms.Timer
        AddHandler hoverTimer.Tick, AddressOf hoverT_Tick
        tb = New TextBox
        ' The base control's events go to the handlers ending in "e" below; each one first returns
        ' if the sheet is hidden.
        AddHandler MyBase.MouseMove, AddressOf MouseMovee
        AddHandler MyBase.MouseUp, AddressOf MouseUpe
        AddHandler MyBase.MouseDown, AddressOf MouseDowne
        AddHandler MyBase.MouseEnter, AddressOf MouseEntere
        AddHandler MyBase.MouseLeave, AddressOf Mouseleavee
        AddHandler MyBase.Paint, AddressOf Painte
        AddHandler MyBase.Resize, AddressOf doResiz
    End Sub
    Public Sub devlclick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        mm.doCmd("Hardware Manager")

    End Sub
    Public Sub CBChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    ''' <summary>
    ''' Set while doCmd runs, so a command started from inside another is dropped.
    ''' </summary>
    Private incmd As Boolean
    ''' <summary>
    ''' Terminal editor of the last right-clicked terminal block, set in showrtmenu and used by the
    ''' terminal commands in doCmd.
    ''' </summary>
    Private mterm As vplib.texted
    ''' <summary>
    ''' First selected block as it was just before selclear last emptied the selection.
    ''' </summary>
    Public lastsel As blockC

    ''' <summary>
    ''' Returns the first shown block whose funInfo has the given function name; blocks that are not
    ''' shown, such as those inside a collapsed block, are skipped, and Nothing comes back when none
    ''' match.
    ''' </summary>
    Function findF(ByVal fname As String) As blockC
        For Each m As blockC In _blks
            If Not m.funInfo Is Nothing AndAlso m.shown Then
                If m.funInfo.funcname = fname Then
                    findF = m : Exit Function
                End If
            End If
        Next m
        Return Nothing
    End Function


    Private Delegate Sub centerd(ByVal b As blockC)
    ''' <summary>
    ''' Resizes the parameter edit box to fit its text while a parameter is being edited. In idem
    ''' mode each line counts 18 px of height and the width becomes the widest line + 11; e.g. lines
    ''' measuring 12 and 40 px give a 51 x 36 box. Otherwise the box is one line wide: text width +
    ''' 10.
    ''' </summary>
    Public Sub TbChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If drag.clickedParam Is Nothing Then Exit Sub
        If tb Is Nothing Then Exit Sub
        If tbu Then Exit Sub
        tbu = True
        Dim t As TextBox = tb
        Dim maxw As Integer
        Dim totalh As Integer
        If extd.idem Then
            Dim strw As Integer
            For Each s As String In vpwidget.globals.split(t.Text, vbCrLf)
                strw = Math.Max(extd.MeasureString(s, t.Font).Width, strw)
                totalh += 18
            Next
            maxw = t.Width
            t.Width = strw + 11
            t.Height = totalh
            ' When the box grew, the text is cleared and reassigned so it is laid out again in the
            ' wider box; assigning Text resets the caret, so the selection is saved and restored
            ' around it.
            If strw > maxw Then
                Dim u As String = t.Text
                Dim st As Integer = t.SelectionStart
                Dim len As Integer = t.SelectionLength
                t.Text = ""
                t.Text = u
                t.SelectionStart = st
                t.SelectionLength = len
            End If
        Else
            t.Width = extd.MeasureString(t.Text, t.Font).Width + 10
        End If
        t = Nothing
        dorefresh("tbchanged")
        tbu = False
    End Sub
    ''' <summary>
    ''' Ends parameter editing; TbChanged, textboxGotEnter and hoverT_Tick all test clickedParam for
    ''' Nothing to tell whether an edit is open.
    ''' </summary>
    Sub finishedit()
        drag.clickedParam = Nothing
        drag.clickedParamBlock = Nothing
    End Sub
    ''' <summary>
    ''' Commits or abandons the open parameter edit: closes cb, hides tb by moving it off the sheet
    ''' and marks the tab changed. A block with its own GUI control has that control removed instead
    ''' of text written. Otherwise the text goes to doparam, the edited block becomes the selection
    ''' and code is regenerated. doscroll calls this too, so scrolling commits a pending edit.
    ''' </summary>
    Public Sub textboxGotEnter(ByVal sender As Object, ByVal e As EventArgs)
        If Not cb Is Nothing Then cb.done() : cb = Nothing
        If tb.Visible Then
            tb.Visible = False
            tb.Top = -100
        End If
        curTab.changed()
        If Not drag.clickedParamBlock Is Nothing AndAlso Not drag.clickedParamBlock.cgui Is Nothing AndAlso Not drag.clickedParamBlock.cgui.ctrl Is Nothing Then
            sheet.Controls.Remove(drag.clickedParamBlock.cgui.ctrl)
            drag.clickedParamBlock.cgui.rmControl()
            finishedit()
            doUrefresh("txtbox")
            Exit Sub
        End If

        ' Nothing more to commit when no parameter was being edited.
        If drag.clickedParam Is Nothing Then Exit Sub
        With drag
            If drag.clickedParam Is Nothing Then Exit Sub
            Dim t As String = tb.Text.Replace(vbCrLf, vbCr)
            Try
                Try
                    doparam(drag.clickedParam, t, editparidx, True, False)  'use vbcr not vbcrlf for param setting
                Catch ex As Exception
                    drag.clear()
                    If handleParam(ex, "block") Then
                        tb.Visible = False
                        finishedit()
                        doUrefresh("pic mousedown, clickedparam")
                        Exit Sub
                    End If
                End Try
                ' -1 means no parameter index is being edited.
                editparidx = -1
                selclear()
                selected.Add(.clickedParam.myBlock)
            Catch ex As Exception
            End Try
        End With
        finishedit()
        UIcodeGen.quickMakeCG()

        doUrefresh("pic mousedown, clickedparam")
    End Sub
    ''' <summary>
    ''' Centers the block that owns the parameter.
    ''' </summary>
    Sub center(ByVal bp As param)
        If bp Is Nothing Then Exit Sub
        Dim b As blockC = bp.myBlock
        center(b)
    End Sub
    Sub center(ByVal b As blockC)
        If b Is Nothing Then Exit Sub
        ' Queued with BeginInvoke, so callers on other threads can use it and centerl runs after
        ' the current message finishes.
        BeginInvoke(New centerd(AddressOf centerl), b)
    End Sub
    Delegate Sub showbd(ByVal b As blockC, ByVal e As bugm)

    Sub showbui(ByVal b As blockC, ByVal e As bugm)
        showblockmsg(b, e)
    End Sub
    Sub showb(ByVal b As blockC, ByVal e As bugm)
        ' Queues showbui on the control's thread, as center does for centerl.
        BeginInvoke(New showbd(AddressOf showbui), b, e)
    End Sub
    ''' <summary>
    ''' Scrolls so the block's top-left sits a quarter of the drawing area in from the library edge
    ''' and the top, unless its screen point is already inside drw.drawr. Math.Min(0, …) keeps
    ''' offsets from going positive, so the sheet never scrolls before its origin. E.g. bx = 1000,
    ''' libx = 200, drawr width 800: nx = -600, and the block lands at screen x 400. The scrolling
    ''' only happens in idem mode.
    ''' </summary>
    Sub centerl(ByVal b As blockC)
        Dim tx As Integer = b.bx + X
        Dim ty As Integer = b.by + Y
        If drw.drawr.Contains(tx, ty) Then Exit Sub
        Dim nx As Integer = Math.Min(0, -(b.bx - libx - drw.drawr.Width \ 4))
        Dim ny As Integer = Math.Min(0, -(b.by - drw.drawr.Height \ 4))
        If extd.idem Then
            sheet.resizescrollbars()
            With mm
                .scrollH.Value = -nx
                sheet.X = nx 'smoother than directly moving blocks?
                .scrollV.Value = -ny
                sheet.Y = ny
            End With
        End If
    End Sub

    ''' <summary>
    ''' Fits the library scrollbar to the library: the range runs to the last block of
    ''' mlib.curblocks plus 30 px, one page is the control's height, and a library shorter than the
    ''' control disables the bar at 0. Any exception is swallowed, leaving the bar as it was.
    ''' </summary>
    Sub resizescrollbars()
        Try
            With mm
                Dim sep As Integer = 30
                Dim mx As Integer
                Dim l As List(Of blockC) = mlib.curblocks
                If l.Count > 0 Then
                    mx = l(l.Count - 1).by + sep
                End If
                If mx < Height Then
                    .libScroll.Value = 0
                    .libScroll.Enabled = False
                Else
                    .libScroll.Enabled = True
                End If
                .libScroll.Maximum = (mx)
                .libScroll.LargeChange = Height
                sheet.libScrollY = -.libScroll.Value
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Resolves a block reference: vali of the string is matched against each block's id, and text
    ''' after the first "." selects a parameter index through bParam; with no dot a new param
    ''' wrapping the block is returned. Nothing is returned when no id matches.
    ''' </summary>
    Function findblock(ByVal bns As String) As param
        Dim bn As Integer = vali(bns)
        For Each b As blockC In _blks
            If b.id = bn Then
                Dim bns2() As String = bns.Split("."c)
                Dim bchain As blockC = b
                ' A hidden block is made visible by walking up through containers and previous
                ' blocks and expanding each collapsed one on the way.
                If Not bchain.shown Then
                    Do
                        If Not bchain.myContainer Is Nothing Then
                            bchain = bchain.myContainer
                        ElseIf Not bchain.prevB Is Nothing Then
                            bchain = bchain.prevB
                        Else
                            Exit Do
                        End If
                        If bchain.collapsed Then expand(bchain, True, True)
                    Loop
                End If
                If bns2.Length > 1 Then
                    Return b.bParam(vali(bns2(1)))
                Else
                    Return New param(b)
                End If
            End If
        Next b
        Return Nothing
    End Function
    Private Delegate Sub sbm(ByVal b As param, m As bugm)

    ''' <summary>
    ''' Resolves the reference, then shows the message on the control's thread through the param
    ''' overload.
    ''' </summary>
    Sub showblockmsg(ByVal bns As String, m As bugm)
        BeginInvoke(New sbm(AddressOf showblockmsg), findblock(bns), m)
    End Sub
    Sub showblockmsg(ByVal b As blockC, m As bugm)
        BeginInvoke(New sbm(AddressOf showblockmsg), New param(b), m)
    End Sub
    ''' <summary>
    ''' Hides the message panel and its paused-parameter highlight; does nothing when the panel is
    ''' not showing. doCmd calls this before every command.
    ''' </summary>
    Sub clearbug()
        If Not sheet.Controls.Contains(mbm) Then Exit Sub
        sheet.Controls.Remove(mbm)
        drw.drawPausedParams.Clear()
    End Sub
    ''' <summary>
    ''' Highlights one parameter only, since drawPausedParams is cleared first, centers its block
    ''' and shows the panel 2 px from the right and 6 px from the bottom of the sheet. The right
    ''' anchor keeps it at the right edge when the sheet is resized. A Nothing param still shows the
    ''' message, just with no highlight.
    ''' </summary>
    Sub showblockmsg(ByVal b As param, m As bugm)
        drw.drawPausedParams.Clear()
        If Not b Is Nothing Then
            drw.drawPausedParams.Add(b)
            center(b)
            doUrefresh("showmsg")
        End If
        If Not sheet.Controls.Contains(mbm) Then sheet.Controls.Add(mbm)
        mbm.upd(m)
        mbm.Location = New Point(sheet.Right - mbm.Width - 2, sheet.Bottom - 6 - mbm.Height)
        mbm.Anchor = AnchorStyles.Right
    End Sub
    ''' <summary>
    ''' The value is sent only when d is connected and a channel by that name exists, but it is
    ''' always cached, written to changed and followed by code regeneration.
    ''' </summary>
    Sub send12(ByVal vname As String, ByVal v As String)
        Dim ch As extch = d.dat.lookup(vname, False)
        If d.connected AndAlso Not ch Is Nothing Then
            extd.sendStrToCh(ch, v)
        End If
        varCache(vname) = v
        UIcodeGen.quickMakeCG()
        changed(vname) = v.ToString
    End Sub
    ''' <summary>
    ''' Puts the blocks on the clipboard twice: their XML under the registered "12blocks" format and
    ''' text12b's text form as plain Text. SetDataObject copies the data so it outlives the program
    ''' and retries 3 times, 50 ms apart, if the clipboard is busy.
    ''' </summary>
    Sub putclip(ByVal xx As XmlElement, ByVal codet As List(Of String), ByVal codegen As codeGenC)
        Dim children As XmlNodeList = xx.ChildNodes
        Dim b As New Point(0, 0)

        Dim txt As String = fhandlerC.text12b(children, b, codegen)
        Dim c As DataFormats.Format = DataFormats.GetFormat("12blocks")
        Dim obj As IDataObject = New DataObject()
        obj.SetData(c.Name, False, xx.OuterXml)
        obj.SetData(DataFormats.Text, txt)
        Clipboard.SetDataObject(obj, True, 3, 50)

    End Sub
    ''' <summary>
    ''' Prefers "12blocks" XML and returns its root element. Plain text is handed to the text12b
    ''' property setter at pt, and Nothing is returned, so a caller's block-pasting step only runs
    ''' for "12blocks" data.
    ''' </summary>
    Function getclip(ByVal pt As Point, ByVal codegen As codeGenC) As XmlElement
        Dim iData As IDataObject = Clipboard.GetDataObject()
        Dim r As XmlElement = Nothing
        ' under mono an empty clipboard gives no data object at all
        If iData Is Nothing Then Return r
        If iData.GetDataPresent("12blocks") Then
            Dim s As String = CType(iData.GetData("12blocks"), String)
            Dim p As New XmlDocument
            ' No resolver, so the clipboard XML cannot pull in external entities or DTDs while
            ' loading.
            p.XmlResolver = Nothing
            p.LoadXml(s)
            ' putclip stores an element's OuterXml, so the first child of the loaded document is
            ' that element.
            r = p.FirstChild
        ElseIf iData.GetDataPresent("Text") Then
            Dim s As String = CType(iData.GetData("Text"), String)
            fhandlerC.text12b(Nothing, pt, codegen) = s
        End If
        Return r
    End Function

    Public Sub doCmd(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The sheet menu's commands are recorded here; main.doCmd records its own before it calls
        ' doCmd(mode).
        If recCmds.rec Then recCmds.cmds.Add("s," & CStr(CType(sender, ToolStripItem).Tag))
        doCmd(CType(sender, ToolStripItem).Tag)
    End Sub
    ''' <summary>
    ''' Runs one menu command, clearing the run message first. A mode starting with "*" switches the
    ''' hovered block to the family member whose nameArg is the rest of the string (e.g. "*foo" to
    ''' member "foo"). Any exception is reported with the mode's name, then incmd is reset and the
    ''' sheet repainted.
    ''' </summary>
    Sub doCmd(ByVal mode As String)
        clearbug()
        Dim b As blockC
        Dim paths As New List(Of String)
        If incmd Then Exit Sub
        incmd = True
        With drag
            Try
                If mode.StartsWith("*") Then
                    b = drag.hoverB
                    Dim sga As String = b.gfamily
                    Dim sz As Integer = mlib.families(sga).Count
                    For i As Integer = 0 To sz - 1
                        If mlib.families(sga)(i).nameArg = mode.Substring(1) Then b.switchto(i) : Exit For
                    Next
                Else
                    Select Case mode
                        Case "Copy terminal content"
                            mterm.copy()
                        Case "Clear terminal"
                            mterm.clear(True)
                        Case "Paste to terminal"
                            mterm.paste()
                        Case "Toggle Breakpoint"
                            If Not drag.hoverB Is Nothing Then
                                Dim nb As Boolean = Not drag.hoverB.breakpoint
                                ' In browserOnly runs clearbk is called on every block before the
                                ' new value is set.
                                If curhw.runtype = runE.browserOnly Then
                                    For Each mc As blockC In _blks
                                        mc.clearbk()
                                    Next
                                End If
                                drag.hoverB.breakpoint = nb
                                'arduino gets breakpoint collectively
                                If d.id = devcodes.arduino Then
                                    CType(d, arduinoC).setbkpt(blockC.getbrk())
                                End If
                            End If
                        Case "Convert block to comment"
                            For Each c As blockC In selected
                                ' Only top-level blocks, or those inside a "background" container,
                                ' are turned into comments.
                                If c.myContainer Is Nothing OrElse c.myContainer.nameArg = "background" Then
                                    c.commented = True
                                End If
                            Next
                        Case "Restore block from comment"
                            For Each c As blockC In selected
                                c.commented = False
                            Next
                        Case "ToggleCollapse"
                            If selected.Count > 0 Then
                                ' Passing the current collapsed flag as the expand argument flips
                                ' it: a collapsed block expands, an expanded one collapses.
                                expand(selected(0), selected(0).collapsed, True)
                                sheet.dorefresh("coll")
                            End If
                        Case "View Code"
                            If selected.Count > 0 Then selected(0).viewcode()
                        Case "Collapse"
                            If selected.Count > 0 And Not selected(0).collapsed Then expand(selected(0), False) : dorefresh("collapse")
                        Case "Expand"
                            If selected.Count > 0 And selected(0).collapsed Then expand(selected(0), True) : dorefresh("collapse")
                        Case "Get Help"
                            extd.openDos("file:///" & pcmb(extd.appdir, "help", "_blocks.html"))
                        Case "Start"
                            extd.connectProp()
                        Case "Stop"
                            extd.disconnectProp()
                        Case "About"
                            getURL()
                        Case "Properties"
                            If selected.Count > 0 Then
                                Using p As New blockproperties
                                    p.init(selected(0))
                                    p.ShowDialog(mm)
                                End Using
                            End If
                        Case "Paste"
                            curTab.changed()
                            ' Pastes at the pointer when it is inside the sheet right of the
                            ' library strip, else at the middle of that area; then X and Y are
                            ' removed to get sheet coordinates. E.g. libx 200, width 1000, height
                            ' 600, pointer outside: (600, 300); with X = -100, Y = -50 that
                            ' becomes (700, 350).
                            Dim pt As Point = sheet.PointToClient(Cursor.Position)
                            If pt.X <= libx Or pt.X >= Width Or pt.Y <= 0 Or pt.Y >= Height Then
                                pt.X = (libx + Width) \ 2
                                pt.Y = Height \ 2
                            End If
                            pt.X -= X
                            pt.Y -= Y
                            Dim c As XmlElement = getclip(pt, UIcodeGen)
                            If Not c Is Nothing Then
                                Dim act As New addblockAct
                                act.addblock(c, New Point(0, 0), pt).finish()
                                For Each b2 As blockC In act.bl
                                    ' Each pasted block animates from sd to loc.
                                    b2.loc1 = b2.sd
                                    b2.loc2 = b2.loc
                                Next
                                aNimate(act.bl)
                                .att.blk = Nothing
                                setmilestone()
                                selected.Clear()
                                selected.Add(act.b)
                            End If

                        Case "Select All"
                            selected.Clear()
                            selected.AddRange(_blks)
                        Case "Delete", "Copy", "Cut"
                            If selected.Count > 0 Then
                                curTab.changed()

                                ' The XML is made before anything is removed, so Cut puts the
                                ' blocks on the clipboard first; Delete skips the clipboard and
                                ' Copy skips removal.
                                Dim c As XmlElement = blockC.makexml(selected)
                                If mode <> "Delete" Then
                                    UIcodeGen.initui()
                                    putclip(c, paths, UIcodeGen)
                                End If
                                If mode <> "Copy" Then
                                    ' Iterates a copy of the selection, so the loop is unaffected
                                    ' if expand or selecttail change selected; collapsed blocks
                                    ' are expanded and their tails selected so the hidden inner
                                    ' blocks go too.
                                    Dim selr As New List(Of blockC)
                                    selr.AddRange(selected)
                                    For Each a As blockC In selr
                                        If a.collapsed Then expand(a, True, False) : a.selecttail()
                                    Next
                                    drag.detach(True)
                                    For Each a As blockC In selected
                                        ' Each removed block animates from where it was toward
                                        ' (libx, 0), the library edge, before rmb takes it off the
                                        ' sheet.
                                        a.sd = a.loc
                                        a.loc = New Point(libx, 0)
                                        a.loc1 = a.sd
                                        a.loc2 = a.loc
                                        move(a)
                                    Next
                                    aNimate(selected)
                                    Dim act As New addblockAct
                                    act.rmb(selected, Nothing, Nothing).finish(True)
                                    selclear()
                                    ' the removed blocks leave the drag, as after a mouse release
                                    drag.clear()
                                End If
                            End If
                    End Select
                End If
            Catch ex As Exception
                extd.errmsg(ex, "Problem performing:" & mode)
            End Try
        End With

        incmd = False
        doUrefresh("rtclick:" & mode)
    End Sub
    ''' <summary>
    ''' Pastes each child element in order: the first becomes the head that is returned and each
    ''' later one is attached as child 0 of the block before it, forming a chain. An element with no
    ''' children gives Nothing.
    ''' </summary>
    Function pastechain(ByVal newid As Boolean, ByVal p As Point, ByVal c As XmlElement) As blockC
        Dim r As blockC = Nothing
        Dim prev As blockC = Nothing
        For Each chld As XmlElement In c.ChildNodes
            Dim cc As blockC = paste(newid, p, chld)
            If r Is Nothing Then r = cc Else prev.addchild(0, cc)
            prev = cc
        Next
        Return r
    End Function
    ''' <summary>
    ''' Builds one block from its XML, shifts it by p, adds it to the sheet, then attaches each
    ''' element named "childN" as the chain at child index N (e.g. "child2" goes to slot 2).
    ''' pastechain calls back into this for each block of the chain, so nesting of any depth is
    ''' rebuilt.
    ''' </summary>
    Function paste(ByVal newid As Boolean, ByVal p As Point, ByVal c As XmlElement) As blockC
        Dim b As blockC = blockC.copyfromXML(c, newid)
        b.bx += p.X
        b.by += p.Y
        blksadd(b)
        b.functch()
        For Each chld As XmlElement In c.ChildNodes
            If chld.Name.StartsWith("child") Then b.addchild(vali(chld.Name.Substring(5)), pastechain(newid, p, chld))
        Next
        Return b
    End Function
    Private Sub MouseEntere(ByVal sender As Object, ByVal e As EventArgs)
        If Not sheet.Visible Then Exit Sub
        drag.clear()

    End Sub
    ''' <summary>
    ''' Leaving the sheet ends any drag and hides hover help and library hover.
    ''' </summary>
    Private Sub Mouseleavee(ByVal sender As Object, ByVal e As EventArgs)
        If Not sheet.Visible Then Exit Sub
        drag.clear()
        showmouseover = False
        hoverTimer.Stop()
        mlib.hoverbutton = Nothing
        dorefresh("mouse left")
    End Sub
    Public Sub MouseDowne(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Not sheet.Visible Then Exit Sub
        ' File > Test's recording: "md,x,y,button", as autotestFC.uiTestC plays it back.
        If recCmds.rec Then recCmds.cmds.Add(String.Format("md,{0},{1},{2}", e.X, e.Y, CInt(e.Button)))
        ' While blocks animate, presses are still recorded but not acted on.
        If Not animating Then drag.mousedown(e.Location, e.Button)


    End Sub
    Public Sub MouseUpe(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Not sheet.Visible Then Exit Sub
        If recCmds.rec Then recCmds.cmds.Add(String.Format("mu,{0},{1},{2}", e.X, e.Y, CInt(e.Button)))
        If Not animating Then drag.mouseup(e.Location, e.Button)
    End Sub
    Public Sub MouseMovee(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Not sheet.Visible Then Exit Sub
        If recCmds.rec Then recCmds.cmds.Add(String.Format("mm,{0},{1},{2}", e.X, e.Y, CInt(e.Button)))
        ' Moves need stresult above 0 as well as no animation.
        If Not animating And extd.stresult > 0 Then
            drag.move(e.Location)
            ' Only the drag and lasso modes scroll the sheet when the pointer nears an edge.
            If drag.mode = dragC.modeE.lasso Or drag.mode = dragC.modeE.drag Or drag.mode = dragC.modeE.draggui Or drag.mode = dragC.modeE.draglib Or drag.mode = dragC.modeE.dragsheet Then
                checkScroll_Tick()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Edge auto-scroll for drags and lasso, in idem mode only. Within 10 px of the right, bottom
    ''' or top edge, or left of sheet.Left, it scrolls up to 20 px, clamped to the scrollbar's
    ''' range, on one axis per call since the tests are ElseIf. downOffsetPt moves the opposite way
    ''' so the dragged items stay under the pointer. With nothing dragged it just syncs offsets and
    ''' the library bar.
    ''' </summary>
    Private Sub checkScroll_Tick()
        If Not extd.idem Then Exit Sub
        Try
            If drag.fgndItems.Count > 0 Or drag.mode = dragC.modeE.lasso Then
                Dim pt As Point = PointToClient(Control.MousePosition)
                Dim dx As Integer
                Dim dy As Integer
                If pt.X > sheet.Right - 10 Then
                    dx = Math.Min(mm.scrollH.Maximum - mm.scrollH.Value, 20)
                ElseIf pt.X < sheet.Left Then
                    dx = Math.Max(-mm.scrollH.Value, -20)
                ElseIf pt.Y > sheet.Bottom - 10 Then
                    dy = Math.Min(mm.scrollV.Maximum - mm.scrollV.Value, 20)
                ElseIf pt.Y < sheet.Top + 10 Then
                    dy = Math.Max(-mm.scrollV.Value, -20)
                Else
                    Exit Sub
                End If
                drag.downOffsetPt.X -= dx
                drag.downOffsetPt.Y -= dy
                mm.scrollH.Value += dx
                mm.scrollV.Value += dy
            Else
                doscroll()
                resizescrollbars()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copies the scrollbar values into the three offsets and exits early when their sum is
    ''' unchanged. Otherwise any edit box is closed and committed, drag.move is re-run at the
    ''' pointer so hover and drag follow the new offsets, and the sheet is repainted.
    ''' </summary>
    Sub doscroll()
        With mm
            Dim oldv As Integer = sheet.libScrollY + sheet.X + sheet.Y
            sheet.libScrollY = -.libScroll.Value
            sheet.X = -.scrollH.Value
            sheet.Y = -.scrollV.Value
            If sheet.libScrollY + sheet.X + sheet.Y = oldv Then Exit Sub
            unfocusTxt()
            textboxGotEnter(Nothing, Nothing)
            drag.move(sheet.PointToClient(Cursor.Position))
            sheet.doUrefresh("doscroll")
        End With
    End Sub

    ''' <summary>
    ''' Sets the cursor and builds a text dump in sct: entry 0 holds the block count, the next one
    ''' connect string per top block, and the last entry one "i=nameid bx link" item per block,
    ''' where link is &lt;prev&gt;, [container] or &lt;&gt;.
    ''' </summary>
    Sub updcurs(ByVal c As Cursor, ByVal s As String)
        Cursor = c
        Dim sct(gettop().Count + 2) As String
        sct(0) = String.Format("nblk={0}", _blks.Count)
        Dim i As Integer
        Dim j As Integer
        For Each b As blockC In gettop()
            j += 1
            sct(j) = b.connect(Nothing)
        Next
        j += 2
        For Each b As blockC In _blks
            i += 1
            sct(j) += String.Format("{0}={1}{2} {3}    ", i, b.nameid, b.bx, If(b.prevB Is Nothing, If(b.myContainer Is Nothing, "<>", "[" & b.myContainer.nameArg & "]"), "<" & b.prevB.nameArg & ">"))
        Next
    End Sub
    Sub selclear()
        If selected.Count > 0 Then lastsel = selected(0)
        selected.Clear()
    End Sub
    Sub sel(ByVal b As blockC)
        selected.Add(b)
    End Sub

    '  rtclick  
    Public Sub showrtmenu(ByVal pt As Point)
        ' Builds the menu from two comma lists: v2 names every item in display order ("-" a
        ' separator, "**" a label) and v1 the enabled ones, so anything in v2 but not v1 shows
        ' greyed. A point left of libx gives no menu. Right-clicking an unselected block replaces
        ' the selection with its inner blocks.
        updatehoverb(pt)
        Dim b As blockC = drag.hoverB

        ctxMenuStrip.Items.Clear()
        If pt.X < libx Then Exit Sub
        If Not b Is Nothing AndAlso Not selected.Contains(b) Then selclear() : selected.AddRange(b.getinner())

        Dim v1 As String
        Dim v2 As String
        If Not b Is Nothing AndAlso b.nameArg = "terminal" Then
            mterm = CType(b.cgui, terminalGUI).te
            v2 = "Copy terminal content,Clear terminal,Paste to terminal"
            v1 = v2
        ElseIf extd.idem Then

            Dim s1 As String = ""
            Dim s3 As String = ""
            ' Family members become "*name" items, skipping ones above ulevel, hidden from the
            ' library or with the hovered block's code. E.g. family A, B, C hovered on B: s1 =
            ' ",*A,*C" and s3 = ",**,*A,*C,-".
            If Not b Is Nothing AndAlso b.l.family > "" Then
                s3 &= ",**"
                For Each b1 As blockC In mlib.families(b.gfamily)
                    If b1.l.level > ulevel Or b1.hideFromLib Then Continue For
                    If b1.code <> b.code Then
                        s1 &= ",*" & b1.nameArg
                        s3 &= ",*" & b1.nameArg
                    End If
                Next
                s3 &= ",-"
            End If

            v1 = If(gettop.Count > 0, "Select All,", ",") & If(getclip(Nothing, UIcodeGen) Is Nothing, "", "Paste,")
            If selected.Count > 0 Then v1 &= "Get Help,Cut,Copy,Delete,View Code,Convert block to comment,Restore block from comment,Toggle Breakpoint,Properties," & s1 & selected(0).collapseactions
            v2 = "Cut,Copy,Paste,Delete,Select All,-,Expand,Collapse,-" & s3 & ",Convert block to comment,Restore block from comment,Toggle Breakpoint,Get Help,-,Extract (Ctrl+left-drag block)," & "Lasso (Right-drag on sheet),View Code,Properties"
        Else
            v2 = "Start,Stop,About"
            v1 = v2
        End If

        Dim v() As String = v1.Split(","c)
        For Each s2 As String In v2.Split(","c)
            If s2 = "-" Then
                ctxMenuStrip.Items.Add(New ToolStripSeparator)
            ElseIf s2 = "**" Then
                ctxMenuStrip.Items.Add(New ToolStripLabel("Change block to:"))
            Else
                Dim ts1 As ToolStripItem = New ToolStripButton
                ' The text drops the "*" but the Tag keeps it, which is how doCmd tells a family
                ' switch from a command.
                ts1.Text = If(s2(0) = "*", s2.Substring(1), s2)
                ts1.Tag = s2
                If Array.IndexOf(v, s2) = -1 Then ts1.Enabled = False
                AddHandler ts1.Click, AddressOf doCmd
                ctxMenuStrip.Items.Add(ts1)
            End If
        Next
        ctxMenuStrip.AutoSize = True

        ' A block with its own GUI shows the menu through its cgui.
        If Not b Is Nothing AndAlso Not b.cgui Is Nothing Then
            b.cgui.showContextMenu(Me, ctxMenuStrip, pt)
        Else
            ctxMenuStrip.Show(Me, pt)
        End If
    End Sub
    ''' <summary>
    ''' Widens each block to getallL with Shift held or getinner otherwise, rewrites the caller's
    ''' list with those blocks once each, then with Ctrl toggles each in the selection, else makes
    ''' them the whole selection.
    ''' </summary>
    Sub addsel(ByVal bl As List(Of blockC))
        Dim b1 As New List(Of blockC)

        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
            For Each b As blockC In bl
                b1.AddRange(b.getallL())
            Next b
        Else
            For Each b As blockC In bl
                b1.AddRange(b.getinner())
            Next b
        End If

        bl.Clear()
        For Each b As blockC In b1
            If Not bl.Contains(b) Then bl.Add(b)
        Next b
        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            For Each b As blockC In bl
                If selected.Contains(b) Then selected.Remove(b) Else selected.Add(b)
            Next
        Else
            selected.Clear()
            selected.AddRange(bl)
        End If
    End Sub
    ''' <summary>
    ''' Marks the cached background stale and repaints at once; dorefresh below keeps the background
    ''' and only invalidates unless imd is set.
    ''' </summary>
    Sub doUrefresh(ByVal s As String)
        drw.stalebgnd = True
        Refresh()
    End Sub
    'on sheet refresh bg
    Sub dorefresh(ByVal s As String, Optional ByVal imd As Boolean = False)
        ' A run's threads repaint through the window's thread, as center does (Mono's controls are not thread-safe).
        If InvokeRequired Then BeginInvoke(New MethodInvoker(Sub() dorefresh(s, imd))) : Return
        If imd Then
            Refresh()
        Else
            Invalidate(False)
        End If
    End Sub
    Private Sub Painte(ByVal sender As Object, ByVal e As PaintEventArgs)
        ' All drawing is left to drw.
        drw.paint(e.Graphics)

    End Sub

    Sub doResiz(ByVal sender As Object, ByVal e As EventArgs)

        resiz()
        doUrefresh("resiz")

    End Sub
    ''' <summary>
    ''' Width and height are kept at least 10 px so a Bitmap can be made, since Bitmap rejects a
    ''' zero size. The old background is disposed only after an open dialog has been switched to the
    ''' new one.
    ''' </summary>
    Sub resiz()

        Dim bg As Image = drw.gfxBgnd
        Width = Math.Max(Width, 10)
        Height = Math.Max(Height, 10)
        drw.gfxBgnd = New Bitmap(Width, Height)
        ' An open dialog (sd2) shows the old background behind it, so it gets the new one.
        If mm IsNot Nothing AndAlso mm.dialogbgnd.BackgroundImage Is bg Then mm.dialogbgnd.BackgroundImage = drw.gfxBgnd
        bg.Dispose()
        resizescrollbars()
    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
    End Sub
    ' A box on the sheet asks dokey first, as the main window does: the menus' shortcuts leave its keys to it.
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim dpassd As Boolean = True
        ' When dokey handles the key, its dpassd decides the return value and the base handling is
        ' skipped.
        If dokey(dpassd, FindForm(), msg, keyData) Then Return dpassd
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    ''' <summary>
    ''' One-shot: after hovtime with the pointer on a block, hover help is turned on and the timer
    ''' stopped; nothing happens in non-idem mode or while a parameter is being edited.
    ''' </summary>
    Private Sub hoverT_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not extd.idem Then Exit Sub
        If Not drag.clickedParam Is Nothing Then
            Return
        End If
        Try
            showmouseover = True
            hoverTimer.Stop()
            dorefresh("hover")
        Catch ex As Exception
        End Try
    End Sub
    Sub updatehoverb(ByVal p As Point)
        getHoverCursor(p)
    End Sub
    ''' <summary>
    ''' Finds the block under p and the cursor to show. In the library strip mlib.findhover decides;
    ''' on the sheet the first shown block in blksrev for which processCursor returns a param wins,
    ''' or failing that the container it reports. Outside idem mode GUI blocks keep the default
    ''' cursor.
    ''' </summary>
    Function getHoverCursor(ByVal p As Point) As Cursor
        Dim b1 As blockC = Nothing
        Dim icur As Cursor = Cursors.Default
        Dim container As blockC = Nothing
        Try
            If p.X < libx Then
                b1 = mlib.findhover(p)
                If Not b1 Is Nothing Then icur = Cursors.Hand
            Else
                Dim pr As param
                For Each b As blockC In New blksrev
                    If Not b.shown Then Continue For
                    pr = b.processCursor(p.X, p.Y, container, icur, 0)
                    If Not pr Is Nothing Then
                        If Not extd.idem AndAlso Not pr.myBlock Is Nothing AndAlso Not pr.myBlock.cgui Is Nothing Then
                            If pr.myBlock.cgui.mode = -1 Then
                                pr.myBlock.cgui.mode = 0
                                icur = Cursors.Default
                            End If
                            If icur = Cursors.Hand Then icur = Cursors.Default
                        End If
                        b1 = pr.myBlock : Exit For

                    ElseIf Not container Is Nothing Then
                        b1 = container
                        Exit For
                    End If
                Next b
            End If
            ' A new block with help off restarts the 500 ms timer; moving off all blocks hides
            ' help; moving between blocks while help shows repaints at once. Errors leave the
            ' cursor found so far.
            If b1 IsNot drag.hoverB Then
                If Not b1 Is Nothing And Not showmouseover Then
                    hoverTimer.Interval = hovtime
                    hoverTimer.Stop()
                    hoverTimer.Start()
                ElseIf b1 Is Nothing And Not drag.hoverB Is Nothing Then
                    showmouseover = False
                    dorefresh("stop show help")
                Else
                    'not delay showing help when deciding to show a different help msg.
                    dorefresh("show different help")
                End If
                drag.hoverB = b1
            End If
        Catch ex As Exception
        End Try
        Return icur
    End Function
End Class
