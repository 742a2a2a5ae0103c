' Builds the block library panel from XML block definitions, arranges the blocks into tabs and
' sections, draws the tab buttons and handles hit-testing and tab switching. load clears all state
' and feeds each XML file through the recursive process, which calls makeBlock for each block.
' addbuttons then lays out the non-empty tabs and sets liby, the top of the block area. setmode
' selects a tab and calls updatePos, which uses updateSec to position that tab's blocks and
' rebuild curblocks. findhover and find hit-test only against curblocks, so they see only what the
' last updatePos placed. updCallerBlocks and removeBlock edit the sections after loading.
Imports System.Xml
Imports System.IO
Imports vpwidget
Imports vplib
Public Class blibrary
    Public curTab As String 'the tab currently displayed
    ''' <summary>
    ''' Set by setmode to the tab shown before the current one, so goPreviousTab can return to it.
    ''' </summary>
    Private previousTab As String
    ''' <summary>
    ''' The tab button or device link under the mouse, as found by findhover; a change triggers a
    ''' hover refresh.
    ''' </summary>
    Public hoverbutton As tabc
    ''' <summary>
    ''' Set when any XML node fails in process; load then opens the Hardware Manager unless told to
    ''' ignore it.
    ''' </summary>
    Private prob As Boolean
    Public tabL As Dictionary(Of String, tabc) 'the list of all tab objects
    Public families As Dictionary(Of String, List(Of blockC)) 'this is a list of all blocks that are merged(same class but different number of connections
    Public curblocks As List(Of blockC) 'the current blocks shown on screen - it is a duplicate but sorted by subsec 
    ''' <summary>
    ''' Required objects keyed by name; makeBlock rejects a block whose req list names a key missing
    ''' here.
    ''' </summary>
    Public objL As Dictionary(Of String, objC)
    Public enumD As Dictionary(Of String, enumc)
    Private dom As XmlDocument 'dom used to load in xml
    Public log As List(Of String)
    Public buttonL As List(Of tabc) 'just those tabs that have a corresponding button 
    ''' <summary>
    ''' The device link, drawn like a tab button; its name is set through devl and is compared
    ''' against tab names in setmode.
    ''' </summary>
    Private mtab As tabc

    Sub New()
        tabL = New Dictionary(Of String, tabc)
        families = New Dictionary(Of String, List(Of blockC))
        curblocks = New List(Of blockC)
        objL = New Dictionary(Of String, objC)
        enumD = New Dictionary(Of String, enumc)
        log = New List(Of String)
        buttonL = New List(Of tabc)
        mtab = New tabc("", "", Color.Gray)
    End Sub

    Sub devl(s As String)
        Me.mtab.name = s
    End Sub

    ''' <summary>
    ''' The device link: the device's name in the strip above the tab buttons. Clicking it opens
    ''' the Hardware Manager (findhover, setmode).
    ''' </summary>
    Sub drawdevl(ByVal g As Graphics)
        ' Spans the library width minus a 5 pixel margin and the height of the top strip, above
        ' the tab buttons.
        mtab.rect = New Rectangle(0, 0, libx - 5, drawC.ty)
        ' sel 0 draws the outlined, unselected style.
        drawbutton(g, mtab, 0)
    End Sub

    ''' <summary>
    ''' Returns the first block, in tab, section and list order, whose class matches exactly;
    ''' Nothing if there is none.
    ''' </summary>
    Function find(ByVal clas As String) As blockC
        For Each t As tabc In tabL.Values
            For Each ss As secC In t.secL.Values
                For Each l As blockC In ss.blkL
                    If l.l.clas = clas Then Return l
                Next
            Next
        Next
        Return Nothing
    End Function

    Function count(ByVal lev As Integer) As Integer
        Dim g As Integer
        Dim t As tabc
        Dim sec As secC
        Dim bl As blockC
        For Each t In tabL.Values
            For Each sec In t.secL.Values
                For Each bl In sec.blkL
                    ' Counts a block when its level is at most lev and its supports bitmask shares
                    ' at least one bit with d.id.
                    If bl.l.level <= lev AndAlso (bl.l.supports And d.id) > 0 Then g += 1
                Next
            Next
        Next
        Return g
    End Function
    Function makeobj(ByVal cc As importedFileC) As objC
        'the xml does not contain a <req> so make surrogate
        For Each kv As KeyValuePair(Of String, objC) In objL
            If kv.Value.file = cc.obj Then Return kv.Value
        Next
        Dim s As objC = New objC
        ' Include files get no name; only other imports are named after their object.
        If Not cc.include Then s.name = cc.obj
        s.file = Path.GetFileName(cc.abs_file)
        s.fullfile = cc.abs_file
        s.categ = cc.fileWoutExt
        ' The new object is returned but not added to objL.
        Return s
    End Function


    Function getfirsttab() As String
        ' Returns the first key the dictionary enumerates, or "" when there are no tabs; load uses
        ' it when the current tab no longer exists.
        For Each s As KeyValuePair(Of String, tabc) In tabL
            Return s.Key
        Next
        Return ""
    End Function
    Function istabempty(ByVal t As tabc) As Boolean
        For Each s As secC In t.secL.Values
            For Each b As blockC In s.blkL
                ' A tab counts as empty when every block in it is hidden, so addbuttons gives it
                ' no button.
                If Not b.hideFromLib Then Return False
            Next
        Next
        Return True
    End Function

    Sub updCallerBlocks()
        'remove all previous callerblocks
        globals.importL.updfunc = False
        globals.curhw.hwImportL.updfunc = False
        Dim b As blockC
        Dim [rem] As New List(Of blockC)
        Dim t As tabc
        Dim ts As secC
        Dim f As List(Of blockC)
        For Each t In tabL.Values
            For Each ts In t.secL.Values
                ' Removals are collected first and applied after the loop, because removing from
                ' blkL while enumerating it would throw.
                [rem].Clear()
                For Each b In ts.blkL
                    If b.iscaller Then [rem].Add(b)
                Next
                For Each b In [rem]
                    ' Keeps blkD in step with blkL so a later definition of the same class is not
                    ' treated as a merge.
                    ts.blkD.Remove(b.l.clas)
                    log.Add("*Removed block:" & b.l.clas)
                    ts.blkL.Remove(b)
                Next
            Next
        Next

        f = New List(Of blockC)
        For Each i As importedFuncC In globals.importL.importedFunctionsL.Values
            ' Each imported function's caller block goes into the main ("") section of its own
            ' tab; that tab and section must exist or the lookup throws.
            tabL(i.tab).secL("").blkL.Add(i.caller)
        Next
        For Each b In globals.importL.localCallerL
            f.Add(b)
        Next
        'sort all the localcallers alphabetically
        f.Sort(AddressOf blksort)
        ' Local callers always go to the main section of the "functions" tab, after the imported
        ' callers already added there; they are not recorded in blkD.
        tabL("functions").secL("").blkL.AddRange(f)
        ' Repositions the current tab so the new caller blocks appear at once.
        updatePos()
    End Sub
    Function blksort(ByVal a As blockC, ByVal b As blockC) As Integer
        ' Orders blocks by nameArg with String.CompareTo, which is culture-sensitive.
        Return a.nameArg.CompareTo(b.nameArg)
    End Function
    Sub drawbutton(ByVal g As Graphics, ByVal b As tabc, ByVal sel As Integer)
        ' sel above 0 draws a filled button; ba(sel) gives white text for 1 and light blue for 2
        ' or 3.
        If sel > 0 Then
            Using sb As New SolidBrush(b.col)
                g.FillRectangle(sb, b.rect)
            End Using
            Dim ba As Brush() = New Brush() {Brushes.LightBlue, Brushes.White, Brushes.LightBlue, Brushes.LightBlue}

            g.DrawString(b.name, bfont, ba(sel), b.rect.X + b.rect.Width \ 2, b.rect.Y, extd.centeredtext)
        Else
            Dim bb As Brush = New SolidBrush(b.col)
            Using pn As New Pen(b.col)
                g.DrawRectangle(pn, b.rect)
                ' Draws the outline plus a line along the bottom edge; the two 5 pixel bars below
                ' thicken the sides.
                g.DrawRectangle(pn, b.rect.X, b.rect.Bottom - 2, b.rect.Width, 1)
            End Using
            g.FillRectangle(bb, b.rect.X, b.rect.Y, 5, b.rect.Height)
            g.FillRectangle(bb, b.rect.Right - 5, b.rect.Y, 5, b.rect.Height)
            g.DrawString(b.name, bfont, Brushes.Black, b.rect.X + b.rect.Width \ 2, b.rect.Y, extd.centeredtext)
            bb.Dispose()

        End If
    End Sub
    Function findhover(ByVal p As Point) As blockC

        Dim h As tabc = Nothing
        ' The device link is tested first and the tab buttons after it, so if two rectangles
        ' overlap the last matching button wins.
        If mtab.rect.Contains(p) Then h = mtab
        For Each tt As tabc In buttonL
            If tt.rect.Contains(p) Then h = tt
        Next

        ' Refreshes only when the hovered button changes, not on every mouse move.
        If h IsNot hoverbutton Then
            hoverbutton = h
            sheet.dorefresh("hover", False)
        End If
        If h Is Nothing Then
            ' Points right of the library column never hit a block.
            If p.X > libx Then Return Nothing
            For Each b As blockC In mlib.curblocks
                ' Searches curblocks in order, so the grouped family blocks that updateSec puts at
                ' the front are found first; blocks flagged rmFromLib are skipped.
                If b.contains(p.X, p.Y) And Not b.rmFromLib Then Return b
            Next
        Else
            ' A hovered button returns the tab's placeholder block rather than a library block.
            Return h.block
        End If
        Return Nothing
    End Function

    Function addbuttons() As Boolean
        Dim t As Boolean
        buttonL.Clear()
        Dim w As Integer
        Dim num As Integer = -1 'the number of buttons
        ' Example: libx 300 gives 4 buttons per row, each 75 wide and drawn 70 wide.
        Dim perrow As Integer = libx \ 70 ' number of buttons per row
        w = libx \ perrow 'width of a button
        Dim row As Integer

        For Each t1 As KeyValuePair(Of String, tabc) In tabL
            'make sure that this tab is not empty before adding it
            If istabempty(t1.Value) Then
            Else
                If t1.Key = curTab Then t = True
                num += 1
                ' num starts at -1 so the first button gets column 0; reaching perrow wraps to
                ' column 0 of the next row.
                If num = perrow Then num = 0 : row += 1 ' next row down
                With t1.Value
                    .rect.X = num * w
                    ' Buttons sit 2 pixels below the device strip, with rows 22 pixels apart and
                    ' each button 20 high.
                    .rect.Y = drawC.ty + 2 + row * 22
                    .rect.Width = w - 5
                    .rect.Height = 20
                End With
                buttonL.Add(t1.Value)
            End If
        Next
        ' liby is where blocks start: one 22 pixel band per button row, below the strip, plus 5.
        ' Example: two rows with ty 20 gives 69.
        liby = (1 + row) * 22 + drawC.ty + 5
        mm.libScroll.Top = liby + 5
        mm.libScroll.Height = mm.mainedit.Height - liby - 22
        ' True only if curTab is still among the tabs given a button, so load can keep the current
        ' tab.
        Return t
    End Function
    Sub updatePos()
        ' curTab must be a key in tabL, or this lookup throws.
        Dim t As tabc = tabL(curTab)
        ' Blocks start at x 32 and y liby, so addbuttons must have run first.
        Dim l As Point = New Point(32, liby)
        Dim ly As blockC = Nothing
        curblocks.Clear()
        files.hadtab = False
        For Each s As KeyValuePair(Of String, secC) In t.secL
            'update all sections except the main one 
            If s.Key <> "" Then updateSec(ly, l, s.Value)
        Next

        ' The main section is drawn 14 pixels further left, at x 18.
        l.X = l.X - 14

        ' files.hadtab is reset before each pass so spacing does not carry over from the named
        ' sections.
        files.hadtab = False
        updateSec(ly, l, t.secL(""))
    End Sub
    ''' <summary>
    ''' p is passed ByRef so the y position carries on into the next section; bl ends up as the last
    ''' block placed.
    ''' </summary>
    Sub updateSec(ByRef bl As blockC, ByRef p As Point, ByVal sec As secC)
        Dim col1 As Boolean
        Dim ly As blockC = Nothing
        Dim lastfam As String = ""
        sec.top = p.Y
        For Each ly In sec.blkL
            'don't add blocks that are being removed from the library
            If ly.hideFromLib Then
                Continue For
            End If
            ' Blocks whose family starts with "-" are never shown in the library.
            If ly.l.family > "" AndAlso ly.l.family(0) = "-" Then Continue For


            ' Shape 3 gets a 10 pixel gap above it; a shape 2 or 4 block after a shape 3 or 0
            ' block gets 5 pixels.
            If ly.shape = 3 Then p.Y += 10
            If files.hadtab AndAlso (ly.shape = 2 Or ly.shape = 4) Then p.Y += 5

            files.hadtab = ly.shape = 3 Or ly.shape = 0

            ly.loc = p

            bl = ly
            ' Each block advances y by its top height, capped at 250 so one tall block cannot push
            ' the rest far down.
            p.Y += Math.Min(ly.bTopHeight, 250)


            col1 = False
            Select Case ly.l.family
                Case ""
                    lastfam = ""
                Case Else
                    ' A family starting with "+" starts a group named by the rest; a later block
                    ' with the same family then joins that group. Example: "+io" followed by "io"
                    ' makes the second block indented.
                    Select Case ly.l.family(0)
                        Case "+"c
                            col1 = False
                            lastfam = ly.l.family.Substring(1)
                        Case Else
                            col1 = ly.l.family = lastfam
                            lastfam = ly.l.family
                    End Select
            End Select

            If col1 Then
                ly.by -= 4
                ly.bx += 15
                ' An indented group member moves 15 right and 4 up, and the next block moves up 6,
                ' so the group packs tightly.
                p.Y -= 6
                ly.showRectInLib = True
                ' Group members go to the front of curblocks so hit-testing checks them before the
                ' others.
                curblocks.Insert(0, ly)
            Else
                curblocks.Add(ly)
            End If

        Next

        ' A section that placed nothing is not visible; hgt is its drawn height less a 2 pixel
        ' gap.
        sec.visible = p.Y > sec.top
        sec.hgt = p.Y - sec.top - 2

    End Sub

    Sub goPreviousTab()
        setmode(previousTab)
    End Sub
    Public Class tabc
        Public help As String
        Public name As String
        Public col As Color
        Public block As blockC
        Public secL As Dictionary(Of String, secC)
        Public rect As Rectangle = New Rectangle
        Sub New(ByVal _n As String, ByVal _help As String, ByVal _color As Color)
            Me.secL = New Dictionary(Of String, secC)
            Me.name = _n
            ' The help text defaults to the tab name when none is given.
            Me.help = If(_help > "", _help, Me.name)
            Me.col = _color
            ' Placeholder block that findhover returns when this tab's button is hovered.
            Me.block = New blockC(-1)
        End Sub
    End Class
    Public Class secC
        Public blkL As List(Of blockC)
        ''' <summary>
        ''' Classes already defined in this section; process uses it to decide between adding a
        ''' block and merging one.
        ''' </summary>
        Public blkD As Dictionary(Of String, Boolean)
        ''' <summary>
        ''' Set by updateSec: y where the section's blocks start and how tall they are.
        ''' </summary>
        Public top, hgt As Integer  'begining and bottom of visible blocks
        Public visible As Boolean
        Public name As String
        Sub New(ByVal _n As String)
            Me.blkL = New List(Of blockC)
            Me.blkD = New Dictionary(Of String, Boolean)
            Me.name = _n
        End Sub
        Function findblock(ByVal c As String) As blockC
            For Each b As blockC In blkL
                If b.l.clas = c Then Return b
            Next
            Return Nothing
        End Function
    End Class


    Function addTab(ByVal _name As String, ByVal _help As String, ByVal _color As Color) As tabc
        Dim s As tabc = Nothing
        ' Returns the existing tab unchanged, so a later definition cannot change its help text or
        ' colour.
        If tabL.TryGetValue(_name, s) Then Return s
        s = New tabc(_name, _help, _color)
        tabL(_name) = s
        Return s
    End Function
    Function addSec(ByVal _tab As tabc, ByVal _name As String) As secC
        Dim s As secC = Nothing
        ' Sections are created once per name and reused by later definitions.
        If _tab.secL.TryGetValue(_name, s) Then Return s
        s = New secC(_name)
        _tab.secL(_name) = s
        Return s
    End Function
    Function findtab(ByVal f As blockC) As blockC
        For Each t As KeyValuePair(Of String, tabc) In Me.tabL
            For Each sc As secC In t.Value.secL.Values
                For Each l As blockC In sc.blkL
                    ' Switches to the tab of the first block in the same family and scrolls to it;
                    ' Nothing if none is found.
                    If f.issamefamily(l) Then
                        setmode(t.Key)
                        SCROLLTO(l)
                        Return l
                    End If
                Next
            Next
        Next
        Return Nothing
    End Function
    Function makeclass(ByVal l As blockC) As String

        For Each t As KeyValuePair(Of String, tabc) In Me.tabL
            For Each sec As KeyValuePair(Of String, secC) In t.Value.secL
                For Each b As blockC In sec.Value.blkL
                    ' Matches on the same libinfo object, not on its class name, and gives
                    ' "tab:section:nameArg", the same form process uses for a missing class.
                    If b.l Is l.l Then
                        Return String.Format("{0}:{1}:{2}", t.Key, sec.Key, b.nameArg)
                    End If
                Next
            Next
        Next
        Return Nothing

    End Function

    Function class2blk(ByVal c As String) As blockC.libinfoC
        For Each t As KeyValuePair(Of String, tabc) In Me.tabL
            For Each sc As secC In t.Value.secL.Values
                For Each b As blockC In sc.blkL
                    If b.l.clas = c Then Return b.l
                Next
            Next
        Next
        Return Nothing
    End Function
    Sub SCROLLTO(ByVal F As blockC)
        mm.libScroll.Value = 0
        ' Scrolls only when the block's lower part would fall below the clip. Example: by 500 and
        ' clip bottom 400 give a scroll value of 125.
        If F.by + 20 > drw.libclip.Bottom Then
            mm.libScroll.Value = F.by + 25 - drw.libclip.Bottom
        End If
    End Sub
    Sub setmode(ByVal t As String)
        ' Choosing the device link opens the Hardware Manager instead of switching tab.
        If t = mtab.name Then 'we are reopening the hw manager tab
            Me.hoverbutton = Nothing
            mm.doCmd("Hardware Manager")
            Return
        End If
        unfocusTxt()
        If previousTab <> curTab Then
            ' Remembers the tab being left for goPreviousTab.
            previousTab = curTab
        End If
        curTab = t
        ' The scroll resets before updatePos so the new tab is shown from its top.
        mm.libScroll.Value = 0
        Me.updatePos()
        sheet.resizescrollbars()
        sheet.doUrefresh("library")
    End Sub

    Function find(ByVal p As Point, ByRef b As blockC) As Boolean
        ' The ByRef parameter is itself the loop variable, so on a hit b already holds the block;
        ' otherwise it is cleared.
        For Each b In curblocks
            If b.rmFromLib Then Continue For
            If b.contains(p.X, p.Y) Then Return True
        Next
        b = Nothing
        Return False
    End Function


    Sub load(ByVal ignoreBug As Boolean)
        Dim dom As New XmlDocument()
        Dim nodes As XmlNodeList
        Dim xmlfl As New List(Of String)
        ' All library state is cleared before loading, so repeated loads start empty.
        tabL.Clear()
        families.Clear()
        name2blk.clear()
        log.Clear()
        objL.Clear()

        enumD.Clear()

        curhw.filedated.Clear()
        Me.prob = False

        Dim f As String = pcmb(extd.appdir, "cmd.xml")
        xmlfl.Add(f)
        xmlfl.Add(pcmb(extd.appdir, "custom.xml"))
        ' Files load in order: cmd.xml, then custom.xml, then any extra files; later files can
        ' override or remove what earlier ones defined.
        xmlfl.AddRange(addxml)

        For Each hwf As String In xmlfl
            Try
                If Not File.Exists(hwf) Then
                    ' Missing files are skipped without any message.
                    Continue For
                End If
                dom.Load(hwf)
            Catch e As Exception
                extd.errmsg(e, "Problem with XML in:" & hwf, "")
            End Try
            ' Records each file's write time in the hardware's filedated table.
            curhw.filedated(hwf) = File.GetLastWriteTime(hwf)
            nodes = dom.GetElementsByTagName("blocks")
            log.Add("---processing file:" & hwf & "---")
            ' Only the first <blocks> element of each file is processed.
            If nodes.Count > 0 Then process(Nothing, CType(nodes.Item(0), XmlElement), Nothing, Nothing, Color.Blue)
        Next
        'do processing of specific hardware imports
        log.Add("---processing file:" & curhw.name & "---")
        ' Hardware-specific blocks are processed last, after all XML files.
        process(Nothing, curhw.customblks, Nothing, Nothing, Color.Blue)

        curhw.hwImportL.clear()
        curhw.doimport("")

        Dim t As Boolean = mlib.addbuttons()
        ' Keeps the current tab if it still has a button, otherwise falls back to the first tab.
        Me.setmode(If(t, curTab, getfirsttab()))

        importL.checkfunctions = True
        importL.updfunc = True
        ' Any node that failed during loading opens the Hardware Manager unless ignoreBug is set.
        If prob And Not ignoreBug Then mm.doCmd("Hardware Manager")
    End Sub
    Private Function htmlify(ByVal s As String) As String
        ' Escapes only angle brackets, enough for the signature text shown in the help table.
        Return s.Replace("<", "&lt;").Replace(">", "&gt;")
    End Function
    Sub removeBlock(ByVal c As String)
        Dim b As blockC
        Dim [rem] As New List(Of blockC)
        For Each t As tabc In tabL.Values
            For Each ts As secC In t.secL.Values
                [rem].Clear()
                For Each b In ts.blkL
                    ' Matches by prefix, so "led" removes both "led" and "ledbar" from every
                    ' section.
                    If b.l.clas.StartsWith(c) Then [rem].Add(b)
                Next
                For Each b In [rem]
                    ts.blkD.Remove(b.l.clas)
                    log.Add("*Removed block:" & b.l.clas)
                    ts.blkL.Remove(b)
                Next
            Next
        Next
    End Sub
    Sub writehelp(ByVal o As StreamWriter, ByVal ln As String)
        Dim s, lines2, s2, b As String
        Dim lines, lines3 As New List(Of String)

        o.WriteLine(String.Format("<h2>Block Reference:{0}</h2>", ln))
        For Each t As KeyValuePair(Of String, tabc) In mlib.tabL
            lines.Add(String.Format("<a href=#{0}>{1}</a>", t.Key, t.Key.ToUpper))
        Next
        ' Writes an index line of links to each tab's anchor, separated by " | ".
        o.WriteLine(joinc(lines, " | "))
        lines.Clear()

        o.WriteLine("<p><table border=1><tr><td>Tab</td><td>Section</td><td>Name</td><td>Detail</td></tr><tr>")
        s2 = ""
        lines2 = ""
        b = ""
        For Each t As KeyValuePair(Of String, tabc) In tabL
            Dim c As Integer = 0
            For Each sec As KeyValuePair(Of String, secC) In t.Value.secL
                For Each bl As blockC In sec.Value.blkL
                    ' getdetail fills lines2, b and s2 by reference; s2 becomes the escaped name
                    ' cell and b the detail text.
                    bl.getdetail(lines2, b, s2)
                    lines.Add(String.Format("<td valign=top ><a name={0}>{1}</a></td><td valign=top>{2}<br>{3}</td></tr><tr>", bl.l.clas, htmlify(s2), bl.help, b.Replace(vbCrLf, "<br>" & vbCrLf)))
                Next
                If lines.Count <> 0 Then
                    ' Each section cell spans all of its block rows.
                    lines3.Add(String.Format("<td valign=top rowspan={0}>{1}</td>", lines.Count, sec.Key))
                    c += 1 'columns added to second row
                    lines3.AddRange(lines)
                    lines.Clear()
                End If
            Next
            ' The tab cell's rowspan counts only block rows. Section cells do not start rows, so
            ' their count c is subtracted. Example: sections of 3 and 2 blocks give 7 entries, c
            ' 2, rowspan 5.
            o.Write("<td valign=top rowspan={0} BGCOLOR={2}><a name={1}><font color=white>{1}</font></a></td>", lines3.Count - c, t.Key, System.Drawing.ColorTranslator.ToHtml(t.Value.col))
            For Each s In lines3
                o.WriteLine(s)
            Next
            lines3.Clear()
        Next
        o.Write("</tr></table>")
        ' The writer is closed here, so callers must not use it afterwards.
        o.Close()
    End Sub
    Function getElem(ByVal tab As XmlElement, ByVal s As String) As String
        Dim v As String = tab.GetAttribute(s)
        ' GetAttribute returns "" for a missing attribute, so absent and empty both throw; process
        ' catches this and logs it.
        If v = "" Then Throw New Exception("Attribute:" & s & " must be defined for node:" & tab.Name)
        Return v
    End Function

    ''' <summary>
    ''' Walks the XML depth-first. tab, sec and cs are passed by value, so a tab or nodes element
    ''' changes them only for its own children. Returns True when a skip element was met below.
    ''' </summary>
    Function process(ByVal ob As objC, ByVal node As XmlElement, ByVal tab As tabc, ByVal sec As secC, ByVal cs As Color) As Boolean
        Dim bl As blockC
        Dim b As String = ""
        Dim hadtab As Boolean
        If node Is Nothing Then Return False

        Try
            Select Case node.Name
                Case "blocks"
                Case "remove"
                    If node.HasAttribute("path") Then
                        ' path "io" removes a whole tab; "io.leds" removes one section, and that
                        ' tab must exist.
                        Dim s() As String = getElem(node, "path").Split(New Char() {"."c})
                        If s.Length() = 1 Then
                            log.Add("*Removed tab:" & s(0))
                            tabL.Remove(s(0))
                        Else
                            log.Add("*Removed section:" & s(1) & " from:" & s(0))
                            tabL(s(0)).secL.Remove(s(1))
                        End If
                    ElseIf node.HasAttribute("class") Then
                        removeBlock(getElem(node, "class"))
                    Else
                        Throw New Exception("remove item must specify <path> or <class>")
                    End If
                    Return False

                Case "enum"
                    b = getElem(node, "name")
                    Dim e1 As enumc
                    If enumD.ContainsKey(b) Then
                        log.Add("*Replaced enum:" & b)
                        e1 = enumD(b)
                    Else
                        log.Add("  +enum:" & b)
                        e1 = New enumc
                        enumD(b) = e1
                    End If

                    e1(Me.dom) = node
                    Return False

                Case "req", "file"
                    'requires one of these files ie. erl , python or category for filters
                    Dim lb As objC = New objC()
                    b = getElem(node, "name")
                    lb(Me.dom) = node
                    ' A definition without a file takes the caller's object, when one is given,
                    ' and applies the node to it.
                    If lb.file = "" And Not ob Is Nothing Then lb = ob : lb(Me.dom) = node
                    objL(b) = lb
                    log.Add("  +object" & b)
                    Return False

                Case "tab"
                    ' The colour comes from a colour name; tab colours are fixed the first time
                    ' the tab is created.
                    cs = Color.FromName(node.GetAttribute("color"))
                    b = getElem(node, "name")
                    tab = Me.addTab(b, node.GetAttribute("help"), cs)
                    ' Every tab gets its main ("") section, so blocks outside any nodes element
                    ' have somewhere to go.
                    sec = Me.addSec(tab, "")
                    log.Add("  +tab:" & b)
                Case "nodes"
                    b = getElem(node, "name")
                    log.Add("  +section:" & b)
                    sec = Me.addSec(tab, b)

                Case "skip"
                    ' Returning True stops nothing here; it only marks the parent's result.
                    Return True

                Case "node", "block"

                    b = node.GetAttribute("class")
                    ' class takes precedence over name as the block's key.
                    If b = "" Then b = getElem(node, "name")
                    If node.HasAttribute("tab") Then
                        'the block definition is overriding the tab
                        Dim s() As String = node.GetAttribute("tab").Split(New Char() {"."c})
                        tab = Me.addTab(s(0), "", cs)
                        sec = Me.addSec(tab, "")
                        If s.Length() = 2 Then sec = Me.addSec(tab, s(1))
                        cs = tab.col
                    End If
                    bl = Nothing
                    If Not sec Is Nothing AndAlso sec.blkD.ContainsKey(b) Then
                        'block has already been defined
                        bl = sec.findblock(b)
                    End If
                    If Not bl Is Nothing Then
                        'a merge of this block is required
                        Dim lastlev As Integer = bl.l.level
                        Dim nlev As Integer = vali(node.GetAttribute("level"))
                        ' Merge rules: a new level above the current one, but not above ulevel,
                        ' replaces it. Example: existing 1, new 2, ulevel 3 hides the old block
                        ' and adds the new one.
                        If nlev <= ulevel And nlev > lastlev Then
                            'this is a higher level so remove the last one
                            Dim oldbl As blockC = bl
                            bl = New blockC(-1)
                            If Not makeBlock(bl, b, cs, node, Me.dom) Then
                                oldbl.hideFromLib = True
                                'make up new block
                                GoTo add
                            Else
                                Return False
                            End If
                        Else
                            ' Any other redefinition is still added, but hidden from the library.
                            bl = New blockC(-1)
                            If Not makeBlock(bl, b, cs, node, Me.dom) Then
                                bl.hideFromLib = True
                            Else
                                Return False
                            End If
                        End If
                    Else
                        bl = New blockC(-1)
                        ' makeBlock returns True on failure, so a block with a missing required
                        ' object is dropped.
                        If makeBlock(bl, b, cs, node, Me.dom) Then Return False
                        log.Add("  +block:" & b)
                    End If
add:
                    ' Blocks reached outside any tab or section are built but not stored in a
                    ' section.
                    If Not sec Is Nothing Then
                        sec.blkD(b) = True
                        sec.blkL.Add(bl)
                    End If
                    If bl.code.StartsWith("_qsb.pressed") Then bl.code = bl.code
                    ' The category shows "tab.section: " or just "tab: " for the main section.
                    If Not sec Is Nothing Then bl.l.cat = If(sec.name > "" AndAlso sec.name <> "", String.Format("{0}.{1}: ", tab.name, sec.name), tab.name & ": ")
                    If bl.l.clas = "" Then
                        ' A block without a class gets "tab:section:nameArg".
                        bl.l.clas = String.Format("{0}:{1}:{2}", tab.name, sec.name, bl.nameArg)
                    End If
                    Return False
                Case Else

            End Select
            ' Only tab, nodes, blocks and unknown elements reach here; the other cases return
            ' early.
            For Each ch As XmlElement In node.ChildNodes
                If process(ob, ch, tab, sec, cs) Then hadtab = True
            Next
            Return hadtab

        Catch e As Exception
            'if a command doesn't work it is most likely version mismatch
            log.Add("***Had problem with:" & b & ":" & e.Message)
            prob = True
        End Try
        Return hadtab
    End Function
    ''' <summary>
    ''' Returns True when the block cannot be used and False on success; b is ByRef because it may
    ''' be replaced by a clone.
    ''' </summary>
    Private Function makeBlock(ByRef b As blockC, ByVal name As String, ByVal cs As Color, ByVal cmd As XmlElement, ByVal dom As XmlDocument, Optional ByVal skiplink As Boolean = False) As Boolean
        'this makes the proper block from the xml node given
        If b Is Nothing Then b = New blockC(-1)
        b.islib = True
        b.l = New blockC.libinfoC
        b.l.level = vali(cmd.GetAttribute("level"))
        b.l.setcolor(cs)


        ' Applies the XML node to the block; req, nkids, gfamily and code used below are read
        ' after this.
        b(True, dom, True, False) = cmd


        If b.l.req > "" Then
            For Each rr As String In b.l.req.Split(New Char() {","c})
                ' "_move" is always allowed as a requirement; any other name must already be in
                ' objL, so req and file definitions must come earlier in the XML.
                If Not Me.objL.ContainsKey(rr) AndAlso rr <> "_move" Then
                    log.Add("* required object <" & rr & "> missing for:" & name)
                    Return True
                End If
            Next
        End If

        ' VB array bounds are upper indices: nkids+1 child slots and nkids+2 entries for heights
        ' and widths.
        b.nB = New blockC(b.nkids) {}
        b.childy = New Integer(b.nkids + 1) {}
        b.childw = New Integer(b.nkids + 1) {}
        Dim s As String = b.gfamily
        If s > "" Then 'this block can be used to form other connected blocks
            If families.ContainsKey(s) Then
                families(s).Add(b)
            Else
                families(s) = New List(Of blockC)
                families(s).Add(b)
                ' The first block of a family is stored in the family list, and the caller gets a
                ' clone; later members are stored as they are.
                b = DirectCast(b.Clone(), blockC)
            End If
        End If
        b.calculatemapped()
        If skiplink Then Return False
        ' Registers the block under its old name, when it has one, and its code, unless skiplink
        ' is set.
        If b.l.old > "" Then name2blk.add(b.l.old, b)
        name2blk.add(b.code, b)
        Return False
    End Function

End Class
