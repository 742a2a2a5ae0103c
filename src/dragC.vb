' Tracks one pointer gesture on the block sheet, the palette and the tab strip. mousedown sorts
' the press into a mode, move carries that mode forward (starting a block drag, a lasso, a sheet
' scroll or a gui block move), and mouseup completes it and then calls clear. Dragged blocks are
' held in fgndItems. dodrag places them from their start positions (sd) plus the pointer movement,
' and records in att the nearest place to attach a single block. enddragblock and attach then use
' att to insert the block. drawbgnd and draw paint the sheet and then the overlay for the current
' mode, so mousedownPt, downOffsetPt, clickedB and mode must be set at the press before move or
' mouseup read them.
Imports System.Xml
Imports vpwidget

Public Class dragC
    Public clickedParamBlock As blockC
    Public clickedParam As param
    ''' <summary>
    ''' Added to the pointer in dodrag so the pointer maps to the dragged block's top-left corner;
    ''' mousedown sets it for palette drags and startdrag for sheet drags.
    ''' </summary>
    Public offset As Point
    ''' <summary>
    ''' Blocks being dragged. They are drawn last in draw, and when more than one is present dodrag
    ''' does no attach search.
    ''' </summary>
    Public fgndItems As New List(Of blockC)
    Public help As New Rectangle
    Public downOffsetPt As Point    'offset of mousedown from origin of clickedb
    ''' <summary>
    ''' Reference point for clicked(). In dragsheet mode it is moved to the pointer on each move, so
    ''' scrolling follows the change since the last event.
    ''' </summary>
    Public mousedownPt As Point
    ''' <summary>
    ''' Kept in sheet coordinates; draw adds sheet.X and sheet.Y back to paint it.
    ''' </summary>
    Public lassorect As Rectangle

    ''' <summary>
    ''' Read by docollapse right after sheet.updatehoverb, and painted by drawhover.
    ''' </summary>
    Public hoverB As blockC

    'arguable whether these 3 should be here
    Public clickedB As blockC   'block clicked; end of this block is dest for cut/paste
    ''' <summary>
    ''' dodrag measures the orphan attach search from the bottom of destB, so it must be set before
    ''' the first dodrag: detach, copy and createfromlib all set it.
    ''' </summary>
    Public destB As blockC          'when copying, clickedB.getxml; addblock(destB); dragdstblk.attachnext(clickedB)
    Public draggedB As blockC           'dragged block?

    'state for drag, mdown
    Public mode As modeE

    ''' <summary>
    ''' Stored by mousedown so that a release without movement can open this param for editing.
    ''' </summary>
    Dim downparam As param   'param clicked on during dragdown
    ''' <summary>
    ''' When set, placelib drops a palette command directly below this block.
    ''' </summary>
    Public ls As blockC = Nothing

    ''' <summary>
    ''' The block and param stored here are what drawbgnd and draw show as the editable box.
    ''' </summary>
    Public Sub editparam(ByVal b As blockC, ByVal p As param)
        clickedParamBlock = b
        clickedParam = p
    End Sub

    Private Sub db(ByVal s As String, ByVal i As Integer)
    End Sub
    ''' <summary>
    ''' Selection that the lasso starts from on every update; mousedown fills it only when ctrl is
    ''' held.
    ''' </summary>
    Public beforelasso As New List(Of blockC)
    Private ctrlkeydown As Boolean
    Private altkeydown As Boolean

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Ends a gesture: mode, dragged items and attach target are reset, while clickedB, the edited
    ''' param and the selection are kept.
    ''' </summary>
    Public Sub clear()
        db("clear", 0)
        mode = modeE.nada
        draggedB = Nothing
        fgndItems.Clear()
        att.blk = Nothing
        att.param = Nothing
    End Sub

    ''' <summary>
    ''' A release counts as a click when the Manhattan distance from the press is under 5: a move of
    ''' (3,1) gives 4 and is a click, while (3,2) gives 5 and is not.
    ''' </summary>
    Private Function clicked(ByVal p As Point) As Boolean
        Return Math.Abs(p.X - mousedownPt.X) + Math.Abs(p.Y - mousedownPt.Y) < 5
    End Function
    Dim lassostart As New Point
    ''' <summary>
    ''' Completes the action chosen by mousedown for the current mode, then resets the gesture,
    ''' regenerates code in idem mode and refreshes.
    ''' </summary>
    Public Sub mouseup(ByVal p As Point, ByVal bt As MouseButtons)
        Dim click As Boolean = clicked(p)
        db("mouseup", p.X)
        Select Case mode
            Case modeE.clickparam
                'click down on param
                If click Then
                    ' Reached only if the pointer stayed within click distance; any larger move
                    ' already turned clickparam into a block drag in move.
                    editparam(downparam.getContainer, downparam)
                    clickedParam.startedit(p.X, p.Y)
                End If
            Case modeE.dragguiparam

            Case modeE.draggui, modeE.clickguiparam
                'click down
                If click Then
                    ' A gui block pressed and released in place gets the click. A draggui that
                    ' moved was already detached in move and is attached again here.
                    draggedB.cgui.OnClick(p)
                ElseIf mode = modeE.draggui Then
                    ' a moved gui block goes into the background it is dropped on
                    attach(draggedB)
                    action.setmilestone()
                End If

            Case modeE.click
                'on mouse click; the library, the palette and the sheet
                If click Then
                    ' The strip above the drawing area and right of the palette is the tab bar,
                    ' the same test mousedown uses.
                    If p.Y < drw.drawr.Y And p.X > libx Then
                        tabC.click(p, bt, True)  'tab
                    ElseIf p.X < libx And mlib.hoverbutton IsNot Nothing Then
                        mlib.setmode(mlib.hoverbutton.name)
                    Else
                        ' mousedown only tested for a +/- button hit (f True); passing f False
                        ' here performs the add or remove.
                        If clickedOnIfCase(mousedownPt, False) Then

                        End If
                    End If
                End If

            Case modeE.splitter

            Case modeE.drag
                enddragblock(p, False)

            Case modeE.startDrag
                ' A press and release on a block with no movement; docollapse acts only if alt was
                ' held.
                docollapse(p)

            Case modeE.nada

            Case modeE.startrightdrag, modeE.rightsheet, modeE.startlasso
                ' A right press that never became a lasso clicks a tab in the tab strip, and
                ' elsewhere opens the sheet's context menu.
                If p.Y < drw.drawr.Y And p.X > libx Then
                    tabC.click(p, bt, True)
                Else
                    sheet.showrtmenu(p)
                End If
            Case modeE.draglib
                placelib(p)
            Case modeE.dragsheet
                ' A press on empty sheet released without scrolling clears the selection.
                If click Then
                    selected.Clear()
                End If
        End Select
        clear()
        setcguivisible(True)

        If extd.idem Then
            UIcodeGen.quickMakeCG()
        End If
        sheet.doUrefresh("mouseup")


        'make invisible after doing the rtMenu
        doclick = False
    End Sub

    ''' <summary>
    ''' Moves editing to the next param of the same block, wrapping around. With 3 params and the
    ''' current at index 2, (2+1) Mod 3 gives 0. Any exception is swallowed, and True is returned on
    ''' every path.
    ''' </summary>
    Public Function tabnext() As Boolean
        If clickedParam IsNot Nothing Then
            Try
                ' If the current param is not in bParam, IndexOf gives -1 and the first param
                ' (index 0) is chosen.
                Dim newparam = clickedParam.myBlock.bParam(((clickedParam.myBlock.bParam.IndexOf(clickedParam) + 1) Mod clickedParam.myBlock.bParam.Count))
                unfocusTxt()
                clickedParam = newparam
                clickedParamBlock = newparam.getContainer
                clickedParam.startedit(0, 0)
                sheet.dorefresh("tabbed to next box", False)
                Return True
            Catch

            End Try
        End If
        Return True
    End Function

    'draws the clicked block first
    'this is for editable DataREad boxes
    Public Sub drawbgnd(ByVal g As Graphics)
        If clickedParamBlock IsNot Nothing Then
            drw.drawcode(g, clickedParamBlock, Nothing)
        ElseIf fgndItems.Count > 0 Then
            drw.drawcode(g, Nothing, fgndItems)
        Else
            drw.drawcode(g, Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Paints the overlay over drawbgnd's output in this order: lasso and selection, attach hints,
    ''' the editable box, dragged blocks, the hovered palette button, then the clipped paused and
    ''' hover drawing.
    ''' </summary>
    Public Sub draw(ByVal g As Graphics)
        'draw fgndImage
        Dim b As blockC
        Select Case mode
            Case modeE.lasso
                ' lassorect is in sheet coordinates, so the sheet origin is added back to reach
                ' screen coordinates.
                g.DrawRectangle(Pens.Red, lassorect.X + sheet.X, lassorect.Y + sheet.Y, lassorect.Width, lassorect.Height)
                'draw selected blks
                For Each b In selected
                    b.draw(g, sheet.X, sheet.Y, Nothing)
                Next
            Case modeE.drag
                'draw attach point we are dragging over
                If att.blk IsNot Nothing Then att.blk.drawHint(g)
                If att.param IsNot Nothing Then att.param.drawHint(g)

                'draw dragged blk
                db("drawing dragged blks", fgndItems.Count)
        End Select



        'draw editable box
        If drag.clickedParamBlock IsNot Nothing Then
            Dim bb = drag.clickedParamBlock
            ' bx and by are shifted by the sheet origin here, unlike the fgndItems loop, which
            ' passes the origin as arguments.
            bb.draw(g, bb.bx + sheet.X, bb.by + sheet.Y, False, drag.clickedParam, Nothing)

            If drag.clickedParam IsNot Nothing Then
                drag.clickedParam.showhelp(g)
            End If


        End If

        'draw dragged blocks
        For Each b In fgndItems
            b.draw(g, sheet.X, sheet.Y, Nothing)
            If b.cgui IsNot Nothing Then drw.drawGuiBlocks(g, b.cgui)
        Next
        If mlib.hoverbutton IsNot Nothing Then
            Dim t = 2
            ' A hovered button for the tab already current is drawn with style 3, otherwise with
            ' style 2.
            If mlib.hoverbutton.name = mlib.curTab Then t = 3
            mlib.drawbutton(g, mlib.hoverbutton, t)
        End If
        ' The clip is set here so the paused marker and hover help are limited to
        ' drw.sheetlibclip.
        g.SetClip(drw.sheetlibclip)

        drw.drawPaused(g)

        drawhover(g)
    End Sub

    ''' <summary>
    ''' A gui block is outlined in green with a corner stroke, only while d is not connected. Other
    ''' blocks show their help only when showmouseover is set.
    ''' </summary>
    Public Sub drawhover(ByVal g As Graphics)
        'draw help for hover block over everything else
        If drag.hoverB IsNot Nothing Then
            Dim b = drag.hoverB
            If b.cgui IsNot Nothing Then
                If Not d.connected Then
                    g.DrawRectangle(Pens.Green, b.cgui.rect)
                    g.DrawLine(Pens.Green, b.cgui.rect.Right, b.cgui.rect.Bottom - 10, b.cgui.rect.Right - 10, b.cgui.rect.Bottom)
                End If
            ElseIf showmouseover Then
                drag.hoverB.showhelp(g, drw.drawr)
            End If
        End If
    End Sub

    'track mouse
    Public att As attachS    'possible parent of dragged blk
    ''' <summary>
    ''' Best attach candidate seen so far. dist is compared by the contains2, contains3 and findDest
    ''' searches; blk with kid goes to insertb as a block slot, param as a parameter slot.
    ''' </summary>
    Public Structure attachS
        Public blk As blockC
        Public param As param
        Public kid As Integer
        Public dist As Integer
    End Structure
    Private ohv As Integer  'old helper value
    Private ovv As Integer  'old val value
    'calc attachment points
    Private Sub dodrag(ByVal p As Point)
        Dim blk As blockC
        'attach to attach point with min dist
        'something is being dragged

        Dim b As Point = p
        ' Shifts the pointer to the block corner and clamps it to at least (15,23): a pointer at
        ' (100,10) with offset (-5,-4) gives (95,6), then Y becomes 23.
        p.Offset(offset)

        If p.Y < 23 Then p.Y = 23
        If p.X < 15 Then p.X = 15

        p.Offset(-sheet.X, -sheet.Y)
        For Each blk In fgndItems
            ' The sheet origin cancels out, so bx = sd.X + corner.X - downOffsetPt.X. Example:
            ' sd.X 200, press at 210 with offset -10 gives downOffsetPt 200; a pointer at 250
            ' gives corner 240 and bx 240, which is 40 moved.
            blk.bx = blk.sd.X + p.X - Me.downOffsetPt.X + sheet.X
            blk.by = blk.sd.Y + p.Y - downOffsetPt.Y + sheet.Y
        Next



        'find parent nearest to endb of fgndItems
        If fgndItems.Count > 1 Then
            Return
        End If
        att.dist = Integer.MaxValue
        att.param = Nothing
        att.blk = Nothing
        ' Over the palette there is no attach target, so att stays cleared.
        If p.X < libx Then Return

        Dim b1 As blockC = fgndItems(0)
        ' Shape 0 and shape 1 blocks both search visible, expanded blocks of shape 0 or 3,
        ' skipping the dragged block itself.
        If b1.shape = 0 Then 'command from top
            For Each blk In New blksrev
                If blk IsNot b1 AndAlso (blk.shape = 0 Or blk.shape = 3) AndAlso Not blk.collapsed AndAlso blk.shown Then
                    blk.contains2(p.X, p.Y, att)
                End If
            Next
        ElseIf b1.shape = 1 Then
            For Each blk In New blksrev
                If blk IsNot b1 AndAlso (blk.shape = 0 Or blk.shape = 3) AndAlso Not blk.collapsed AndAlso blk.shown Then
                    blk.contains2(p.X, p.Y, att)
                End If
            Next
        End If
        ' The second pass measures from the bottom of destB, the end of the dragged chain, against
        ' visible chain heads (no prevB) of shape 0 or 1.
        p.Y = destB.by + destB.bLength
        If (b1.shape = 0 Or b1.shape = 3) Then 'if command block with orphans
            For Each blk In New blksrev
                If blk IsNot b1 AndAlso blk.prevB Is Nothing AndAlso (blk.shape = 0 Or blk.shape = 1) AndAlso Not blk.collapsed AndAlso blk.shown Then
                    blk.contains3(p.X, p.Y, att)
                End If
            Next
        End If
        ' A hit within 10 is kept. Otherwise a block with a result type and an empty first nB
        ' tries findDest from the sentinel 1000, and if dist is still 1000 nothing was found and
        ' att is cleared.
        If att.dist <= 10 Then
            Return
        ElseIf CStr(b1.l.resultt) > "" AndAlso b1.nB(0) Is Nothing Then
            att.dist = 1000
            b1.findDest()
            If att.dist = 1000 Then att.blk = Nothing : att.param = Nothing
        Else
            att.blk = Nothing
            att.param = Nothing
        End If
    End Sub


    'merged with drop
    Public Sub enddragblock(ByVal p As Point, ByVal animate As Boolean)
        Dim fgndItemscopy As List(Of blockC)
        Dim blk As blockC
        Dim c As Integer = fgndItems.Count
        If c > 1 Then  'dragging multiples
            att.blk = Nothing
            fgndItemscopy = New List(Of blockC)
            ' The loop walks a copy, so it does not depend on fgndItems staying unchanged while
            ' blocks are removed or attached.
            fgndItemscopy.AddRange(fgndItems)
            For Each blk In fgndItemscopy
                ' A block is removed if either it or the pointer is left of the palette edge.
                If blk.bx < libx Or p.X < libx Then
                    action.move(blk, animate)  'move blocks
                    Dim a As New addblockAct
                    a.rmb(blk.asList, p, p).finish(False, False)
                Else
                    action.move(blk, animate)  'move blocks
                    attach(blk)
                End If
            Next
            action.setmilestone()
        ElseIf c = 1 Then  'dragging single block
            Dim tmpselected As New List(Of blockC)
            tmpselected.Add(clickedB)
            sheet.addsel(tmpselected)
            blk = fgndItems(0)
            If att.param IsNot Nothing Then
                action.move(blk, animate)  'move blocks
                action.insertb(blk, att.param)
                action.setmilestone()
            ElseIf blk.bx < libx Then  'dragging back to palette; delete only this node
                action.move(blk, animate)  'move blocks
                Dim a As New addblockAct
                a.rmb(blk.asList, p, p).finish(True, False)
                selected.Clear()
                ' Returns early because the block was removed; lastb, the tab change and raise
                ' apply only to a block that stays.
                Return
            Else
                ' Keeps a dropped block from resting above the drawing area.
                If blk.by < drw.drawr.Top Then blk.by = drw.drawr.Top
                action.move(blk, animate)  'move blocks
                attach(blk)
                action.setmilestone()
                sheet.selclear()
                sheet.sel(blk)
            End If
            lastb = blk
            curTab.changed()
            ' Raises the head of the chain the block now belongs to, not just the dropped block.
            blk = blk.head
            blk.raise()
        End If
    End Sub
    Private Sub setcguivisible(ByVal v As Boolean)
        For Each b As blockC In _blks
            If b.cgui IsNot Nothing Then
                b.cgui.setvisible(v)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Release of a palette press with no drag. If ls is shape 0 or 3 and the copy is a shape 0
    ''' command, it is placed under ls and attached at kid 0. Otherwise it is placed at the pointer
    ''' shifted right by libx and converted to sheet coordinates.
    ''' </summary>
    Private Sub placelib(ByVal pt As Point)
        Dim s = sheet
        If ls IsNot Nothing AndAlso (ls.shape = 0 Or ls.shape = 3) AndAlso fgndItems(0).shape = 0 Then
            fgndItems(0).loc = New Point(ls.bx, ls.by + ls.bLength)
            att.blk = ls
            att.kid = 0
            enddragblock(pt, True)
        Else
            fgndItems(0).loc = New Point(pt.X + libx - s.X, pt.Y - s.Y)
            enddragblock(pt, True)
        End If
        s = Nothing
    End Sub
    ''' <summary>
    ''' Toggles collapse of the block under the pointer, only when alt was held at the press, by
    ''' making it the sole selection and running ToggleCollapse.
    ''' </summary>
    Private Sub docollapse(ByVal pt As Point)
        If Not altkeydown Then
            Return
        End If
        sheet.updatehoverb(pt)
        If hoverB Is Nothing Then Return
        selected.Clear()
        selected.Add(hoverB)
        sheet.doCmd("ToggleCollapse")
    End Sub
    ''' <summary>
    ''' p is in sheet coordinates. The rectangle spans lassostart to p in either direction: start
    ''' (50,80) and p (20,100) give X 20, Y 80, W 30, H 20.
    ''' </summary>
    Public Sub updLasso(ByVal p As Point)
        Dim b As blockC
        Dim s = sheet
        If p.X < libx Then p.X = libx
        lassorect.X = Math.Min(p.X, lassostart.X)
        lassorect.Y = Math.Min(p.Y, lassostart.Y)
        lassorect.Width = Math.Abs(p.X - lassostart.X)
        lassorect.Height = Math.Abs(p.Y - lassostart.Y)

        'color blocks selected
        s.selclear()
        ' The selection is rebuilt from beforelasso on each update, so blocks leave it again when
        ' the lasso shrinks off them.
        selected.AddRange(beforelasso)
        For Each b In _blks
            ' A shown block is caught when any one of its four corners is inside the rectangle;
            ' with ctrl, caught blocks toggle relative to beforelasso.
            If b.shown AndAlso (lassorect.Contains(b.bx, b.by) Or lassorect.Contains(b.bx + b.bWidth, b.by) Or _
            lassorect.Contains(b.bx + b.bWidth, b.by + b.bLength) Or lassorect.Contains(b.bx, b.by + b.bLength)) Then
                If ctrlkeydown Then
                    'ctrl key down
                    If selected.Contains(b) Then
                        selected.Remove(b)
                    Else
                        selected.Add(b)
                    End If
                Else
                    If Not selected.Contains(b) Then
                        selected.Add(b)
                    End If
                End If
            End If
        Next
        s.dorefresh("lasso", False)
        s = Nothing
    End Sub
    'button (plus, minus) was clicked located at p
    Private Function clickedOnIfCase(ByVal p As Point, ByVal f As Boolean) As Boolean
        If clickedB.nameArg = "if $ else" Then
            If Math.Abs(p.X - clickedB.bx - sheet.X - 10) + Math.Abs(p.Y - clickedB.childy(clickedB.nkids + 1) + 5) < 10 Then
                Return f OrElse action.doclickif(clickedB, "+", True)
            ElseIf Math.Abs(p.X - clickedB.bx - sheet.X - 20) + Math.Abs(p.Y - clickedB.childy(clickedB.nkids + 1) + 5) < 10 Then
                Return f OrElse action.doclickif(clickedB, "-", True)
            End If
        ElseIf clickedB.nameArg = "switch $" Then
            If Math.Abs(p.X - clickedB.bx - sheet.X - 10) + Math.Abs(p.Y - clickedB.childy(clickedB.nkids + 1) + 5) < 10 Then
                Return f OrElse action.doclickif(clickedB, "+", False)
            ElseIf Math.Abs(p.X - clickedB.bx - sheet.X - 20) + Math.Abs(p.Y - clickedB.childy(clickedB.nkids + 1) + 5) < 10 Then
                Return f OrElse action.doclickif(clickedB, "-", False)
            End If
        End If
        Return False
    End Function
    Private Sub selOnly(ByVal b As blockC)
        selected.Clear()
        selected.Add(b)
    End Sub
    'ctrl select
    Private Sub selmore(ByVal b As blockC)
        If ctrlkeydown Then
            If Not selected.Contains(b) Then
                selected.Add(b)
            Else
                selected.Remove(b)
            End If
        Else
            If Not selected.Contains(b) Then
                selected.Clear()
                selected.Add(b)
            End If
        End If
    End Sub
    'detach the selected blocks into the dragged items
    Public Sub detach(ByVal one As Boolean)
        Dim b As blockC
        Dim b2 As blockC
        Dim blks As New List(Of blockC)
        blks.AddRange(selected)
        For Each b In selected
            If blks.IndexOf(b) <> -1 Then
                b2 = action.detach2(b, one, one, blks)
                fgndItems.Add(b2)
                blks.Remove(b2)
            End If
        Next
        ' With one, the dragged chain ends at clickedB; otherwise it ends at the tail of
        ' clickedB's chain.
        destB = If(one, clickedB, clickedB.tail)
    End Sub
    'copy blocks and attach new list to gui
    Private Sub copy(ByVal one As Boolean)
        Dim a As addblockAct
        Dim x As XmlElement
        Dim doc As New XmlDocument
        x = doc.CreateElement("chain")
        clickedB.getXmlforkids(x, Nothing, doc, Not one, False)
        a = New addblockAct
        a.addblock(x, downOffsetPt, New Point(libx, 0)).finish(False, False)
        destB = If(one, a.b, a.b.tail)
        fgndItems.Add(a.b)
        If one Then
            selOnly(a.b)
        Else
            selmore(a.b)
        End If
        db("copied block", fgndItems.Count)
    End Sub
    ''' <summary>
    ''' Returns the first shown non-background block from blksrev containing p, descending into its
    ''' inner blocks. Background blocks are only a fallback, and the last one matched is kept.
    ''' </summary>
    Public Function findBlock(ByVal p As Point) As blockC
        Dim b As blockC
        Dim cgg As blockC = Nothing
        For Each b In New blksrev
            If b.contains(p.X, p.Y) AndAlso b.shown Then
                If b.nameArg <> "background" Then
                    'possibly clicked on internal block
                    Return findIBlock(p, b)
                Else
                    'default block if no other found
                    cgg = b
                End If

            End If
        Next
        'nothing else clicked, just return the background block
        Return cgg
    End Function
    ''' <summary>
    ''' Recurses through each param's iblock list and returns the innermost block containing p, or b
    ''' itself when none does.
    ''' </summary>
    Public Function findIBlock(ByVal p As Point, ByVal b As blockC) As blockC
        Dim blk As blockC
        Dim prm As param
        For Each prm In b.bParam
            If prm.iblock Is Nothing Then Continue For
            For Each blk In prm.iblock
                If blk.contains(p.X, p.Y) Then
                    Return findIBlock(p, blk)
                End If
            Next
        Next
        Return b
    End Function

    ''' <summary>
    ''' Acts only if the block is right of the palette edge on screen or att has a target. Without
    ''' att.blk, it goes into the first shown background containing its top-left, scanning _blks
    ''' from the end. joins is counted only when an att.blk target was used.
    ''' </summary>
    Public Sub attach(ByVal bb As blockC)
        Dim bblk As blockC
        Dim did As Boolean
        If bb.bx + sheet.X > libx Or att.blk IsNot Nothing Then
            dbgblk(">attach")
            If att.blk IsNot Nothing Then
                action.insertb(bb, att.blk, att.kid) : did = True
            Else
                For i = _blks.Count - 1 To 0 Step -1
                    bblk = _blks(i)
                    If bblk IsNot bb AndAlso bblk.nameArg = "background" AndAlso bblk.contains(bb.bx + sheet.X, bb.by + sheet.Y) AndAlso bblk.shown Then
                        action.insertb(bb, bblk, 300)
                        Return
                    End If
                Next
                action.insertb(bb, att.blk, att.kid)
                If att.blk IsNot Nothing Then did = True
            End If
            dbgblk("attach")
        End If
        If did AndAlso curTab.web IsNot Nothing Then curTab.web.joins += 1
    End Sub

    ' a copy of library block b on the sheet at p, made the dragged and selected block
    Public Sub createfromlib(ByVal b As blockC, ByVal p As Point)
        Dim doc As New XmlDocument
        Dim x As XmlElement = doc.CreateElement("chain")
        b.getXmlforkids(x, Nothing, doc, False, False)
        Dim a As New addblockAct
        a.addblock(x, New Point(0, 0), New Point(0, 0)).finish(False, False)
        a.b.loc = p
        a.b.sd = p
        a.b.islib = False
        fgndItems.Clear()
        fgndItems.Add(a.b)
        clickedB = a.b
        destB = a.b
        selOnly(a.b)
    End Sub

    ' a press: decides what a following move or release does (mode)
    Public Sub mousedown(ByVal p As Point, ByVal bt As MouseButtons)
        mousedownPt = p
        downOffsetPt = p
        offset = New Point(0, 0)
        ' Modifier keys are sampled once at the press and hold for the whole gesture.
        ctrlkeydown = (Control.ModifierKeys And Keys.Control) = Keys.Control
        altkeydown = (Control.ModifierKeys And Keys.Alt) = Keys.Alt
        If clickedParam IsNot Nothing Then sheet.textboxGotEnter(Nothing, Nothing)
        clickedB = Nothing
        If p.Y < drw.drawr.Y And p.X > libx Then
            mode = If(bt = MouseButtons.Right, modeE.startrightdrag, modeE.click)
            Return
        End If
        If p.X < libx Then
            Dim lb As blockC = Nothing
            If bt = MouseButtons.Left AndAlso drw.libclip.Contains(p) AndAlso mlib.find(p, lb) Then
                clickedB = lb
                copy(True)
                ' the copy starts where the library block is shown
                For Each b As blockC In fgndItems
                    b.islib = False
                    ' The palette position is converted into sheet coordinates, including the
                    ' palette's scroll.
                    b.loc = New Point(lb.bx - sheet.X, lb.by + sheet.libScrollY - sheet.Y)
                    b.sd = b.loc
                Next
                ' dodrag attaches by the dragged block's top left corner: offset turns the pointer into it
                offset = New Point(fgndItems(0).bx - p.X, fgndItems(0).by - p.Y)
                downOffsetPt.Offset(offset)
                mode = modeE.draglib
            Else
                ' a click there only does something on a palette tab button; a click on no block
                ' must not reach the sheet's click (it has no clicked block)
                mode = If(mlib.hoverbutton IsNot Nothing, modeE.click, modeE.nada)
            End If
            Return
        End If
        ' On empty sheet, a left press scrolls the sheet and a right press may become a lasso;
        ' lassostart is stored in sheet coordinates.
        Dim cb As blockC = findBlock(p)
        If cb Is Nothing Then
            mode = If(bt = MouseButtons.Right, modeE.startrightdrag, modeE.dragsheet)
            lassostart = New Point(p.X - sheet.X, p.Y - sheet.Y)
            beforelasso.Clear()
            If ctrlkeydown Then beforelasso.AddRange(selected)
            Return
        End If
        clickedB = cb
        If bt = MouseButtons.Right Then
            ' A right press on a block already selected keeps the group for the menu; otherwise
            ' only that block is selected.
            If Not selected.Contains(cb) Then selOnly(cb)
            mode = modeE.rightsheet
            Return
        End If
        If cb.cgui IsNot Nothing Then
            draggedB = cb
            mode = If(extd.idem, modeE.draggui, modeE.clickguiparam)
            Return
        End If
        ' f True only detects a +/- hit; mouseup performs it through the click mode.
        If clickedOnIfCase(p, True) Then mode = modeE.click : Return
        Dim c2 As blockC = Nothing, idx As Integer
        ' A param under the pointer is editable only in idem mode; otherwise the press may become
        ' a block drag.
        Dim pr As param = cb.processCursor(p.X, p.Y, c2, Nothing, idx)
        If pr IsNot Nothing AndAlso extd.idem Then
            downparam = pr
            mode = modeE.clickparam
        Else
            mode = modeE.startDrag
        End If
        selmore(cb)
    End Sub

    ' the start of a drag of the clicked block: a copy with ctrl held, else the blocks themselves
    Private Sub startdrag()
        If Not extd.idem Then mode = modeE.nada : Return
        If ctrlkeydown Then
            copy(False)
        Else
            detach(altkeydown)
        End If
        ' The current locations become the baseline dodrag measures from.
        For Each b As blockC In fgndItems
            b.sd = b.loc
            b.raise()
        Next
        offset = New Point(fgndItems(0).bx - mousedownPt.X, fgndItems(0).by - mousedownPt.Y)
        downOffsetPt.Offset(offset)
        mode = modeE.drag
    End Sub

    ' mouse move: hover, or the drag that the press started
    Public Sub move(ByVal p As Point)
        Select Case mode
            Case modeE.startDrag, modeE.clickparam
                ' The first move beyond click distance turns the press into a drag, including a
                ' press that landed on a param.
                If Not clicked(p) Then startdrag() : dodrag(p)
            Case modeE.drag
                dodrag(p)
            Case modeE.draglib
                If Not clicked(p) Then mode = modeE.drag : dodrag(p)
            Case modeE.startrightdrag
                ' A right press becomes a lasso only once it moves and stays right of the palette.
                If Not clicked(p) AndAlso p.X > libx Then mode = modeE.lasso : updLasso(New Point(p.X - sheet.X, p.Y - sheet.Y))
            Case modeE.lasso
                updLasso(New Point(p.X - sheet.X, p.Y - sheet.Y))
            Case modeE.dragsheet
                ' Moving the pointer right by 30 lowers scrollH by 30, clamped to the bar's range.
                Dim dp As New Point(p.X - mousedownPt.X, p.Y - mousedownPt.Y)
                ' set first: a changed scroll bar scrolls the sheet, which comes back here
                mousedownPt = p
                With mm
                    .scrollH.Value = Math.Max(.scrollH.Minimum, Math.Min(.scrollH.Maximum, .scrollH.Value - dp.X))
                    .scrollV.Value = Math.Max(.scrollV.Minimum, Math.Min(.scrollV.Maximum, .scrollV.Value - dp.Y))
                End With
                sheet.doscroll()
                Return
            Case modeE.draggui
                If Not clicked(p) Then
                    ' out of the background it was in, so it is drawn where it is dragged
                    action.detach2(draggedB, True, False, Nothing)
                    ' Moves the block by the change since the last event; downOffsetPt is then
                    ' reset so the next move is measured from here.
                    draggedB.loc = New Point(draggedB.bx + p.X - downOffsetPt.X, draggedB.by + p.Y - downOffsetPt.Y)
                    downOffsetPt = p
                    curTab.changed()
                End If
            Case Else
                ' Any other mode only updates the cursor and skips the refresh.
                sheet.updcurs(sheet.getHoverCursor(p), "move")
                Return
        End Select
        sheet.dorefresh("drag", False)
    End Sub

    Public Enum modeE
        ''' <summary>
        ''' Starts at 1, so mode's default of 0 matches no case until clear or mousedown sets it.
        ''' </summary>
        nada = 1
        lasso
        splitter
        startDrag
        drag
        draggui
        click
        startrightdrag 'when we press down on the sheet
        rightsheet
        draglib
        clickparam
        clickguiparam
        dragsheet
        startlasso
        dragguiparam

    End Enum

End Class
