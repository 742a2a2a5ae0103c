' Loads program files into the block editor and writes editor state back out as XML, images,
' archives and binary data. load12b is the main entry: it reads a file's lines and hands XML files
' (first line "<stacks>") to loadxml. Otherwise it reads header markers for hardware and web
' settings and fills shared tables through readvars and readifs. It then collects import and pub
' lines into importL and passes the lines to the ".spin" file handler. cg2Xml with startAdd turns
' a code generator's states, constants, imports, variables, arrays and block stacks into XML. The
' doconvert Function stores the paths in the module fields newfn and oldfn that its dialog
' callback, the doconvert Sub, later reads, so the Function must run first.
Imports System
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports VPEdit
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Collections
Imports vpwidget
Imports vpwidget.globals
Imports vplib.Globals
Imports GUIBase
Imports Microsoft.win32
Imports VPEdit.TextEditor

Module files
    Public hadtab As Boolean

    ''' <summary>
    ''' Every non-empty line of the file becomes a lowercased key in reservedD set to True. Empty
    ''' lines fail the `&gt; ""` test and are skipped, and a repeated word just sets the same key
    ''' again.
    ''' </summary>
    Public Sub loadReserved(ByVal f As String)
        Dim sL = File.ReadAllLines(f)
        Dim s As String

        For Each s In sL
            If s > "" Then
                reservedD(s.ToLower) = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Three-state scan. State 0 waits for a line whose trimmed text starts with "repeat". State 1
    ''' looks for an indented "if" and keeps its condition. State 2 takes the next line's text and
    ''' maps it to that condition in mapifspubs, then returns to state 1. For example "repeat", "
    ''' if ina[3]", "    blink" gives mapifspubs("blink") = "ina[3]". The scan ends at the first
    ''' later line starting with "pub" in any case.
    ''' </summary>
    Sub readifs(ByVal sA() As String)
        'if
        'something
        'pub blah(params)
        'if var
        'if expression
        Dim st = 0
        Dim curIf As String = "problem with if"
        Dim m As Match
        Dim s1 As String
        For Each s In sA
            If st = 0 Then
                'looking for first "repeat"
                If s.Trim.StartsWith("repeat") Then
                    st = 1
                End If
            Else
                If s.Trim.ToLower.StartsWith("pub") Then
                    Exit Sub
                End If
                If st = 1 Then
                    'looking for if
                    m = Regex.Match(s, "\s+if(.+)")
                    If m.Success Then
                        st = 2
                        curIf = m.Groups(1).Value.Trim
                    End If
                ElseIf st = 2 Then
                    ' The next line is consumed whether or not it matches, so a condition applies
                    ' to only the one line that follows it.
                    m = Regex.Match(s, "\s+(.+)")
                    st = 1
                    If m.Success Then
                        s1 = m.Groups(1).Value
                        mapifspubs(s1) = curIf
                    End If

                End If
            End If

        Next


    End Sub
    ''' <summary>
    ''' After the first line starting with "var" (any case), each indented line is tried against
    ''' three patterns in order: commented array, plain array, commented scalar. Arrays must be
    ''' tried first because the scalar pattern would also match "long a[4] 'x". The plain-array
    ''' pattern would also match commented arrays. A scalar with no comment matches none of them and
    ''' is not recorded. Later names overwrite earlier ones in definedArrays and definedVars.
    ''' </summary>
    Sub readvars(ByVal sA() As String)
        Dim st = 0
        Dim m As Match
        Dim s1 As String
        Dim arr As arrayC
        Dim var As varc
        For Each s In sA
            ' Empty lines are skipped before s(0) is read, since indexing an empty string would
            ' throw.
            If s.Length = 0 Then
                Continue For
            End If
            If st = 0 Then
                If s.ToLower.StartsWith("var") Then
                    st = 1
                End If
            Else
                ' The first non-empty line that starts with neither a space nor a tab ends the var
                ' section.
                If (s(0) <> " ") And (s(0) <> Chr(9)) Then
                    Exit Sub
                End If
                'array "    long foo[4] 'comment
                m = Regex.Match(s, "(\s+)long (.+?)\[(.+)\]\s*'(.*)")
                If m.Success Then
                    s1 = m.Groups(2).Value

                    ' Names beginning with an underscore are left out of the tables.
                    If s1(0) = "_" Then
                        Continue For
                    End If
                    arr = New arrayC(s1, m.Groups(3).Value, m.Groups(4).Value, True)
                    definedArrays(arr.name) = arr
                Else
                    'array "    long foo[4] 
                    m = Regex.Match(s, "(\s+)long (.+?)\[(.+)\]")
                    If m.Success Then
                        s1 = m.Groups(2).Value

                        If s1(0) = "_" Then
                            Continue For
                        End If
                        arr = New arrayC(s1, m.Groups(3).Value, "", False)
                        definedArrays(arr.name) = arr
                    Else
                        'variable "    long foo 'comment
                        m = Regex.Match(s, "(\s+)long (.+?)\s*'(.*)")
                        If m.Success Then
                            s1 = m.Groups(2).Value

                            If s1(0) = "_" Then
                                Continue For
                            End If
                            var = New varc(s1, m.Groups(3).Value, True)
                            definedVars(var.name) = var

                        End If
                    End If

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each child element of the first "stacks" element is pasted onto the sheet as a block chain
    ''' at Point.Empty. The Boolean that pastechain returns is not used.
    ''' </summary>
    Sub loadxml(ByVal f As String)
        Dim doc As XmlDocument = New XmlDocument()
        doc.Load(f)

        Dim xm As XmlNode = doc.GetElementsByTagName("stacks")(0)


        With sheet

            For Each xe As XmlElement In xm.ChildNodes
                Console.Write("+" & xe.ToString)
                Dim b = .pastechain(False, Point.Empty, xe)
            Next
        End With

    End Sub

    ''' <summary>
    ''' readhw applies the hardware named in the header, and stopem stops the emulator first. revert
    ''' reloads into the current tab. inc treats the file as an include, and importDir is empty for
    ''' a main file. refr requests a sheet refresh at the end.
    ''' </summary>
    Public Sub load12b(ByVal readhw As Boolean, ByVal stopem As Boolean, ByVal fn As String, importDir As String, ByVal revert As Boolean, ByVal inc As Boolean, Optional refr As Boolean = True)
        Dim sA() As String
        If stopem Then
            emulatorglob.emu.stopc(True)
        End If
        If (fn = "\") Or (fn = "") Then
            Exit Sub
        End If
        Dim m As Match

        mm.updstat("Loaded file")
        Dim b As blockC

        Dim cwb As List(Of blockC) = New List(Of blockC)
        Dim doc As XmlDocument = New XmlDocument()

        ' A revert empties the current tab, deactivates every gui in blksgui and clears imports
        ' before re-reading the tab. The tab is left marked unchanged.
        If revert Then
            donew(True)
            curTab.init()
            For Each g As gui In New blksgui()
                g.deactivate()
            Next

            importL.clear()
            curTab.read()
            curTab.ischanged = False
        Else
            ' When a named tab already holds this file, loading just switches to that tab and
            ' returns without reading the file again.
            If (Not tmode) And (Not inc) Then
                For Each tab As tabC In tabL
                    If tab.named And tab.file = fn Then
                        tabC.switchto(tab)
                        If refr Then
                            sheet.doUrefresh("load12b")
                        End If
                        Exit Sub
                    End If
                Next
            End If
        End If

        ' fromfile stays True after a successful read and goes back to False only in the outer
        ' Catch.
        fromfile = True
        Try
            sA = File.ReadAllLines(fn)
            ' XML files return here, which also skips the new-tab check, code generation and
            ' refresh below.
            If sA(0) = "<stacks>" Then
                Call loadxml(fn)
                Exit Sub
            End If
            If Not (revert Or inc) Then
                ' A new tab is opened when the current one is missing, named, changed or already
                ' holds blocks. Otherwise the empty unnamed tab is reused.
                If (curTab Is Nothing) OrElse ((curTab.named) Or curTab.ischanged Or _blks.Count > 0) Then
                    tabC.createNewTab()
                End If
            End If
            ' The first line may carry "'**hardware=NAME**'", and it is applied only when readhw
            ' is set. The second line may carry "'**v=...**'" for web settings. A file with a
            ' single line throws on sA(1), and the outer Catch reports it as a read problem.
            m = Regex.Match(sA(0), "'\*\*hardware=(.+)\*\*'")
            If m.Success And readhw Then
                curhw = hardwarec.gethw(m.Groups(1).Value)
                curhw.switchhw()
            End If
            m = Regex.Match(sA(1), "'\*\*v=(.+)\*\*'")
            If m.Success Then
                curTab.web = New tabC.webc(m.Groups(1).Value, True)
            End If
            curTab._curhw = curhw
            ' Only a normal open ties the file to the tab. Reverts keep the existing binding, and
            ' includes never take it.
            If (Not inc) And (Not revert) Then
                curTab.setFile(fn, importDir)
            End If
            If Not inc Then
                pifo.read(sA)
            End If

            ' readvars and readifs fill definedVars, definedArrays and mapifspubs before the
            ' ".spin" handler loads the blocks below.
            readvars(sA)
            readifs(sA)
            Dim s As String
            Try

                ' For a main file, each "{import:x}" line is added with the flag True, and each
                ' "pub Name" line (any case, name not starting with "_") becomes a gray caller
                ' block in localCallerL. For example "PUB Main" adds caller "Main". An include
                ' only adds its imports, with the flag False.
                If Not inc Then
                    importL.clear()
                    For Each s In sA
                        m = Regex.Match(s, "{import:(.*)}")
                        If m.Success Then
                            importL(importDir, True) = m.Groups(1).Value
                        Else
                            m = Regex.Match(s, "^pub\s+(\w+)", RegexOptions.IgnoreCase)
                            If m.Success AndAlso Not (m.Groups(1).Value.StartsWith("_")) Then
                                b = New blockC(-1)
                                b.initcaller1(m.Groups(1).Value, "", Color.Gray)
                                importL.localCallerL.Add(b)
                            End If
                        End If
                    Next
                    importL.update(False, importDir)
                Else

                    For Each s In sA
                        m = Regex.Match(s, "{import:(.*)}")
                        If m.Success Then
                            importL(importDir, False) = m.Groups(1).Value
                        End If
                    Next

                End If

            Catch ex As Exception
            End Try

            importL.checkfunctions = True

            importL.updnoparams()
            currentLocals = Nothing
            ' The ".spin" handler receives the same line array and places the loaded code at x =
            ' libx on the sheet.
            With fhandlerD(".spin")
                .sA = sA
                .loadFile(New Point(libx, 0))
            End With

            importL.updcolor()

            ' The missing-block warning appears only for a main file. missingb is cleared after
            ' the report so the next load starts from zero. In the format string, {0} is the
            ' count, {1} the comma-joined names and {2} a line break.
            If (importDir = "") AndAlso (missingb.Count > 0) Then
                MessageBox2.Show(String.Format("Your current Library does not fully support this file. {0} blocks have been converted to comments.  Please change to the appropriate library and reload or continue if you know what you're doing.{2}Here's a list of the missing blocks:{1}", missingb.Count, vbCrLf & joinc(missingb, ","), vbCrLf))
                missingb.Clear()
            End If
        Catch ex As Exception
            ' Read errors are shown only for a main file, and includes fail silently.
            If importDir = "" Then
                MessageBox2.Show("Problem reading file:" & ex.Message)
            End If
            fromfile = False
        End Try

        ' Code generation, hardware setup and refresh run after both success and failure, but not
        ' after the early XML return.
        UIcodeGen.dir = importDir
        UIcodeGen.quickMakeCG()
        mlib.devl(curhw.name)
        If refr Then
            sheet.doUrefresh("load12b")
        End If

    End Sub


    ''' <summary>
    ''' Writes sections in a fixed order: states, cons, imports, variables, arrays, constant,
    ''' stacks. States are numbered from 0 in enumeration order, so states "idle","run" get values 0
    ''' and 1.
    ''' </summary>
    Sub cg2Xml(ByVal cg As codeGenC, ByVal rt As XmlElement, ByVal dom As XmlDocument, ByVal livedit As Boolean)
        Dim b As blockC

        Dim xe As XmlElement, s As String
        Dim xl = dom.CreateElement("states")


        Dim l = 0
        For Each s In cg.states
            xe = dom.CreateElement("state")
            xe.SetAttribute("name", s)
            xe.SetAttribute("value", l.ToString)
            xl.AppendChild(xe)
            l += 1
        Next
        rt.AppendChild(xl)

        xl = dom.CreateElement("cons")


        For Each s In cg.mhw.cons.Keys
            xe = dom.CreateElement("con")
            xe.SetAttribute("name", s)
            xe.SetAttribute("value", cg.mhw.cons(s))
            xl.AppendChild(xe)
        Next
        rt.AppendChild(xl)

        xl = dom.CreateElement("imports")
        Dim fl As importedFileC

        ' include="1" and direct-import="false" are written only when set, so readers must treat
        ' their absence as the other case. ImportNode with True makes a deep copy owned by dom, so
        ' the import's own XML node is left unchanged.
        For Each fl In importL.fileL

            xe = dom.CreateElement("import")
            xe.SetAttribute("file", fl.abs_file)
            xe.SetAttribute("name", fl.obj)
            xe.SetAttribute("declare", fl.declar)
            xe.SetAttribute("init", fl.ini)
            xe.SetAttribute("options", fl.options)
            If fl.include Then
                xe.SetAttribute("include", "1")
            End If
            If fl.bot Then
                xe.SetAttribute("direct-import", "false")
            End If
            If fl.xml IsNot Nothing Then
                xe.AppendChild(dom.ImportNode(fl.xml, True))
            End If
            xl.AppendChild(xe)
        Next
        rt.AppendChild(xl)
        xl = dom.CreateElement("variables")
        Dim var As varc
        ' Every name in varsAll is written. comment and type are added only when the name is in
        ' definedVars and the value is non-empty.
        For Each s In cg.varsAll
            xe = dom.CreateElement("variable")
            xe.SetAttribute("name", s)
            If definedVars.ContainsKey(s) Then
                var = definedVars(s)
                If var.comment > "" Then
                    xe.SetAttribute("comment", var.comment)
                End If
                If var.type > "" Then
                    xe.SetAttribute("type", var.type)
                End If

                var = Nothing
            End If

            xl.AppendChild(xe)
        Next
        rt.AppendChild(xl)


        xl = dom.CreateElement("arrays")
        Dim kvp As KeyValuePair(Of String, arrayC)
        Dim arr As arrayC
        For Each kvp In definedArrays
            ' Each array element is named after the array itself, so an array name that is not a
            ' valid XML name makes CreateElement throw.
            xe = dom.CreateElement(kvp.Key)
            xe.SetAttribute("name", kvp.Key)
            arr = kvp.Value
            If arr.comment > "" Then
                xe.SetAttribute("comment", arr.comment)
            End If
            If arr.type > "" Then
                xe.SetAttribute("type", arr.type)
            End If
            arr = Nothing
            xe.SetAttribute("elements", kvp.Value.max.ToString)
            xl.AppendChild(xe)
        Next
        rt.AppendChild(xl)
        xl = dom.CreateElement("constant")
        xe = dom.CreateElement("gfxmode")
        xe.SetAttribute("name", "gfxmode")
        ' gfxmode is "tv" when the "tv" flag is set and "vga" otherwise.
        xe.SetAttribute("value", If(getflag("tv"), "tv", "vga"))
        xl.AppendChild(xe)
        rt.AppendChild(xl)
        xl = dom.CreateElement("stacks")
        With cg
            ' Start blocks are written first, then every other block that has no previous block,
            ' so stacks keep that order in the file.
            For Each b In .mblks
                If b.l.clas = "block.start" Then
                    startAdd(b, xl, livedit, dom)
                End If
            Next

            For Each b In .mblks
                If (b.prevB Is Nothing) AndAlso (b.l.clas <> "block.start") Then
                    startAdd(b, xl, livedit, dom)
                End If
            Next
        End With
        rt.AppendChild(xl)

    End Sub

    ''' <summary>
    ''' Commented blocks are dropped. Blocks with a cgui or a non-empty startT become a "stack"
    ''' directly. Any other chain is wrapped in a "headless" node under child1, which copies the pos
    ''' of its first child. It is appended only if getXmlforkids produced something, so an empty
    ''' chain leaves no empty stack.
    ''' </summary>
    Private Sub startAdd(ByVal b As blockC, ByVal xe As XmlNode, ByVal livedit As Boolean, ByVal dom As XmlDocument)
        Dim xl, xk, xj As XmlElement
        With b
            If b.commented Then
                Exit Sub
            End If
            If b.cgui IsNot Nothing Then
                xl = dom.CreateElement("stack")
                b.getXmlforkids(xl, Nothing, dom, True, livedit)
                xe.AppendChild(xl)
                Exit Sub
            End If

            Select Case .l.startT
                Case Is > ""
                    xl = dom.CreateElement("stack")
                    b.getXmlforkids(xl, Nothing, dom, True, livedit)
                    xe.AppendChild(xl)
                    Exit Select
                Case Else
                    xk = dom.CreateElement("stack")
                    xl = dom.CreateElement("node")
                    xl.SetAttribute("class", "headless")
                    xj = dom.CreateElement("child1")
                    b.getXmlforkids(xj, Nothing, dom, True, livedit)
                    xl.AppendChild(xj)
                    xk.AppendChild(xl)
                    If xj.HasChildNodes Then
                        xl.SetAttribute("pos", DirectCast(xj.ChildNodes(0), XmlElement).GetAttribute("pos"))
                        xe.AppendChild(xk)
                    End If
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Depth-first walk that adds each node's Name in double quotes, a parent before its children.
    ''' A name already in the list is not added again, so shared entries appear once. For example
    ''' root "a" with child "b" gives "a" then "b", each quoted.
    ''' </summary>
    Sub addArchive(ByVal tn As Windows.Forms.TreeNode, ByVal flist As List(Of String))
        Dim s = """" & tn.Name & """"
        If Not flist.Contains(s) Then
            flist.Add(s)
        End If
        For Each tr As Windows.Forms.TreeNode In tn.Nodes
            addArchive(tr, flist)
        Next

    End Sub

    ''' <summary>
    ''' An empty name only builds the file list and returns "", with no archive made. Otherwise any
    ''' old archive is deleted and the archiver in the plugin directory is run hidden with "a -tzip"
    ''' and the quoted list, so relative names resolve against extd.appdir. Standard output is read
    ''' to the end before WaitForExit, which keeps a full output pipe from blocking the child
    ''' process. The path given is returned.
    ''' </summary>
    Public Function savezip(ByVal s As String) As String
        Dim fl As List(Of String) = New List(Of String)
        Dim out As String

        If (s = "") Then
            addArchive(extd.spinObject, fl)
        Else
            If File.Exists(s) Then
                File.Delete(s)
            End If
            addArchive(extd.spinObject, fl)
            Dim myProcess1 = New Process()

            myProcess1.StartInfo.FileName = pcmb(extd.plugindir, "bzr.exe")
            myProcess1.StartInfo.Arguments = String.Format("a -tzip ""{0}"" {1}", s, joinc(fl, " "))
            myProcess1.StartInfo.UseShellExecute = False
            myProcess1.StartInfo.WorkingDirectory = extd.appdir
            myProcess1.StartInfo.CreateNoWindow = True
            myProcess1.StartInfo.RedirectStandardOutput = True
            myProcess1.Start()
            out = myProcess1.StandardOutput.ReadToEnd
            myProcess1.WaitForExit()
            myProcess1.Dispose()

        End If
        Return s

    End Function

    ''' <summary>
    ''' Draws the whole sheet at scale into rb, sized from the origin to the far edges of the code.
    ''' It then copies the part between the near and far edges into sb. The near edge comes from
    ''' getCodeBoundaries' Width and Height, and the far edge from its X and Y. For example near
    ''' (100,50), far (400,250) and scale 2 give rb 800x500 and sb 600x400, with rb drawn at
    ''' (-200,-100). A scal of 0 means the "scale" setting is used.
    ''' </summary>
    Public Function getCodeImg(ByVal scal As Double, Optional ByVal idx As indexC = Nothing) As Bitmap

        ' Scrolling to the origin makes block coordinates match bitmap coordinates. doscroll at
        ' the end puts the view back.
        sheet.X = 0
        sheet.Y = 0
        Dim g As Graphics, sb As Bitmap, rb As Bitmap
        Dim rc = getCodeBoundaries()
        Dim rc2, rc3 As Rectangle
        Dim scale As Single = If(scal = 0, val(getstr("scale")), scal)
        Dim cy As Single

        rb = New Bitmap(CInt(Math.Max(1, rc.X * scale)), CInt(Math.Max(1, rc.Y * scale)))

        rc2 = New Rectangle(rc.Width, rc.Height, Math.Max(1, (rc.X - rc.Width) * scale), Math.Max(1, scale * (rc.Y - rc.Height)))

        sb = New Bitmap(rc2.Width, rc2.Height)

        g = Graphics.FromImage(rb)
        g.ScaleTransform(scale, scale)

        g.Clear(Color.White)
        drw.drawcode(g, Nothing, Nothing)
        drw.updateGui()
        ' With an index, idx.rect is set to the crop rectangle. When idx.f is non-empty, every
        ' block is tested with matches and the matching blocks are drawn paused.
        If idx IsNot Nothing Then
            idx.rect = rc2
            If idx.f > "" Then
                For Each b In _blks
                    b.matches(idx)
                Next
                For Each b In idx.match
                    b.drawPaused(g)
                Next
            End If
        End If
        rc3 = New Rectangle(0, 0, rb.Width, rb.Height)
        For Each ig As gui In New blksgui
            drw.drawGuiBlocks(g, ig)
        Next
        For Each c As Control In sheet.Controls
            If TypeOf (c) Is TextEditorControl Then
                ' Each text editor is printed at its own location. Saving and restoring the
                ' graphics state keeps the translate from shifting the next control.
                Dim gs = g.Save()
                g.TranslateTransform(c.Location.X, c.Location.Y)
                cy = 0
                DirectCast(c, TextEditorControl).PrintToGraph(g, rc3, cy, True)
                g.Restore(gs)
            End If
        Next

        g.Dispose()
        g = Graphics.FromImage(sb)
        g.DrawImage(rb, -rc.Width * scale, -rc.Height * scale)
        g.Dispose()
        rb.Dispose()
        sheet.doscroll()
        Return sb

    End Function
    ''' <summary>
    ''' The Rectangle fields are reused: X and Y hold the far right and bottom edges, Width and
    ''' Height hold the near left and top edges. The far edges start at 0 and the near edges at
    ''' 1000, so the near corner is never beyond 1000. Only shown blocks count.
    ''' </summary>
    Public Function getCodeBoundaries() As Rectangle
        Dim rc As Rectangle = New Rectangle(0, 0, 1000, 1000)

        If (_blks IsNot Nothing) AndAlso (_blks.Count > 0) Then
            For Each bl1 In _blks
                With bl1
                    If Not .shown Then
                        Continue For
                    End If
                    If .by + .bLength > rc.Y Then
                        rc.Y = .by + .bLength
                    End If
                    If .bx + .bWidth > rc.X Then
                        rc.X = .bx + .bWidth
                    End If
                    If .by < rc.Height Then
                        rc.Height = .by
                    End If
                    If .bx < rc.Width Then
                        rc.Width = .bx
                    End If
                End With
            Next
            ' Margins are added after the scan. For example one block at (100,50) sized 200x80
            ' gives far (300,130) and near (100,50), which become (302,136) and (99,39).
            rc.Height -= 11
            rc.X += 2
            rc.Y += 6
            rc.Width -= 1

        Else

            ' With no blocks the result is far (0,0) and near (1,1), which getCodeImg clamps to
            ' 1x1 bitmaps.
            rc.Width = 1
            rc.Height = 1
        End If
        Return rc
    End Function
    Dim newfn As String
    Dim oldfn As String
    ''' <summary>
    ''' Both paths are built by putting f into {0} of the format strings off and nff. The conversion
    ''' itself runs only in the doconvert Sub below, called when the user answers the dialog.
    ''' </summary>
    Public Function doconvert(ByVal f As String, ByVal off As String, ByVal nff As String) As Boolean
        newfn = String.Format(nff, f)
        oldfn = String.Format(off, f)
        MessageBox2.Show("Are you sure you want to convert the spin data file:" + f + " to a binary file?", "Convert File?", MessageBoxButtons.YesNo, AddressOf doconvert)
    End Function

    Sub doconvert(ByVal vv As DialogResult)
        If vv = DialogResult.No Then
            Exit Sub
        End If
        Dim sa() As String = File.ReadAllLines(oldfn)
        Dim bl As List(Of Byte)
        bl = New List(Of Byte)
        Dim s As String, sb As String
        For Each s In sa
            ' Only lines with word, byte or long followed by a token of non-space characters are
            ' converted. The token is split on commas, and each piece becomes one value.
            Dim m As Match = Regex.Match(s, "(word|byte|long)\s+(\S+)")
            If m.Success Then
                Dim sd() As String = m.Groups(2).Value.Split(",")
                Dim sc As String = m.Groups(1).Value
                Dim val As Integer
                For Each sb In sd
                    ' "$N000+$2000/D*M..." gives N*0x1000 plus the rounded 0x2000/D*M plus vali of
                    ' the trailing text. For example "$1000+$2000/4*3" gives 4096 + 6144 before
                    ' that trailing part.
                    m = Regex.Match(sb, "\$(\d)000\+\$2000\/(\d+)\*(\d+)(.*)")
                    If m.Success Then
                        val = vali(m.Groups(1).Value) * &H1000
                        val += CInt((&H2000 / vali(m.Groups(2).Value) * vali(m.Groups(3).Value)) + vali(m.Groups(4).Value))
                    Else
                        ' "%%" introduces base-4 digits: each digit multiplies the running value
                        ' by 4 and then adds itself. "%" is binary, so "%1010" is 10, and "$" is
                        ' hex, so "$1F" is 31.
                        If sb.StartsWith("%%") Then
                            val = 0
                            For Each d2 As Char In sb.Substring(2)
                                val = val * 4 + vali(d2)
                            Next

                        Else
                            If sb.StartsWith("%") Then
                                val = Convert.ToInt32(sb.Substring(1), 2)
                            Else
                                If sb.StartsWith("$") Then
                                    val = Convert.ToInt32(sb.Substring(1), 16)
                                Else
                                    val = vali(sb)
                                End If
                            End If
                        End If
                    End If
                    ' GetBytes gives the Integer in machine byte order. A long uses all four bytes
                    ' and a word the first two. A byte uses CByte, which throws OverflowException
                    ' for values outside 0 to 255.
                    Dim b = BitConverter.GetBytes(val)

                    Select Case sc
                        Case "long"
                            bl.AddRange(b)
                        Case "word"
                            bl.Add(b(0))
                            bl.Add(b(1))
                        Case "byte"
                            bl.Add(CByte(val))
                    End Select
                Next
            End If
        Next
        Try
            ' FileMode.Create overwrites any existing output file. Using closes both the writer
            ' and the stream, even when the write fails.
            Using bw As New BinaryWriter(New FileStream(newfn, FileMode.Create))
                bw.Write(bl.ToArray)
            End Using
        Catch ex As Exception
            MessageBox2.Show("Problem saving file:" & newfn)
        End Try


    End Sub


    ''' <summary>
    ''' Loads every Gui*.dll in the plugin directory from its bytes and registers each subclass of
    ''' gui. Its name maps to the type in cguil and to the DLL file name in cguif. If the directory
    ''' cannot be listed, nothing is registered, built-ins included.
    ''' </summary>
    Public Sub doDlls12()
        Dim myinfo As DirectoryInfo = New DirectoryInfo(extd.plugindir)
        Dim flist As List(Of FileInfo) = New List(Of FileInfo)
        Dim fi As FileInfo, myAssembly As Assembly

        Try
            flist.AddRange(myinfo.GetFiles("Gui*.dll"))

        Catch
            Exit Sub

        End Try
        Dim gu As gui, xmlfi As String
        Dim tA() As Type, stype As Type

        For Each fi In flist

            Tracer("file= " & fi.Name, 0)
            Try
                Dim buf = File.ReadAllBytes(fi.FullName)


                ' Loading from a byte array leaves the DLL file itself unopened after the read.
                myAssembly = Reflection.Assembly.Load(buf)


                gu = New gui
                tA = GetTypesHack(myAssembly)

                For i = 0 To tA.Length - 1

                    Try
                        stype = tA(i)
                        If stype.IsSubclassOf(gu.GetType) Then
                            ' The .xml beside the DLL is added to addxml once per file, even when
                            ' the file holds several gui types.
                            xmlfi = fi.FullName.Replace(".dll", ".xml")
                            If Not addxml.Contains(xmlfi) Then
                                addxml.Add(xmlfi)
                            End If
                            Dim g2 As gui

                            Try
                                ' Each type is built once just to read its name. A type whose
                                ' constructor throws is skipped.
                                g2 = Activator.CreateInstance(stype)
                                cguil(g2.name) = stype
                                cguif(g2.name) = fi.Name
                            Catch
                                Continue For
                            End Try
                        End If
                    Catch ex As Exception
                        Tracer("problem with type:" & i & ex.Message, 0)
                    End Try
                Next
            Catch ex As Exception
                extd.errTrace(ex)
            End Try
        Next
        Try


            ' Built-ins are assigned after the plugins, so a plugin gui using one of these names
            ' is replaced in cguil. "comment" and "code" share one type. The whole list is in one
            ' Try, so an exception in any constructor silently stops the remaining registrations.
            cguil("terminal") = (New terminalGUI).GetType
            cguil("logic") = (New logicGUI).GetType
            cguil("pins") = (New pinsGui).GetType
            cguil("values") = (New valuesGUI).GetType
            cguil("graph") = (New dsoGUI).GetType
            cguil("background") = (New bgndGUI).GetType
            cguil("skype") = (New skypeGUI).GetType
            cguil("ros") = (New rosGUI).GetType
            cguil("xmlrpc") = (New xmlrpcGUI).GetType
            cguil("video") = (New videoGUI).GetType
            cguil("showvars") = New guiProgramInfo().GetType
            cguil("sim2") = (New gp3d).GetType
            paramh("mapper") = New gpMapper().GetType
            paramh("tune") = (New gpScore().GetType)
            paramh("tuio") = New gpTuio().GetType
            paramh("swarm") = New gpSwarm().GetType
            paramh("menu") = (New gpMenu().GetType)
            paramh("sim") = (New gpSim().GetType)
            paramh("tween") = (New gpTween().GetType)
            paramh("dance") = (New gpDance().GetType)
            paramh("controller") = (New gpController().GetType)
            paramh("color") = (New gpColor()).GetType
            paramh("arm") = (New gpArm).GetType
            paramh("comment") = (New gpComment).GetType
            paramh("code") = (New gpComment).GetType
            paramh("turn") = (New gpMove).GetType
            paramh("sync") = (New gpSync).GetType
            paramh("sprite") = (New gpSprite).GetType
            paramh("sprite2") = (New gpSprite2).GetType
            paramh("vector") = (New gpVector).GetType
            paramh("opencv") = (New gpOpenCV).GetType
            paramh("gcode") = (New gpGcode).GetType

        Catch ex As Exception
        End Try
    End Sub


    Function loadCustomXML(ByVal s As String) As XmlDocument
        ' The file is read through xmldocument2.Loadfile, and that object is returned as an
        ' XmlDocument.
        Dim c As New xmldocument2
        c.Loadfile(s)
        Return c
    End Function
    Function saveCustomXML(ByVal xdoc As XmlDocument) As Boolean
        ' Always writes custom.xml in extd.appdir, replacing any earlier copy.
        xdoc.Save(pcmb(extd.appdir, "custom.xml"))
    End Function

End Module
