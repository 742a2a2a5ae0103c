' Converts block programs between text files and generated code. The text12b setter splits text
' into lines and runs loadFile, which reads "{data name}" sections into a table and parses each
' line that ends in a "'*(x,y)" or "'+(x,y)" tag into a block placed relative to a point. It then
' hands each data body to block parameters whose value names it. The getter runs code → blks2code
' → doblk → blk2code → rendercode → fillparam, filling the codegen's "pub" list from XML stacks.
' Shared counter fields, reset on each run, number the generated "_l", "_t" and "_task_" names.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports vpwidget.globals
Public Class fhandlerC
    Public Class blockexception
        Inherits Exception
        Public Sub New(ByVal s As String)
            MyBase.New(s)
        End Sub
    End Class

    ''' <summary>
    ''' Shared state for one run: sidx is loadFile's cursor into sA, rctr/maxrctr and
    ''' tmpctr/maxtmpctr count "_l" and "_t" names, mctr numbers "_task_" names, and pubctr is the
    ''' 1-based index of the current top-level stack. delim is appended only to single-line
    ''' templates, and comment prefixes position tags and id suffixes.
    ''' </summary>
    Public sA() As String, usecall As Boolean, functparen As Boolean, inlineblx, addID As Boolean, delim As String = "", comment As String = "'", fn As String, mctr As Integer, pubctr As Integer, sidx As Integer, tmpctr As Integer, rctr As Integer, maxrctr As Integer, maxtmpctr As Integer, stopfile As Boolean, _
     clrflag As Boolean, livedit As Boolean, throwex As Boolean, hasr As Boolean, commented As Boolean
    ''' <summary>
    ''' bn is the id suffix appended to emitted lines when addID is set. curid is the current
    ''' block's id. rctrid is the id of the block that last advanced rctr, so repeated "$v" within
    ''' one block reuse one register.
    ''' </summary>
    Private bn As String, curid As Integer, rctrid As Integer
    ''' <summary>
    ''' Both accessors work on the handler that globals.fhandlerD holds for the current extension,
    ''' not on this instance. The getter renders the node list to code, and the setter loads text at
    ''' point pt.
    ''' </summary>
    Public Shared Property text12b(ByVal s As XmlNodeList, ByVal pt As Point, ByVal codegen As codeGenC) As String
        Get
            Return globals.fhandlerD(vpwidget.globals.d.ext).code(s, codegen)
        End Get
        Set(ByVal value As String)
            With globals.fhandlerD(vpwidget.globals.d.ext)
                ' sA must be set before loadFile, which scans it from index 0.
                .sA = vpwidget.globals.split(value, vpwidget.globals.vbCrLF)
                .loadFile(pt)
            End With
        End Set

    End Property
    Public Overridable Sub save(ByVal codgen As codeGenC)
    End Sub
    Public Overridable Sub loadFile(ByVal m As Point)
        Dim blk As blockC, ignore As String
        Dim mc As Match
        Dim blki As blockC
        Dim tmpD As New Dictionary(Of String, String)
        Dim l2 As String
        Dim pa As New parse
        sidx = 0
        While sidx < sA.Length
            l2 = sA(sidx)
            ' Group 1 is the header's indentation and group 2 the section name; "  {data foo}"
            ' gives lidx 2 and fname "foo".
            mc = Regex.Match(l2, "(\s*){data (.+)}")
            If mc.Success Then
                Dim lidx As Integer = mc.Groups(1).Value.Length, cd As String
                Dim fname As String = mc.Groups(2).Value
                sidx += 1
                cd = ""
                While sidx < sA.Length
                    l2 = sA(sidx)
                    sidx += 1
                    If l2.Trim = "{/data}" Then Exit While
                    ' Lines are cut by the header's indentation (a shorter line, such as a blank
                    ' one, gives ""); a missing "{/data}" collects to the end of the file.
                    cd &= l2.Substring(Math.Min(lidx, l2.Length)) & vpwidget.globals.vbCr
                End While
                ' Body lines are joined with vbCr, and a repeated section name overwrites the
                ' earlier body.
                tmpD(fname) = cd
            Else
                ' Greedy (.+) ends at the last "'" that is followed by a tag. For "repeat
                ' '+(10,20)" with m = (100,50), the block lands at bx 110, by 70 and is collapsed
                ' because of "+". This branch does not move sidx itself.
                mc = Regex.Match(l2, "(\s*)(.+)'(\*|\+)\((\d+),(\d+)\)")
                If mc.Success Then
                    ignore = mc.Groups(2).Value
                    blk = New blockC(-1)
                    pa.parseFile(blk, mc.Groups(2).Value, 0, sidx, sA, True)
                    blk.bx = vali(mc.Groups(4).Value) + m.X
                    blk.by = vali(mc.Groups(5).Value) + m.Y
                    ' A block whose top-left point lies strictly inside a "background" block's
                    ' rectangle becomes its child. GoTo then leaves both loops, skipping the
                    ' headless and collapse handling.
                    For Each blki In globals.gettop()
                        If blki.nameArg = "background" AndAlso blki.bx < blk.bx AndAlso blki.by < blk.by AndAlso blki.bx + blki.bWidth > blk.bx AndAlso blki.by + blki.bLength > blk.by Then
                            blki.addkidtoBackground(blk)
                            GoTo next1
                        End If
                    Next
                    ' A "headless" block passes its position to nB(1), detaches it by clearing
                    ' prevB, and is then removed itself.
                    If blk.l.clas = "headless" Then
                        'collapsedmodule comment not needed before module
                        blk.nB(1).bx = blk.bx
                        blk.nB(1).by = blk.by
                        blk.nB(1).prevB = Nothing
                        globals.blksremove(blk)
                    ElseIf mc.Groups(3).Value = "+" Then
                        blk.collapse()
                    End If
                Else
                    ' Lines matching neither pattern are skipped.
                    sidx += 1
                End If
            End If
next1:
        End While
        ' Runs after all blocks exist, so parameters of any block in globals._blks, wherever they
        ' appear, can receive a section's text.
        If tmpD.Keys.Count > 0 Then
            Dim p As param
            For Each blk In globals._blks
                For Each p In blk.bParam
                    If tmpD.ContainsKey(p.value) Then
                        p.setcode(Nothing, tmpD(p.value), False)
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Serialization goes on even if createCG fails with anything but compileex, which is rethrown;
    ''' that other error is only reported. coder records the last step reached, so a cg2Xml failure
    ''' reads "Couldn't render to xml(4):…".
    ''' </summary>
    Public Function getxml(ByVal cg As codeGenC) As XmlDocument
        Dim coder As String = "1"
        Try
            cg.createCG(inlineblx, stopfile, throwex, livedit, False)
        Catch ex As compileex
            Throw ex
        Catch ex As Exception
            vpwidget.globals.extd.errmsg(ex, "Couldn't render to xml", "")
        End Try
        Try
            coder = "2"
            Dim codedoc As New XmlDocument
            Dim codeout As XmlElement = codedoc.CreateElement("blocks")
            coder = "3"
            codeout.SetAttribute("version", "1")
            codedoc.AppendChild(codeout)
            coder = "4"
            files.cg2Xml(cg, codeout, codedoc, livedit)
            coder = "5"
            Return codedoc
        Catch ex As compileex
            Throw ex
        Catch ex As Exception
            Throw New Exception("Couldn't render to xml(" & coder & "):" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' stopfile is cleared and "pub" emptied first, so each call yields only this render's lines.
    ''' </summary>
    Public Function code(ByVal x As XmlNodeList, ByVal codeg As codeGenC) As String
        stopfile = False
        codeg.cgd("pub").Clear()
        blks2code(x, codeg)
        Return joinc(codeg.cgd("pub"), vpwidget.globals.vbCrLF)

    End Function
    ''' <summary>
    ''' Counters reset for each run. rctrid starts at -1 so the first "$v" always allocates "_l0".
    ''' The XML document is returned only when it was built here; otherwise the result is Nothing.
    ''' </summary>
    Protected Function blks2code(ByVal xl As XmlNodeList, ByVal cg As codeGenC) As XmlDocument
        Dim xdoc As XmlDocument = Nothing
        rctr = 0
        tmpctr = 0
        maxtmpctr = 0
        maxrctr = 0
        hasr = False
        mctr = 0
        rctrid = -1
        If xl Is Nothing Then
            ' getxml passes stopfile to createCG, so stopfile is checked only after this.
            xdoc = getxml(cg)
            xl = xdoc.SelectNodes("/blocks/stacks/stack")
        End If

        Dim lw As List(Of String) = cg.cgd("pub")

        Dim xc1 As XmlElement
        pubctr = 0
        If stopfile = False Then
            For Each xc1 In xl
                pubctr += 1
                ' pubctr is incremented first, so the first stack sees 1 for "$0".
                doblk(cg, xc1, lw)
            Next
        End If
        ' "other" lines (from "-" templates) follow all stack code, even when stopfile suppressed
        ' the stacks.
        lw.AddRange(cg.cgd("other"))
        Return xdoc
    End Function
    ''' <summary>
    ''' Renders a stack's blocks in order. Only the first block has isstop True, so only the stack
    ''' head carries a position tag. tmpctr is restored after each block, so successive blocks reuse
    ''' the same "_t" numbers. A background's non-param children are rendered as nested stacks into
    ''' the same list.
    ''' </summary>
    Protected Sub doblk(ByVal cg As codeGenC, ByVal xc1 As XmlElement, ByVal l As List(Of String))
        Dim collapsed As Boolean, xc2 As XmlElement, cl As String
        Dim isstop As Boolean = True, preA As New List(Of String), sv2 As Integer
        Dim xparams As List(Of String)

        sv2 = tmpctr
        For Each xc2 In xc1.ChildNodes
            cl = xc2.GetAttribute("class")
            collapsed = xc2.GetAttribute("collapse") = "true"
            xparams = getparam(cg, xc2, preA)
            blk2code(cg, xparams, "", xc2, collapsed, l, preA, isstop)
            tmpctr = sv2
            If xc2.GetAttribute("name") = "background" Then
                'To handle blocks inside of background
                For Each xc3 As XmlElement In xc2.ChildNodes
                    If xc3.Name = "param" Then Continue For
                    doblk(cg, xc3, l)
                Next
            End If
            isstop = False
        Next
    End Sub

    ''' <summary>
    ''' Resolves each "param" child in priority order: "var" (only in livedit), an inner block
    ''' expression via getinner (its hoisted lines go to preA), "mapped", a non-speech "file" as "@"
    ''' plus objfy(value_type), then the plain value.
    ''' </summary>
    Protected Function getparam(ByVal cg As codeGenC, ByVal x As XmlElement, ByVal preA As List(Of String)) As List(Of String)
        Dim xparams As New List(Of String), xp2 As XmlElement, v As String, t As String
        For Each xp2 In x.ChildNodes
            If xp2.Name = "param" Then
                If (livedit And xp2.HasAttribute("var")) Then
                    xparams.Add(xp2.GetAttribute("var"))
                ElseIf xp2.HasChildNodes Then
                    Dim s As String = getinner(cg, xp2.ChildNodes(0), preA)
                    xparams.Add(s)
                ElseIf xp2.HasAttribute("mapped") Then
                    xparams.Add(xp2.GetAttribute("mapped"))
                ElseIf (xp2.HasAttribute("file") And xp2.GetAttribute("type") <> "speech") Then
                    xparams.Add("@" & globals.objfy(xp2.GetAttribute("value") & "_" & xp2.GetAttribute("type")))
                Else
                    v = xp2.GetAttribute("value")
                    t = xp2.GetAttribute("type")
                    If v = "" Then
                        xparams.Add("")
                    ElseIf cg.mhw.typearg AndAlso t = "arglist" Then
                        Dim al As List(Of String) = New List(Of String)
                        For Each s As String In v.Split(CChar(","))
                            If s.Trim = "" Then Continue For
                            Dim aA() As String = s.Trim.Split(CChar(" "))
                            If aA.Length = 1 Then
                                al.Add("int " & s)
                            Else
                                al.Add(s)
                            End If
                        Next
                        xparams.Add(joinc(al, ","))
                    ElseIf v.Chars(0) = CChar("""") Then
                        If cg.mhw.stringify Then
                            xparams.Add("string(" & v & ")")
                        Else
                            xparams.Add(v)
                        End If
                    ElseIf v.Chars(0) = CChar("'") AndAlso v.Length = 3 AndAlso v.Chars(2) = CChar("'") Then
                        xparams.Add(vpwidget.globals.asc(v.Chars(1)).ToString)
                    ElseIf xp2.HasAttribute("pointer") AndAlso cg.mhw.arrayify Then
                        xparams.Add("@" & v)
                    Else
                        ' "}" is replaced before "{", so "{x}" becomes "\x(x\x)".
                        If v.Contains("}") Then v = v.Replace("}", "\x)")
                        If v.Contains("{") Then v = v.Replace("{", "\x(")
                        xparams.Add(v)
                    End If
                End If
            End If
        Next
        Return xparams
    End Function

    ''' <summary>
    ''' Renders one block into l, or returns its expression text when l is Nothing. Hoisted lines
    ''' then stay in preA for the enclosing block to emit.
    ''' </summary>
    Protected Function blk2code(ByVal cg As codeGenC, ByVal xparam As List(Of String), ByVal indent As String, ByVal x As XmlElement, ByVal coll As Boolean, ByVal l As List(Of String), ByVal preA As List(Of String), Optional ByVal istop As Boolean = False) As String
        Dim child As New Dictionary(Of Integer, XmlElement)
        Dim class1 As String = "Missing class attribute"
        Dim tstr As String
        Dim n As Integer, maxn As Integer, k As Integer, j As Integer, np As Integer
        Dim tmpStr As String = Nothing
        'compute current id used to decide whether to reset $v when processing baX parameters
        curid = vali(x.GetAttribute("id"))
        ' With comment "'" and id 12, bn is "'#12".
        bn = If(addID, comment + "#" & x.GetAttribute("id"), "")
        If Not l Is Nothing Then
            ' Lines hoisted while evaluating parameters are written ahead of the block's own code,
            ' each tagged with bn.
            For Each tmpStr In preA
                l.Add(indent & tmpStr & bn)
            Next
            preA.Clear()
        End If
        Try


            Dim delmark As Boolean
            class1 = x.GetAttribute("class")

            Dim xc As XmlElement
            ' Elements named "child<n>" are indexed by n; maxn is the highest n seen.
            For Each xc In x.ChildNodes
                If xc.Name.StartsWith("child") Then
                    n = vali(xc.Name.Substring(5))
                    child(n) = xc
                    maxn = System.Math.Max(maxn, n)
                End If
            Next

            ' Function blocks and classes with no dtrans entry use the block's name as the
            ' template, so commas inside it are not read as parameter separators.
            If class1.StartsWith("functions::") OrElse Not cg.dtrans.ContainsKey(class1) Then
                'functions may contain "," which would throw strings out of alignment
                class1 = x.GetAttribute("name")
                If usecall Then
                    class1 = "gosub " & class1
                End If
                If functparen And Not class1.EndsWith(")") Then class1 = class1 & "()"
            Else
                class1 = cg.dtrans(class1)
            End If
            'pre-process class for those that need var1,1 var2,2 or var1,1,2, return etc
            'use  \(,/)  example  var\(1,/)\(,2)\=
            '<setting class="blx" dtrans="vari\(1,/)\(,\n)\=" status="enabled">
            '<code>var1,2\nvar2,2\nvar3
            '\=\n?</code>
            Dim p1 As Integer = class1.IndexOf("\(")
            If p1 > -1 Then
                Dim p2 As Integer = class1.IndexOf("\)", p1)
                If p2 = -1 Then Throw New Exception("unbalanced \(, /): " & class1)
                Dim tstr1 As String = ""
                Dim tstr2 As String = class1.Substring(0, p1)
                Dim tstr3 As String = class1.Substring(p1 + 2, p2 - p1 - 2)
                Dim tstr4 As String = tstr2
                For k = 3 To maxn
                    tstr4 = tstr4 + tstr3
                Next
                p1 = class1.IndexOf("\(", p2)
                If p1 > -1 Then
                    tstr1 = class1.Substring(p2 + 2, p1 - p2 - 2)
                    p2 = class1.IndexOf("\)", p1)
                    If p2 = -1 Then Throw New Exception("unbalanced \(, /): " & class1)
                    If maxn > 1 Then tstr1 = tstr1 & class1.Substring(p1 + 2, p2 - p1 - 2)
                End If
                tstr1 = tstr1 & class1.Substring(p2 + 2)
                class1 = tstr4 & tstr1
            End If


            ' The first "\=" segment is the main template. Each later "key=template" segment is
            ' rendered into cg.cgd(key), with no position tag, id suffix or break call.
            For Each tstr In vpwidget.globals.split(class1, "\=")
                If delmark Then
                    j = tstr.IndexOf("=")
                    rendercode(cg, x, indent, cg.cgd(tstr.Substring(0, j)), tstr.Substring(j + 1), xparam, child, Nothing, "", False)
                Else
                    delmark = True
                    If l Is Nothing Then
                        tmpStr = fillparam(np, class1, xparam, preA)
                    ElseIf Not commented AndAlso x.HasAttribute("commented") Then
                        If cg.is12 Then
                            'code to generate comments for blocks, currently for parallax spin only
                            commented = True
                            l.Insert(l.Count, indent & "{{")
                            ' A collapsed head at pos "10 20" gets the tag "'+(10,20)", the form
                            ' loadFile reads back.
                            rendercode(cg, x, indent, l, tstr, xparam, child, If(istop, comment & If(coll, "+(", "*(") & x.GetAttribute("pos").Replace(" ", ",") & ")", Nothing), bn, False)
                            l.Insert(l.Count, indent & "}}")
                            commented = False
                        End If
                    Else
                        rendercode(cg, x, indent, l, tstr, xparam, child, If(istop, comment & If(coll, "+(", "*(") & x.GetAttribute("pos").Replace(" ", ",") & ")", Nothing), bn, True)
                    End If
                End If
            Next
        Catch ex As Exception
            ' A failure becomes an output line instead of stopping the render, so later blocks are
            ' still emitted.
            l.Add(indent & "Couldn't render block:" & class1 & ":" & ex.Message)
        End Try
        Return tmpStr
    End Function
    ''' <summary>
    ''' Builds the expression as the element's innertext, followed by each child block's rendered
    ''' text and that child's innertext.
    ''' </summary>
    Private Function getinner(ByVal cg As codeGenC, ByVal x As XmlElement, ByVal preA As List(Of String)) As String
        Dim s As String = x.GetAttribute("innertext"), x2 As XmlElement, tmp As String
        For Each x2 In x.ChildNodes
            tmp = blk2code(cg, getparam(cg, x2, preA), "", x2, False, Nothing, preA)
            s &= tmp & x2.GetAttribute("innertext")
        Next
        Return s
    End Function
    Private Sub rendercode(ByVal cg As codeGenC, ByVal x As XmlElement, ByVal indent As String, ByVal l As List(Of String), ByVal coder As String, ByVal xparam As List(Of String), ByVal childd As Dictionary(Of Integer, XmlElement), ByVal istop As String, ByVal bn2 As String, ByVal inpub As Boolean)
        Dim t As String, mpCtr As Integer
        Dim match As Match

        Dim idx3 As Integer
        Dim childx As XmlElement = Nothing

        Dim preA As New List(Of String)


        If cg.writebrk Then
            ' VB compares Nothing as equal to "", so blocks passed no position tag get the
            ' "_brk(id);" line.
            If inpub AndAlso istop = "" Then
                l.Add(String.Format("{0}_brk({1});", indent, curid))
            End If
        End If

        ' delim is added only when the template has a single line.
        Dim instantDelim As Boolean = coder.IndexOf("\n") = -1


        For Each t In vpwidget.globals.split(coder, "\n")


            ' A "\<n>" line inserts the body of child n; "\-" takes the next child in sequence (1,
            ' 2, …). Leading whitespace adds to the indent. rctr and tmpctr are restored after
            ' each child block, so siblings reuse the same names.
            match = Regex.Match(t, "(\s*)\\(-|\d+)")
            If match.Success Then
                If l Is Nothing Then
                    Throw New Exception("Inner parameters can't have children")
                End If
                Dim chNum As Integer
                If match.Groups(2).Value = "-" Then
                    idx3 += 1
                    chNum = idx3
                Else
                    chNum = vali(match.Groups(2).Value)
                End If


                'get children
                If childd.TryGetValue(chNum, childx) Then

                    Dim tIndent As String = indent & match.Groups(1).Value
                    Dim rctr2 As Integer = rctr
                    Dim tmpctr2 As Integer = tmpctr
                    For Each xc As XmlElement In childx.ChildNodes
                        blk2code(cg, getparam(cg, xc, preA), tIndent, xc, False, l, preA)
                        rctr = rctr2
                        tmpctr = tmpctr2
                    Next
                End If
            ElseIf istop IsNot Nothing Then
                ' Only the first ordinary line carries the position tag; clearing istop prevents a
                ' repeat.
                l.Add(indent & fillparam(mpCtr, t, xparam, preA) & If(instantDelim, delim, "") & istop & bn2)
                istop = Nothing
            ElseIf (t = "$1" Or t = "{$}") AndAlso xparam.Count > 0 AndAlso xparam(0).Contains(vpwidget.globals.vbCr) Then
                'Workaround for $1 paramenters to a blockpython embedded in a stack and need to be multiline
                If t = "{$}" Then l.Add(indent & "{")
                ' A multiline first parameter is emitted line by line; "{$}" also wraps it in
                ' braces.
                For Each s3 As String In vpwidget.globals.split(xparam(0), vpwidget.globals.vbCr)
                    l.Add(indent & s3 & bn2)
                Next
                If t = "{$}" Then l.Add(indent & "}")
            ElseIf t = " $init" Then
                'Workaround to handle $init string in a UART
                l.Add(indent & t)
            ElseIf t = "-" Then
                ' icode lines go in place, while ocode lines go to "other", which is appended
                ' after all stacks.
                For Each ts2 As String In vpwidget.globals.split(x.GetAttribute("icode"), vpwidget.globals.vbCrLF)
                    l.Add(indent & ts2)
                Next
                cg.cgd("other").AddRange(vpwidget.globals.split(x.GetAttribute("ocode"), vpwidget.globals.vbCrLF))
            ElseIf t.StartsWith("~") Then
                'workaround to support multple parameters as a list of same parameter type foo($,$)
                Dim patt1 As String = t.Replace("~", "").Replace("$", "{0}")
                ' "~foo($);" with first parameter "a,b" gives "foo(a);" and "foo(b);", without
                ' indent.
                For Each p As String In xparam(0).Split(CChar(","))
                    l.Add(String.Format(patt1, p))
                Next
            Else
                l.Add(indent & fillparam(mpCtr, t, xparam, preA) & If(instantDelim, delim, "") & bn2)
            End If
        Next t
    End Sub
    ''' <summary>
    ''' Text before "\m" is split on "\n", and each line is filled and hoisted into preA. The rest
    ''' becomes the result. np is ByRef, so parameter numbering continues across these lines.
    ''' </summary>
    Private Function fillparam(ByRef np As Integer, ByVal codes As String, ByVal xparam As List(Of String), ByVal preA As List(Of String)) As String
        Dim i As Integer = codes.IndexOf("\m")
        If i > -1 Then
            Dim s1 As String
            s1 = codes.Substring(0, i)
            codes = codes.Substring(i + 2)
            For Each s As String In vpwidget.globals.split(s1, "\n")
                preA.Add(fillparam2(np, s, xparam, preA))
            Next
        End If
        Return fillparam2(np, codes, xparam, preA)
    End Function
    ''' <summary>
    ''' Placeholders are replaced left to right. Match indexes refer to the unchanged text, so
    ''' subtof carries the shift. For "$1+$2" with ["ab","c"], "$1" becomes "ab" (shift +1), and
    ''' "$2" at index 3 is replaced at 4, giving "ab+c".
    ''' </summary>
    Private Function fillparam2(ByRef np As Integer, ByVal codes As String, ByVal xparam As List(Of String), ByVal preA As List(Of String)) As String

        Dim mc As Match, paramname As String, subtof As Integer, tmp As String, fname As String
        Dim tmpStr As String = Nothing
        Dim i As Integer
        Dim l As List(Of String)
        Dim st As String()

        Try
            For Each mc In Regex.Matches(codes, "(\$\d|\$v|\$t|\$b\d|\$m|\$a|\$r|\$c|\$pf|\$pl|\$_\d|\$=\d|\$)")
                fname = mc.Groups(1).Value
                If fname = "$v" Then
                    If curid <> rctrid Then
                        'don't increment register (rctr) if still processing the same block, other data blocks use $v
                        rctr += 1
                        maxrctr = Math.Max(rctr, maxrctr)
                        rctrid = curid
                    End If
                    ' The first register of a run is "_l0".
                    paramname = "_l" + (rctr - 1).ToString
                ElseIf fname = "$c" Then
                    paramname = "_task_" & mctr
                    mctr += 1
                ElseIf fname = "$a" Then
                    l = New List(Of String)
                    st = xparam(np).Split(CChar(","))
                    For Each s2 As String In st
                        If s2 = "" Then Continue For
                        ' a bare name (no type before it) is declared int
                        Dim aA() As String = s2.Trim.Split(CChar(" "))
                        If aA.Length = 1 Then
                            l.Add("int " & s2)
                        Else
                            l.Add(s2)
                        End If
                    Next
                    paramname = joinc(l, ",")
                    If paramname Is Nothing Then paramname = ""
                    np += 1
                ElseIf fname = "$r" Then
                    hasr = True
                    preA.Add(codes.Substring(0, mc.Index) & "_r")
                    tmpStr = "_t" & (tmpctr).ToString
                    tmpctr += 1
                    maxtmpctr = Math.Max(tmpctr, maxtmpctr)
                    preA.Add(String.Format("{0}=_r//{1}", tmpStr, xparam(0)))
                    Return tmpStr
                ElseIf fname = "$t" Then
                    ' Setting tmpStr makes the whole filled line hoisted at the end, with the
                    ' temporary name returned in its place.
                    paramname = "_t" & (tmpctr).ToString
                    tmpStr = paramname
                    tmpctr += 1
                    maxtmpctr = Math.Max(tmpctr, maxtmpctr)
                ElseIf fname.StartsWith("$b") Then
                    paramname = "7"
                ElseIf fname = "$pf" Then
                    Dim limp As String
                    If vali(xparam(0)) = 0 Then
                        limp = xparam(0)
                    Else
                        ' A value of 100 gives CInt(128 − 120.48) = 8. When vali yields 0, the
                        ' text passes through unchanged.
                        tmp = CInt(128.0# - 12048.0# / vali(xparam(0))).ToString
                        limp = tmp
                    End If
                    paramname = limp
                ElseIf fname = "$pl" Then
                    Dim limp As String
                    If vali(xparam(1)) = 0 Then
                        limp = xparam(1)
                    Else
                        ' CInt rounds half to even, so 25 gives 2 and 35 gives 4.
                        tmp = CInt(vali(xparam(1)) / 10.0#).ToString
                        limp = tmp
                    End If
                    paramname = limp
                ElseIf fname.StartsWith("$m") Then
                    paramname = ""
                    ' Gives a declaration: "x" becomes "int x;" and "float y" becomes "float y;".
                    ' It does not advance np.
                    If xparam(np) > "" Then
                        'used in define blockpython for type of param
                        Dim ptype As String = xparam(np)
                        st = ptype.Split(CChar(" "))

                        If st.Length = 1 Then
                            paramname = "int " & ptype & ";"
                        Else
                            paramname = ptype & ";"
                        End If
                    End If
                ElseIf fname.StartsWith("$_") Then
                    ' With id 12, "$_3" becomes "_data12_3".
                    paramname = String.Format("_data{0}_{1}", curid, fname.Substring(2))
                Else
                    ' A bare "$" takes the next parameter, while "$n" jumps to n. n = 0 gives
                    ' pubctr, and n beyond the list gives "0"; with two parameters, "$3" yields
                    ' "0".
                    np += 1
                    If fname > "$" Then np = vali(fname.Substring(1))
                    Select Case np
                        Case 0
                            paramname = pubctr.ToString
                        Case Is > xparam.Count
                            paramname = "0"
                        Case Else
                            paramname = xparam(np - 1)
                    End Select
                End If
                codes = codes.Remove(mc.Index + subtof, fname.Length)
                codes = codes.Insert(mc.Index + subtof, paramname)
                subtof += paramname.Length - mc.Length
            Next

            subtof = 0
            ' Everything from "\=" on belongs to other segments and is dropped.
            i = codes.IndexOf("\=")
            If i > -1 Then
                codes = codes.Substring(0, i)
            End If
            ' Picks the first option when the condition text is non-empty after substitution:
            ' "\if(x,'y','z')" gives "y", and "\if(,'y','z')" gives "z".
            For Each mc In Regex.Matches(codes, "\\if\((.*?),'(.*?)','(.*?)'\)")
                fname = mc.Groups(0).Value
                paramname = If(mc.Groups(1).Value > "", mc.Groups(2).Value, mc.Groups(3).Value)
                codes = codes.Remove(mc.Index + subtof, fname.Length)
                codes = codes.Insert(mc.Index + subtof, paramname)
                subtof += paramname.Length - mc.Length
            Next
            ' Non-empty only after "$t", so the line is hoisted and the temporary name is used as
            ' the expression.
            If tmpStr > Nothing Then
                'handles \= parameters used with infix notation in blocklang
                preA.Add(codes)
                Return tmpStr
            Else
                Return codes
            End If
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
