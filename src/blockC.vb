' Represents one block of a visual program editor: its label template, parameters, position and
' links, plus XML reading and writing, hit testing, docking checks, layout, code-generator
' bookkeeping and hover help. Blocks form a tree: nB(0) holds the next block in a chain,
' nB(1..nkids) hold nested child slots, prevB points back to the block above and myContainer to an
' enclosing container. The xml property setter rebuilds a block from a node element and ends in
' initFile, which sizes it and, for shape 6, creates the custom gui whose mouse, variable and
' parameter events are handled here. Much of the behavior reads or writes shared state in globals,
' such as the selection, the block list, the sheet and the drag attachment record.
Imports System.Drawing.Drawing2D, System.IO, System.Xml, System.Text.RegularExpressions, GUIBase, System.Windows.Forms

Partial Public Class blockC
    Implements ICloneable

    ''' <summary>
    ''' code is the block's code text, help its hover text and nameArg its label template, in which
    ''' each "$" marks where a parameter is drawn.
    ''' </summary>
    Public code, help, nameArg As String
    ''' <summary>
    ''' Label pieces from splitting nameArg on "$": msg(0) comes before the first parameter and
    ''' msg(i+1) after parameter i, so a label with n markers gives n+1 pieces.
    ''' </summary>
    Public msg() As String
    ''' <summary>
    ''' Parameter objects remembered by name across switchto calls, so a value entered in one family
    ''' variant reappears when a variant with a same-named parameter is chosen.
    ''' </summary>
    Public familyvalues As Dictionary(Of String, param)
    ''' <summary>
    ''' prevB is the block whose nB slot holds this one; myContainer is set instead when a custom
    ''' gui block places this one inside it.
    ''' </summary>
    Public prevB As blockC, myContainer As blockC, collapsed As Boolean
    ''' <summary>
    ''' Linked blocks: index 0 is the next block in the chain and indexes 1 to nkids are nested
    ''' child slots; it is always resized together with childy and childw.
    ''' </summary>
    Public nB(0) As blockC
    ''' <summary>
    ''' Position, width, total length and header height in pixels; nkids is the number of child
    ''' slots, id the block number and hd the measured width of the first label piece plus 5.
    ''' </summary>
    Public bx, by, bWidth, bLength, bTopHeight, npts, nkids, id, hd As Integer
    ''' <summary>
    ''' Per-slot values sized one longer than nB; addkidtoBackground stores a child's x and y offset
    ''' here, the hit tests and drawHint read childy as a y position, and measure writes row heights
    ''' into childw.
    ''' </summary>
    Public childy(), childw() As Integer
    ''' <summary>
    ''' The xml setter derives 3 for start blocks, 7 for imports and 4 for results starting with
    ''' "+"; 6 makes initFile create a custom gui.
    ''' </summary>
    Public shape As Integer
    ''' <summary>
    ''' Outline polygon with npts vertices, used by the point-in-block test in contains and by
    ''' drawPaused.
    ''' </summary>
    Public pts() As Point
    Public sd, loc1, loc2 As Point

    ''' <summary>
    ''' hideFromLib is set by the xml setter when the current target has no translation for the
    ''' class or the block's level exceeds the user level.
    ''' </summary>
    Public islib, hideFromLib, rmFromLib, showRectInLib As Boolean

    ''' <summary>
    ''' Parameters in label order: the i-th "$" in nameArg is drawn with bParam(i), and entries
    ''' beyond the "$" count are listed as custom parameters in the help text.
    ''' </summary>
    Public bParam As New List(Of param)
    ''' <summary>
    ''' Set for function definition blocks; localscontains relies on it whenever l.definef is true.
    ''' </summary>
    Public funInfo As funInfoC
    ''' <summary>
    ''' commented excludes the block and its child slots from code generation in updateAllCG.
    ''' </summary>
    Public iscaller, commented As Boolean
    Public breakpoint As Boolean
    ''' <summary>
    ''' Optional visual attached to the block; it supplies icode and ocode on export and tracked
    ''' variables for code generation, and initFile activates it unless the block is in the library.
    ''' </summary>
    Public vp As visualParam

    ''' <summary>
    ''' Describes a function definition block: its display names, argument names in order, and the
    ''' set of argument and local names that localscontains checks.
    ''' </summary>
    Public Class funInfoC
        Private functVars As Dictionary(Of String, varc)
        Public argL() As String

        Public funcargs As Integer
        Public funcname, funcname2 As String

        Public Sub New()
            functVars = New Dictionary(Of String, varc)
        End Sub
        ''' <summary>
        ''' Reads bParam(0) as the function name, bParam(1) as comma-separated arguments and
        ''' bParam(2) as comma-separated locals; with more than one parameter all three must exist.
        ''' For name "add", arguments "a, b" and locals "t", funcname becomes "add($,$)", funcname2
        ''' "add(a, b)" because each raw piece is copied with its leading space, argL holds the two
        ''' names as varc parses them and funcargs is 2.
        ''' </summary>
        Public Sub New(b As blockC)
            Dim v As varc, sv, bv, Lv, sret As String
            bv = b.bParam(0).value.Trim
            If b.bParam.Count > 1 Then
                sret = b.bParam(1).value.Trim
                Lv = b.bParam(2).value.Trim
            Else
                sret = ""
                Lv = ""
            End If
            Dim nam As New Text.StringBuilder(bv), cnt As Integer
            Dim fname2 As New Text.StringBuilder(bv)
            Dim al As New List(Of String)
            functVars = New Dictionary(Of String, varc)
            ' With no arguments both names stay the bare function name without parentheses, and
            ' funcargs stays 0.
            If sret > "" Then
                nam.Append("(")
                fname2.Append("(")
                For Each sv In sret.Split(","c)
                    v = New varc(sv, True)
                    al.Add(v.name)
                    ' A repeated name overwrites the earlier entry, and a local added below with
                    ' the same name replaces an argument here.
                    functVars(v.name) = v
                    If cnt = 0 Then
                        nam.Append("$")
                        fname2.Append(sv)
                    Else
                        nam.Append(",$")
                        fname2.Append(","c)
                        fname2.Append(sv)
                    End If
                    cnt += 1
                Next
                nam.Append(")")
                fname2.Append(")")

            End If
            argL = al.ToArray

            If Lv > "" Then
                For Each sv In Lv.Split(","c)
                    v = New varc(sv, True)
                    functVars(v.name) = v
                Next
            End If
            funcargs = cnt
            funcname = nam.ToString
            funcname2 = fname2.ToString
        End Sub
        Public Function contains(v As String) As Boolean
            Return functVars.ContainsKey(v)
        End Function
    End Class

    ''' <summary>
    ''' Holds variable values by name for one function call.
    ''' </summary>
    Public Class localC
        Dim vrsL As New Dictionary(Of String, String)
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Pairs argument names with arg by position, so arg needs at least as many items as
        ''' f.argL; extra items are ignored.
        ''' </summary>
        Public Sub New(f As funInfoC, arg As List(Of String))
            Dim vr As String, argenx As Integer
            For Each vr In f.argL
                vrsL(vr) = arg(argenx)
                argenx += 1
            Next
        End Sub
        ''' <summary>
        ''' Assigns only to a name already present unless frc forces creation; the result tells
        ''' whether the value was stored, so a caller can try another scope on False.
        ''' </summary>
        Public Function setV(name As String, value As String, frc As Boolean) As Boolean
            If vrsL.ContainsKey(name) Or frc Then
                vrsL(name) = value
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' The ByRef value is written only on success; on False it keeps what the caller passed.
        ''' </summary>
        Public Function getV(name As String, ByRef value As String) As Boolean
            If vrsL.ContainsKey(name) Then
                value = vrsL(name)
                Return True
            End If
            Return False
        End Function
    End Class
    Public shown As Boolean = True
    ''' <summary>
    ''' Library data shared by blocks of one class: metadata read by the xml setter, category,
    ''' result text, and the colors and brushes used to paint.
    ''' </summary>
    Public Class libinfoC
        Public family As String, old As String
        Public datatype As String, req As String, data As String, extra As String, must As String, justname As String
        Public startT As String, type As String
        Public clas As String, cat As String, resultt As String = "", bbrush, parambrush As Brush
        ''' <summary>
        ''' supports is a bit set of targets the xml setter found translations for; level is
        ''' compared with globals.ulevel to hide blocks above the user's level.
        ''' </summary>
        Public level, supports As Integer

        Public bcolor, bcolor2 As Color, definef As Boolean
        Public Sub New()
        End Sub


        Public Sub New(c As String, col As Color)
            setcolor(col)
            clas = c
        End Sub
        ''' <summary>
        ''' Derives the paint set from one color: bcolor2 is 30 percent lighter for black and 30
        ''' percent darker otherwise, and parameter text is black on a white block and white on any
        ''' other color.
        ''' </summary>
        Public Sub setcolor(cs As Color)
            bcolor = cs
            bbrush = New SolidBrush(bcolor)
            bcolor2 = If(bcolor = Color.Black, ControlPaint.Light(bcolor, 0.3F), ControlPaint.Dark(bcolor, 0.3F))
            parambrush = If(bcolor = Color.White, Brushes.Black, Brushes.White)

        End Sub
    End Class

    ''' <summary>
    ''' Takes library info from the class map; a class the library does not know is treated as a
    ''' function call class.
    ''' </summary>
    Public Sub initfromclass(c As String, col As Color)
        l = globals.mlib.class2blk(c)
        If l Is Nothing Then
            initCallerclass(c, col)
        End If

    End Sub
    Public Sub initCallerclass(c As String, col As Color)
        ' Drops the first 11 characters, the length of the "functions::" prefix initcaller2 puts
        ' on call classes, so "functions::f($,$)" yields "f($,$)".
        nameArg = c.Substring(11)
        l = New libinfoC(c, col)
        iscaller = True
        ' Call blocks have only a next slot and no nested children.
        ReDim nB(0), childy(1), childw(1)
        l.resultt = "return value"
        msg = nameArg.Split("$"c)
        If msg.Length > 1 Then
            bTopHeight = 25
            bLength += 5
            Dim b As param
            ' Adds one empty parameter per "$": msg.Length - 1 iterations, two for "f($,$)".
            For arg = 2 To msg.Length
                b = New param(Me)
                b.name = ""
                b.value = ""
                b.type = ""
                bParam.Add(b)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Builds a call block from a name and a comma-separated argument list: name "f" with "x, y"
    ''' gives nameArg "f($,$)" and two parameters made from "x" and " y". A blank list leaves
    ''' nameArg as the name alone.
    ''' </summary>
    Public Function initcaller1(nam As String, par As String, col As Color) As String
        nameArg = nam
        Dim al As New List(Of String)
        par = par.Trim
        If par > "" Then
            For Each s As String In par.Split(","c)
                al.Add("$")
                bParam.Add(New param(Me, s))
            Next
        End If
        If al.Count > 0 Then nameArg &= String.Format("({0})", vpwidget.globals.joinc(al, ","))
        Return initcaller2(col)
    End Function
    ''' <summary>
    ''' Parses a call written as text, splitting arguments on commas at depth 1 only, so nested
    ''' calls stay whole. For "f(a, g(b,c))" the text before the first "(" becomes the name, the
    ''' parameters are "a" and " g(b,c)", and nameArg ends as "f($,$)". "f()" yields "f" with no
    ''' parameters, and text without parentheses becomes the name unchanged. The color comes from
    ''' the import list's lookup of the final nameArg.
    ''' </summary>
    Public Function initcaller(st As String) As String
        Dim depth As Integer
        Dim pl As List(Of String)
        Dim sb As New Text.StringBuilder
        pl = New List(Of String)
        For Each ch As Char In st
            Select Case ch
                Case "("c
                    depth += 1
                    If depth = 1 Then
                        nameArg = sb.ToString
                        sb = New Text.StringBuilder
                        ' The opening parenthesis of the list is not kept in any argument.
                        Continue For
                    End If
                Case ")"c
                    ' A closing parenthesis at depth 1 ends the argument list; an empty last piece
                    ' is added only when earlier arguments exist, so "f()" gets none. Depth is not
                    ' lowered on this path.
                    If depth = 1 Then
                        If pl.Count > 0 OrElse sb.ToString.Trim > "" Then
                            pl.Add("$")
                            bParam.Add(New param(Me, sb.ToString))
                        End If
                        sb = New Text.StringBuilder
                        Continue For
                    End If
                    ' Closing a nested parenthesis returns to the outer level, and the character
                    ' stays in the current argument.
                    depth -= 1
                Case ","c
                    If depth = 1 Then
                        pl.Add("$")
                        bParam.Add(New param(Me, sb.ToString))
                        sb = New Text.StringBuilder
                        Continue For
                    End If
            End Select
            sb.Append(ch)
        Next
        If nameArg = "" Then nameArg = sb.ToString
        If pl.Count > 0 Then nameArg &= String.Format("({0})", vpwidget.globals.joinc(pl, ","))
        Dim cb As blockC = Nothing
        Return initcaller2(globals.importL.callercolor(nameArg, cb))
    End Function
    ''' <summary>
    ''' Turns this block into a function call block of class "functions::" plus nameArg with only a
    ''' next slot, and returns the final nameArg.
    ''' </summary>
    Public Function initcaller2(col As Color) As String
        iscaller = True
        l = New libinfoC("functions::" & nameArg, col)
        ReDim nB(0), childy(1), childw(1)
        l.resultt = "return value"
        msg = nameArg.Split("$"c)
        If msg.Length > 1 Then
            bTopHeight = 25
            bLength += 5
        End If
        Return nameArg
    End Function
    ''' <summary>
    ''' Flags the import list to recheck functions when this block defines a function.
    ''' </summary>
    Public Sub functch()
        If l.definef Then globals.importL.checkfunctions = True
    End Sub
    ''' <summary>
    ''' The custom gui passes an event kind as sender: 0 move, 1 button down, 2 button up, each
    ''' forwarded to the sheet with the original arguments.
    ''' </summary>
    Public Sub mousee(sender As Object, e As MouseEventArgs) Handles cgui.mouseevt
        Select Case CInt(sender)
            Case 0
                globals.sheet.MouseMovee(sender, e)
            Case 1
                globals.sheet.MouseDowne(sender, e)
            Case 2
                globals.sheet.MouseUpe(sender, e)
        End Select
    End Sub
    ''' <summary>
    ''' A name starting with "varlist" carries the variable name after those seven characters;
    ''' otherwise var names a parameter whose value holds the variable to set, and an unknown
    ''' parameter name is ignored.
    ''' </summary>
    Private Sub cgui_setVarE(var As String, value As Object) Handles cgui.setVarE
        If var.StartsWith("varlist") Then
            globals.sheet.send12(var.Substring(7), CStr(value))
            Return
        End If
        Dim p As param = paramNamed(var)
        If p Is Nothing Then Return
        globals.sheet.send12(p.value, CStr(value))
    End Sub
    ''' <summary>
    ''' Applies the value to every parameter with that name, then refreshes the sheet once, even
    ''' when none matched.
    ''' </summary>
    Private Sub cgui_setParamE(var As String, value As String) Handles cgui.setParamE
        For Each p As param In bParam
            If p.name = var Then action.doparam(p, value, -1, True, True)
        Next
        globals.sheet.doUrefresh("cgui update")
    End Sub
    ''' <summary>
    ''' Walks upward through prevB, or myContainer when there is no prevB, until a function
    ''' definition block answers from its funInfo; a top block that defines no function gives False.
    ''' </summary>
    Public Function localscontains(v As String) As Boolean
        If l.definef Then Return funInfo.contains(v)
        If prevB IsNot Nothing Then Return prevB.localscontains(v)
        Return myContainer IsNot Nothing AndAlso myContainer.localscontains(v)
    End Function
    ''' <summary>
    ''' Appends this block's node to parentX, with child slots nested as child1..childN elements
    ''' and, when below is true, the following chain after it. When limit is given only blocks in
    ''' that list are written. Any error is rethrown with the block name prepended.
    ''' </summary>
    Public Function getXmlforkids(parentX As XmlElement, limit As List(Of blockC), dom As XmlDocument, below As Boolean, livedit As Boolean) As XmlElement
        Dim b As blockC
        Dim kx, x As XmlElement
        Dim icode(), ocode() As String
        Try
            x = Me.xml(True, dom, True, livedit)
            ' A library block's visual has no value (param's xml setter), so it has no code yet.
            If vp IsNot Nothing AndAlso Not islib Then
                ocode = Nothing
                icode = vp.getcode(ocode)
                If icode IsNot Nothing Then x.SetAttribute("icode", vpwidget.globals.joind(icode, vpwidget.globals.vbCrLF))
                If ocode IsNot Nothing Then x.SetAttribute("ocode", vpwidget.globals.joind(ocode, vpwidget.globals.vbCrLF))
            End If
            ' An element is created for every slot, even an empty one, so slot numbers survive a
            ' round trip.
            For i As Integer = 1 To nkids
                b = nB(i)
                kx = dom.CreateElement("child" & i)
                x.AppendChild(kx)
                If b IsNot Nothing Then
                    If limit Is Nothing OrElse limit.Contains(b) Then
                        b.getXmlforkids(kx, limit, dom, True, livedit)
                    End If
                End If
            Next
            ' Appended before the following chain is written, so sibling order in parentX matches
            ' chain order.
            parentX.AppendChild(x)
            b = nB(0)
            If b Is Nothing Then
            ElseIf limit Is Nothing OrElse limit.Contains(b) Then
                If below Then
                    ' The block after a start block is nested in child0 under this node; after any
                    ' other block it becomes a sibling in parentX.
                    If l.startT > "" Then
                        kx = dom.CreateElement("child0")
                        b.getXmlforkids(kx, limit, dom, True, livedit)
                        x.AppendChild(kx)
                    Else
                        b.getXmlforkids(parentX, limit, dom, True, livedit)
                    End If
                End If
            End If
            Return x
        Catch ex As Exception
            Throw New Exception("Problem getting xml for:" & nameArg & ":" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Positions are stored relative to globals.libx, shapes 0 and 5 are left out, and library
    ''' attributes are added only when dol is true. A missing class name is generated through the
    ''' library and stored in l.clas as a side effect.
    ''' </summary>
    Public Function getasxmlnode(xdoc As XmlDocument, dol As Boolean, livedit As Boolean) As XmlElement
        Dim p As param
        Dim x As XmlElement = xdoc.CreateElement("node")
        x.SetAttribute("name", nameArg)
        If nkids <> 0 Then x.SetAttribute("kids", nkids.ToString)
        If Not shape = 0 And Not shape = 5 Then x.SetAttribute("shape", shape.ToString)
        x.SetAttribute("pos", String.Format("{0} {1}", bx - globals.libx, by))
        x.SetAttribute("id", CStr(id))
        Dim cc As ColorConverter
        For Each p In bParam
            x.AppendChild(p.createxmlnode(xdoc, livedit))
        Next
        x.SetAttribute("help", help)
        x.SetAttribute("code", code)
        If collapsed Then x.SetAttribute("collapse", "true")
        If iscaller Then x.SetAttribute("iscaller", "true")
        If l.clas Is Nothing Then l.clas = globals.mlib.makeclass(Me)
        x.SetAttribute("class", l.clas)
        If commented Then x.SetAttribute("commented", "true")
        If Not dol Then Return x
        With l
            If globals.cguif.ContainsKey(nameArg) Then x.SetAttribute("dll", globals.cguif(nameArg))
            If .datatype > "" Then x.SetAttribute("datatype", .datatype)
            If .req > "" Then x.SetAttribute("req", .req)
            If .extra > "" Then x.SetAttribute("extra", .extra)
            If .data > "" Then x.SetAttribute("data", .data)
            If .startT > "" Then x.SetAttribute("start", .startT)
            If .family > "" Then x.SetAttribute("family", .family)
            ' A result of a single space writes no attribute, while an empty result is still
            ' written.
            If .resultt <> " " Then x.SetAttribute("result", .resultt)
            If .must > "" Then x.SetAttribute("must", .must)
            cc = New ColorConverter
            x.SetAttribute("color", cc.ConvertToString(.bcolor))
            If .type > "" Then x.SetAttribute("type", .type)
            If .old > "" Then x.SetAttribute("oldcode", .old)
        End With
        Return x
    End Function
    ''' <summary>
    ''' The getter serializes through getasxmlnode. The setter rebuilds the block from a node:
    ''' label, child slots, flags, library info when doL is true, shape, required object, position
    ''' and parameters, ending with initFile. Without doL, l must already be set because the shape
    ''' and req steps read it.
    ''' </summary>
    Default Public Property xml(newid As Boolean, dom As XmlDocument, doL As Boolean, Optional livedit As Boolean = False) As XmlElement
        Get
            Return getasxmlnode(dom, doL, livedit)
        End Get
        Set(value As XmlElement)
            nameArg = value.GetAttribute("name")
            ' For this target, "pin" words are removed from labels, "pin $" becomes "get $", and
            ' the label "$ ($) locals:$" becomes a bare "$".
            If vpwidget.globals.d.id = 4 Then
                nameArg = If(nameArg = "pin $", "get $", nameArg.Replace("pin", ""))
                If nameArg = "$ ($) locals:$" Then nameArg = "$"
            End If
            Dim p As param
            Dim x As XmlElement
            Dim s As String = value.GetAttribute("kids")
            If s > "" Then nkids = vpwidget.globals.vali(s)
            ' The arrays are reallocated, so any previous children are dropped; switchto saves and
            ' restores nB around this for that reason.
            ReDim nB(nkids), childy(nkids + 1), childw(nkids + 1)
            Dim parts() As String
            Dim m As Match
            For i As Integer = 0 To nkids
                childw(i) = 20
            Next
            collapsed = value.GetAttribute("collapse") = "true"
            help = value.GetAttribute("help")
            code = value.GetAttribute("code")
            iscaller = value.HasAttribute("iscaller")
            commented = value.HasAttribute("commented")
            If doL Then
                If l Is Nothing Then l = New libinfoC
                With l
                    .family = value.GetAttribute("family")
                    .startT = value.GetAttribute("start")
                    .resultt = If(value.HasAttribute("result"), value.GetAttribute("result"), "")
                    .clas = value.GetAttribute("class")
                    If .clas = "" Then .clas = code & nameArg
                    ' supports starts at 1, and each per-target attribute below adds one bit and
                    ' stores its text in that target's translation table under the class name.
                    .supports = 1
                    ' A missing translation table ends the remaining entries silently instead of
                    ' failing the load.
                    Try
                        s = value.GetAttribute("b")
                        If s > "" Then
                            globals.trans(vplib.bsC.text)(.clas) = s
                            .supports = .supports Or 2
                        End If
                        s = value.GetAttribute("t")
                        If s > "" Then
                            globals.trans(vplib.asebaC.text)(.clas) = s
                            .supports = .supports Or 256
                        End If
                        s = value.GetAttribute("a")
                        If s > "" Then
                            globals.trans(vplib.arduinoC.text)(.clas) = s
                            .supports = .supports Or 8
                        End If
                        s = value.GetAttribute("p")
                        If s > "" Then
                            globals.trans(vplib.picaxeC.text)(.clas) = s
                            .supports = .supports Or 4
                        End If
                        s = value.GetAttribute("n")
                        If s > "" Then
                            globals.trans(vplib.nxtC.text)(.clas) = s
                            .supports = .supports Or 16
                        End If
                        ' These two targets always use the block's own code as their translation.
                        globals.trans(vplib.PropellerC.text)(.clas) = code
                        globals.trans(vplib.rpiC.text)(.clas) = code
                    Catch
                    End Try
                    .type = value.GetAttribute("type")
                    .req = value.GetAttribute("req")
                    .old = value.GetAttribute("oldcode")
                    .data = value.GetAttribute("data")
                    .extra = value.GetAttribute("extra")
                    .datatype = value.GetAttribute("datatype")
                    .must = value.GetAttribute("must")
                    s = value.GetAttribute("color")
                    Try
                        ' Blocks without a translation for the current target are still loaded but
                        ' hidden from the library.
                        If Not globals.trans(vpwidget.globals.d.name).ContainsKey(.clas) Then hideFromLib = True
                    Catch ex As Exception
                        Console.Write("***")
                    End Try
                    If .level > globals.ulevel Then hideFromLib = True
                    If help = "" Then help = nameArg
                    If s > "" Then .setcolor(Color.FromName(s))
                    If .clas = "block.function" Then .definef = True
                End With
            End If
            With l
                ' The explicit shape is overridden: a result starting with "+" gives 4, a start
                ' keyword gives 3, and the start keyword "import" gives 7.
                shape = vpwidget.globals.vali(value.GetAttribute("shape"))
                If .resultt.StartsWith("+") Then shape = 4
                If .startT > "" Then
                    shape = 3
                    If .startT = "import" Then shape = 7
                End If
                ' Infers the required object from code: "_serial.write" matches the first pattern
                ' and gives "_serial"; "_lcd_print" has no dot, so the second pattern's lazy match
                ' stops at the next underscore and gives "_lcd".
                If .req = "" Then
                    m = Regex.Match(code, "^(_\w+?)\..+")
                    If m.Success Then
                        .req = m.Groups(1).Value
                    Else
                        m = Regex.Match(code, "^(_\w+?)[\._].+")
                        If m.Success Then .req = m.Groups(1).Value
                    End If
                End If
            End With
            s = value.GetAttribute("pos")
            If s > "" Then
                ' pos holds x and y separated by whitespace.
                parts = s.Split()
                bx = vpwidget.globals.vali(parts(0))
                by = vpwidget.globals.vali(parts(1))
            End If
            ' Every element not named child... is read as a parameter; child elements are skipped
            ' here.
            bParam.Clear()
            For Each x In value.ChildNodes
                If x.Name.StartsWith("child") Then Continue For
                p = New param(Me)
                p(dom, False, newid) = x
                bParam.Add(p)
            Next
            initFile()
        End Set
    End Property
    ''' <summary>
    ''' Finishes a block after loading: recomputes label pieces and size, measures list blocks,
    ''' creates and primes the custom gui for shape 6, and activates the visual.
    ''' </summary>
    Public Sub initFile()
        Dim m As Match
        Dim t As Type
        Dim cn As String
        Dim p As param
        msg = nameArg.Split("$"c)
        If bParam.Count > 0 Then
            bTopHeight = 25
            bLength += 5
        End If
        ' Non-library blocks get a length of header plus 20 pixels per child slot, so a header of
        ' 25 with two slots gives 65.
        If Not islib Then bLength = bTopHeight + 20 * nkids
        If l.extra = "list" Then measure(vpwidget.globals.extd.gfxnull, bx + 5)
        If shape = 6 AndAlso Not islib Then
            ' The gui name is the text between the first "{" and the next ":" in code; an unknown
            ' name aborts with an exception, while failures inside the gui are only reported.
            m = Regex.Match(code, "{(.+?):")
            cn = m.Groups(1).Value
            If Not globals.cguil.ContainsKey(cn) Then Throw New Exception("Couldn't find custom code for:" & cn)
            t = globals.cguil(cn)
            cgui = CType(Activator.CreateInstance(t), gui)
            cgui.myblock = Me
            cgui.basedir = If(Not vpwidget.globals.extd.idem, vpwidget.globals.extd.appdir, globals.pcmb(New String() {vpwidget.globals.extd.visdir, "v4base"})) & Path.DirectorySeparatorChar
            cgui.init()
            Try
                ' Font, brush and each parameter are pushed before the initialize state,
                ' activation and a first static draw.
                cgui.updateParameter("font", vplib.Globals.bfont)
                cgui.updateParameter("brush", l.bbrush)
                For Each p In bParam
                    Try
                        cgui.updateParameter(p.name, p.value)
                    Catch ex1 As Exception
                        Throw New Exception("could not update parameter: " & p.name & " with " & p.value & " because " & ex1.Message)
                    End Try
                Next
                cgui.changeState("initialize")
                cgui.activate()
                cgui.drawStatic(vpwidget.globals.extd.gfxnull)
            Catch ex2 As Exception
                vpwidget.globals.extd.msg("Problem initializing mygui block:" & cgui.name & ", " & ex2.Message, "Error")
            End Try
        End If
        If Not vp Is Nothing And Not islib Then vp.activate()
    End Sub
    ''' <summary>
    ''' Walks the tree feeding requirements and live-edit controls to the code generator; a
    ''' commented block skips itself and its child slots, but the chain continues through nB(0).
    ''' When globals.doAddID is set, pifo.nb counts each visited block. Any exception ends this
    ''' branch silently.
    ''' </summary>
    Public Sub updateAllCG(cg As codeGenC)
        Try
            If Not commented Then
                updateCGlivEdit(cg)
                For i As Integer = 1 To nkids
                    If nB(i) IsNot Nothing Then nB(i).updateAllCG(cg)
                Next
            End If
            If nB(0) IsNot Nothing Then nB(0).updateAllCG(cg)
            If globals.doAddID Then globals.pifo.nb += 1
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Registers what this block needs with the code generator: the visual's tracked variables,
    ''' must and extra entries, required objects and parameter bookkeeping.
    ''' </summary>
    Public Sub updateCGlivEdit(cg As codeGenC)
        Dim s, item As String
        Dim p As param
        Dim key, pv, vn As String
        Try
            If vp IsNot Nothing Then cg.trackDatVar(vp.getdat(), vp.getvar())
            With l
                If .must > "" Then cg.cgd("must").Add(.must)
                If .extra > "" Then
                    ' For an array block the first parameter loses its first and last characters
                    ' and the rest is split on commas, so "{1,2,3}" adds "1", "2" and "3".
                    If .extra = "array" AndAlso bParam(0).value.Length > 1 Then
                        s = bParam(0).value
                        s = s.Substring(1, s.Length - 2)
                        For Each item In s.Split(","c)
                            cg.cgd("array").Add(item)
                        Next
                    Else
                        cg.cgd("extra").Add(.extra)
                    End If
                End If
                If .req > "" Then
                    ' Each required object is added once, keeping first-seen order.
                    For Each item In .req.Split(","c)
                        If Not cg.reql.Contains(item) Then cg.reql.Add(item)
                    Next
                End If
                ' With live-edit numbering active, each qualifying parameter gets the next control
                ' number: starting at 3, two qualifying parameters get 3 and 4 and the counter
                ' ends at 5; the others get -1.
                If cg.liveedit > -1 Then
                    If cgui Is Nothing Then
                        For Each p In bParam
                            If p.updateCGliveEdit(cg) Then
                                p.controln = cg.liveedit
                                cg.liveedit += 1
                                cg.controlVars.Add(p)
                            Else
                                p.controln = -1
                            End If
                        Next
                    Else
                        ' For a custom gui, each value key names a parameter whose value lists
                        ' variable names, each tracked individually.
                        For Each key In CType(cgui.values, Dictionary(Of String, Object)).Keys
                            pv = getParam(key)
                            For Each vn In pv.Split(","c)
                                If vn.Trim > "" Then cg.trackvar(vn)
                            Next
                        Next
                    End If
                Else
                    For Each p In bParam
                        p.updateCGliveEdit(cg)
                    Next
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub
    Public Function getParam(nam As String) As String
        For Each p As param In bParam
            If p.name = nam Then Return p.value
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Serializes a selection into a many element with one chain per top block, a block whose prevB
    ''' and myContainer are both outside globals.selected. Top block positions are made relative to
    ''' the smallest x and y among them. Output is limited to the selection, except that a collapsed
    ''' top block is expanded, written whole, collapsed again and its chain marked collapsed="1".
    ''' </summary>
    Public Shared Function makexml(bl As List(Of blockC)) As XmlElement
        Dim b, sb As blockC
        Dim many, chain, nx As XmlElement
        Dim found As Boolean
        Dim tops As New List(Of blockC)
        Dim minx As Integer = Integer.MaxValue
        Dim miny As Integer = minx
        Dim lim As List(Of blockC)
        Dim wasCollapsed As Boolean
        For Each b In bl
            found = False
            For Each sb In globals.selected
                If b.prevB Is sb OrElse b.myContainer Is sb Then found = True
            Next
            If Not found Then
                tops.Add(b)
                minx = Math.Min(minx, b.bx)
                miny = Math.Min(miny, b.by)
            End If
        Next
        many = globals.dom.CreateElement("many")
        For Each sb In tops
            wasCollapsed = False
            lim = globals.selected
            If sb.collapsed Then
                wasCollapsed = True
                sb.expand()
                lim = Nothing
            End If
            chain = globals.dom.CreateElement("chain")
            many.AppendChild(chain)
            nx = sb.getXmlforkids(chain, lim, globals.dom, True, False)
            nx.SetAttribute("pos", String.Format("{0} {1}", sb.bx - minx, sb.by - miny))
            If wasCollapsed Then
                sb.collapse()
                chain.SetAttribute("collapsed", "1")
            End If
        Next
        Return many
    End Function
    ''' <summary>
    ''' The block this one hangs from, preferring prevB over myContainer; Nothing for a top block.
    ''' </summary>
    Public Function prevcon() As blockC
        If prevB IsNot Nothing Then Return prevB
        If myContainer IsNot Nothing Then Return myContainer
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a text signature of the link structure below this block. A top block starts with
    ''' ".&lt;-&gt;", or ".&lt;-" when given a block, then its name; a linked block given Nothing
    ''' starts with its parent's name and "-&gt;"; being given itself yields "circ". Each filled
    ''' slot appends "-i-" and the child's signature, so top block A followed by B gives
    ''' ".&lt;-&gt;A-0-".
    ''' </summary>
    Public Function connect(inb As blockC) As String
        Dim s As String = ""
        If prevB Is Nothing And myContainer Is Nothing Then
            s = If(inb Is Nothing, ".<->", ".<-") & nameArg
        ElseIf inb Is Nothing Then
            s = prevcon().nameArg & "->" & nameArg
        ElseIf inb Is Me Then
            s = "circ"
        ElseIf inb Is myContainer Then
            s = "<->" & nameArg
        End If
        For i As Integer = 0 To nkids
            If nB(i) IsNot Nothing Then s = s & "-" & i & "-" & nB(i).connect(Me)
        Next
        Return s
    End Function
    ''' <summary>
    ''' A function block jumps to its definition on the sheet, loading the defining file first when
    ''' it is imported; a block that requires an object opens that object's source and goes to the
    ''' code; otherwise the current target's translation is shown in a message, or a notice that
    ''' none exists.
    ''' </summary>
    Public Sub viewcode()
        Dim fn As String = ""
        Dim folder, fp, txt, title As String
        Dim fb As blockC
        Dim o As objC
        If l.clas.StartsWith("function") Then
            Dim rs As importedC.resolveC = globals.importL.resolve(nameArg)
            If rs.b IsNot Nothing Then
                globals.sheet.center(rs.b)
                globals.selected.Clear()
                globals.selected.Add(rs.b)
                globals.sheet.dorefresh("showmsg", False)
                Return
            End If
            If rs.imp IsNot Nothing Then
                files.load12b(False, True, rs.imp.file, Path.GetDirectoryName(rs.imp.file), False, False, True)
                fb = globals.sheet.findF(nameArg)
                If fb IsNot Nothing Then
                    globals.sheet.center(fb)
                    globals.selected.Clear()
                    globals.selected.Add(fb)
                    globals.sheet.dorefresh("showmsg", False)
                    Return
                End If
            End If
        ElseIf l.req > "" Then
            If globals.mlib.objL.ContainsKey(l.req) Then
                o = globals.mlib.objL(l.req)
                If o.fullfile > "" Then
                    fn = o.fullfile
                Else
                    ' Without a full path, the object's file with the .spin extension is searched
                    ' in each library folder in order, taking the first that exists.
                    For Each folder In vpwidget.globals.extd.ldir
                        fp = globals.pcmb(New String() {folder, o.file & ".spin"})
                        If File.Exists(fp) Then
                            fn = fp
                            Exit For
                        End If
                    Next
                End If
            End If
            If fn > "" Then
                vsrc0.viewcode(fn, "", False)
                globals.mm.vs.gofunc(code)
                Return
            End If
        End If
        txt = "Sorry, no code available"
        title = "No code available"
        Try
            txt = globals.trans(vpwidget.globals.d.name)(l.clas)
            title = "Equivalent code"
        Catch ex As Exception
        End Try
        vpwidget.globals.extd.msg(txt, title)
    End Sub
    ''' <summary>
    ''' Hides every linked block recursively, including the chain through nB(0).
    ''' </summary>
    Public Sub blksrmcontract()
        For Each b As blockC In nB
            If b IsNot Nothing Then
                b.shown = False
                b.blksrmcontract()
            End If
        Next
    End Sub
    Public Sub blksaddexpand()
        For Each b As blockC In nB
            If b IsNot Nothing Then
                b.shown = True
                b.blksaddexpand()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only a collapsed start block can expand; its blocks are then raised to the end of the block
    ''' list.
    ''' </summary>
    Public Sub expand()
        If collapseactions() <> ",Expand" Then Return
        collapsed = False
        blksaddexpand()
        raise()
        globals.dbgblk("expand")
    End Sub
    Public Sub collapse()
        If collapseactions() <> ",Collapse" Then Return
        collapsed = True
        blksrmcontract()
        globals.dbgblk("collapse")
    End Sub
    ''' <summary>
    ''' Menu text for the collapse state: ",Collapse" or ",Expand" for start blocks and "," for all
    ''' others; expand and collapse compare against these exact strings.
    ''' </summary>
    Public Function collapseactions() As String
        If l.startT > "" Then
            If Not collapsed Then Return ",Collapse"
            Return ",Expand"
        End If
        Return ","
    End Function
    ''' <summary>
    ''' Places b in this container at its current position: reuses b's slot if present, else the
    ''' first empty slot from 1, else a new slot after nkids, growing the arrays. The slot stores
    ''' b's offset from this block, and b records this block as its container.
    ''' </summary>
    Public Sub addkidtoBackground(b As blockC)
        If b Is Nothing Then Return
        Dim a As Integer = Array.IndexOf(nB, b)
        If a = -1 Then
            ' When no slot is empty the loop ends with a equal to nkids + 1, which triggers the
            ' growth below.
            For a = 1 To nkids
                If nB(a) Is Nothing Then Exit For
            Next
        End If
        If a > nkids Then
            nkids = a
            ReDim Preserve nB(a), childy(a + 1), childw(a + 1)
        End If
        childw(a) = b.bx - bx
        childy(a) = b.by - by
        nB(a) = b
        b.myContainer = Me
    End Sub
    ''' <summary>
    ''' Links b into slot p. A block already in any slot is left alone; a custom gui block holds
    ''' children by offset like a container, growing to slot p if needed, while other blocks make b
    ''' follow this one through prevB. Passing Nothing clears slot p.
    ''' </summary>
    Public Sub addchild(p As Integer, b As blockC)
        If b IsNot Nothing Then
            For Each a As blockC In nB
                If a Is b Then Return
            Next
            If cgui IsNot Nothing Then
                If p > nkids Then
                    nkids = p
                    ReDim Preserve nB(p), childy(p + 1), childw(p + 1)
                End If
                childw(p) = b.bx - bx
                childy(p) = b.by - by
                nB(p) = b
                b.myContainer = Me
                Return
            End If
            b.prevB = Me
        End If
        nB(p) = b
    End Sub
    ''' <summary>
    ''' Slot index this block occupies in prevB, or -1 without a prevB.
    ''' </summary>
    Public Function attachedwhere() As Integer
        If prevB Is Nothing Then Return -1
        Return Array.IndexOf(prevB.nB, Me)
    End Function
    ''' <summary>
    ''' Clears only the parent's slot; prevB still points at the old parent.
    ''' </summary>
    Public Sub unlinkPrev()
        Dim a As Integer = attachedwhere()
        If a > -1 Then prevB.nB(a) = Nothing
    End Sub
    Public Property loc As Point
        Get
            Return New Point(bx, by)
        End Get
        Set(value As Point)
            bx = value.X
            by = value.Y
        End Set
    End Property
    ''' <summary>
    ''' Moves the linked blocks and then this block to the end of globals._blks, so the block ends
    ''' up after everything attached to it; blocks absent from the list are not added.
    ''' </summary>
    Public Sub raise()
        For Each b As blockC In nB
            If b IsNot Nothing Then b.raise()
        Next
        If globals._blks.Contains(Me) Then
            globals._blks.Remove(Me)
            globals._blks.Add(Me)
        End If
    End Sub
    ''' <summary>
    ''' Covers only the header, one pixel taller than bTopHeight; the setter subtracts that pixel
    ''' back.
    ''' </summary>
    Public Property rect As Rectangle
        Get
            Return New Rectangle(bx, by, bWidth, bTopHeight + 1)
        End Get
        Set(value As Rectangle)
            bx = value.X
            by = value.Y
            bWidth = value.Width
            bTopHeight = value.Height - 1
        End Set
    End Property
    ''' <summary>
    ''' Point where b would attach: above by b's length for -1, at the bottom for 0 and for slots
    ''' above 1, and inside the header indented 10 for slot 1.
    ''' </summary>
    Public Function attachpoint(a As Integer, b As blockC) As Point
        Dim c As New Point(bx, by)
        Select Case a
            Case -1
                c.Y -= b.bLength
            Case 0
                c.Y += bLength
            Case 1
                c.Y += bTopHeight
                c.X += 10
            Case Else
                c.Y += bLength
        End Select
        Return c
    End Function
    ''' <summary>
    ''' Moves this block and its chain by xd and yd, stopping before endB, at the chain's end when
    ''' endB is Nothing, or after 1001 blocks, which bounds a cyclic chain. endB must be Nothing or
    ''' further down this chain.
    ''' </summary>
    Public Sub adjust(xd As Integer, yd As Integer, endB As blockC)
        Dim b As blockC = Me
        Dim n As Integer
        Do
            b.bx += xd
            b.by += yd
            b = b.nB(0)
            n += 1
        Loop While n <= 1000 AndAlso b IsNot endB
    End Sub
    ''' <summary>
    ''' Adds every block reachable through nB to the selection, without duplicates.
    ''' </summary>
    Public Sub selecttail()
        For Each b As blockC In nB
            If b Is Nothing Then Continue For
            If Not globals.selected.Contains(b) Then globals.selected.Add(b)
            b.selecttail()
        Next
    End Sub
    ''' <summary>
    ''' Index of the first parameter whose box contains the point, and also 0 when none does.
    ''' </summary>
    Public Function findParamFor(x As Integer, y As Integer) As Integer
        Dim n As Integer
        For Each p As param In bParam
            If (New Rectangle(p.xv, p.y, p.dx, p.height)).Contains(x, y) Then Return n
            n += 1
        Next
        Return 0
    End Function
    ''' <summary>
    ''' Searches drop targets for this dragged block: from its header center and half sizes in
    ''' sheet-offset coordinates, every shown block other than itself and its nested blocks is asked
    ''' through touches to record the closest parameter in globals.drag.
    ''' </summary>
    Public Sub findDest()
        Dim c As blockC
        Dim cx As Integer = bx + globals.sheet.X + bWidth \ 2
        Dim cy As Integer = by + globals.sheet.Y + bTopHeight \ 2
        For Each b As blockC In New blksrev
            If b IsNot Me Then
                If Not b.shown Then Continue For
                c = b.myContainer
                Do While c IsNot Nothing
                    ' Continue For skips the outer candidate when this block encloses it, so a
                    ' block cannot be dropped into itself.
                    If c Is Me Then Continue For
                    c = c.myContainer
                Loop
                b.touches(cx, cy, bWidth \ 2, bTopHeight \ 2)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Tests dockable parameters, including those of blocks already inside them, against a box
    ''' centered at tx,ty. A parameter counts when the boxes overlap, and its Manhattan distance
    ''' between centers replaces the stored attachment only if smaller. With th 10 and tw 40, a
    ''' parameter 16 high and 30 wide centered at 100,50 accepts a center at 120,55 with distance
    ''' 25.
    ''' </summary>
    Public Sub touches(tx As Integer, ty As Integer, tw As Integer, th As Integer)
        Dim d As Integer
        For Each p As param In bParam
            With p
                If .candock() Then
                    If .iblock IsNot Nothing Then
                        For Each b As blockC In .iblock
                            b.touches(tx, ty, tw, th)
                        Next
                    End If
                    If Math.Abs(ty - .ymid) < th + .height \ 2 AndAlso Math.Abs(tx - .xmid) < tw + .dx \ 2 Then
                        d = Math.Abs(ty - .ymid) + Math.Abs(tx - .xmid)
                        With globals.drag
                            If d < .att.dist Then
                                ' A parameter target clears any block target, so the drop goes
                                ' into the parameter.
                                .att.blk = Nothing
                                .att.dist = d
                                .att.param = p
                            End If
                        End With
                    End If
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' cb becomes this block when the point is inside its outline. A background gui first offers
    ''' the point to its contained blocks; any custom gui then updates its mode and returns a new
    ''' parameter as a non-null marker. Other blocks set a hand cursor only when the caller passed a
    ''' cursor, and delegate to the first parameter box that yields a result.
    ''' </summary>
    Public Function processCursor(x As Integer, y As Integer, ByRef cb As blockC, Optional ByRef mc As Cursor = Nothing, Optional ByRef idx As Integer = 0) As param
        Dim res As param = Nothing
        If contains(x, y) Then
            cb = Me
            If cgui IsNot Nothing Then
                Dim mr As moveres
                If nameArg = "background" Then
                    For Each k As blockC In nB
                        If k IsNot Nothing Then res = k.processCursor(x, y, cb, mc, idx)
                        If res IsNot Nothing Then Return res
                    Next
                End If
                mr = cgui.onMove(New Point(x, y))
                mc = mr.curs
                cgui.mode = mr.mode
                Return New param(Me)
            End If
            If mc IsNot Nothing Then mc = Cursors.Hand
            For Each p As param In bParam
                If (New Rectangle(p.xv, p.y, p.dx, p.height)).Contains(x, y) Then
                    res = p.processCursor(x, y, cb, mc, idx)
                    If res IsNot Nothing Then Exit For
                End If
            Next
        End If
        Return res
    End Function
    ''' <summary>
    ''' Replaces this block with variant newn of its family, keeping position, islib, children and
    ''' same-named parameter objects. Parameters are saved in familyvalues first because the xml
    ''' setter rebuilds bParam and reallocates nB, and kids is put back afterwards for the same
    ''' reason.
    ''' </summary>
    Public Sub switchto(newn As Integer)
        Dim wasLib As Boolean
        Dim ox As Integer
        Dim dom As New XmlDocument
        wasLib = islib
        Dim oy As Integer
        Dim kids() As blockC
        Dim p As param
        Dim src As blockC = globals.mlib.families(gfamily())(newn)
        If familyvalues Is Nothing Then familyvalues = New Dictionary(Of String, param)
        For Each p In bParam
            familyvalues(p.name) = p
        Next
        kids = nB
        ox = bx
        oy = by
        l = src.l
        Me.xml(True, dom, False, False) = src.xml(True, dom, False, False)
        bx = ox
        by = oy
        islib = wasLib
        For i As Integer = 0 To bParam.Count - 1
            If familyvalues.ContainsKey(bParam(i).name) Then bParam(i) = familyvalues(bParam(i).name)
        Next
        nB = kids
    End Sub
    ''' <summary>
    ''' Id for the first block in globals._blks that holds a breakpoint, searching blocks inside
    ''' parameters too, or -1 when there is none.
    ''' </summary>
    Public Shared Function getbrk() As Integer
        Dim bb As Integer = -1
        For Each b As blockC In globals._blks
            If b.getbrk2(bb) Then Exit For
        Next
        Return bb
    End Function
    Public Function getbrk2(ByRef bb As Integer) As Boolean
        If breakpoint Then
            ' A breakpoint on a chain head that has a next block reports the next block's id
            ' instead.
            bb = If(prevB Is Nothing And Not nB(0) Is Nothing, nB(0).id, id)
            Return True
        End If
        For Each p As param In bParam
            If p.iblock IsNot Nothing Then
                For Each b As blockC In p.iblock
                    If b.getbrk2(bb) Then Return True
                Next
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Clears this block's breakpoint and those of blocks nested in its parameters; chained and
    ''' child-slot blocks are not visited.
    ''' </summary>
    Public Sub clearbk()
        breakpoint = False
        For Each p As param In bParam
            If p.iblock IsNot Nothing Then
                For Each b As blockC In p.iblock
                    b.clearbk()
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' labelt gets category, syntax line and help text; detailt gets the parameter count line
    ''' followed by the parameter list, or stays empty without placeholders.
    ''' </summary>
    Public Sub getdetail(ByRef labelt As String, ByRef detailt As String, ByRef bt As String)
        Dim cnt As String
        Dim h3 As String = ""
        cnt = ""
        bt = syntax(h3, cnt)
        labelt = l.cat & bt & vpwidget.globals.vbCrLF & help
        detailt = ""
        If cnt > "" Then detailt = cnt & h3
    End Sub
    ''' <summary>
    ''' Draws the hover box 20 pixels below the mouse: a call block tells whether its function was
    ''' found on the sheet, in an imported file or not at all, and other blocks use getdetail. The
    ''' box is pushed left to fit the right edge of r and moved above the cursor when it would pass
    ''' the bottom.
    ''' </summary>
    Public Sub showhelp(g As Graphics, r As Rectangle)
        Dim hdr, detail, lbl As String
        Dim pt As Point = globals.sheet.PointToClient(Cursor.Position)
        pt.Y += 20
        hdr = ""
        detail = ""
        lbl = ""
        If l Is Nothing Then Return
        If l.clas = "block.comment" Then Return
        Dim pn As Pen
        Dim r1, r2 As RectangleF
        Dim sz As Size
        Dim s1, s2 As SizeF
        If nameArg Is Nothing And Not globals.mlib.hoverbutton Is Nothing Then
            lbl = globals.mlib.hoverbutton.help
        ElseIf iscaller Then
            Dim rs As importedC.resolveC = globals.importL.resolve(nameArg)
            If rs.b IsNot Nothing Then
                lbl = "functions." & rs.b.funInfo.funcname2
                detail = "call the function"
            ElseIf rs.imp IsNot Nothing Then
                lbl = "functions." & nameArg
                detail = "call the function defined in: " & rs.imp.file
            Else
                lbl = "functions.unlinked"
                detail = "Please right click and link this block to a function"
            End If
        Else
            getdetail(lbl, detail, hdr)
        End If
        ' The label wraps at 400 pixels, or at the header's width plus one when that is wider.
        s1 = g.MeasureString(lbl, globals.mm.hovfont, CInt(Math.Max(400.0F, 1.0F + g.MeasureString(hdr, globals.mm.hovfont, 1000).Width)))
        s2 = g.MeasureString(detail, globals.mm.hovfont, 400)
        sz = New Size(CInt(Math.Max(s1.Width, s2.Width)) + 2, CInt(s1.Height + s2.Height + 2.0F))
        If pt.X + sz.Width > r.Right Then pt.X = r.Right - sz.Width
        If pt.Y + sz.Height > r.Bottom Then pt.Y -= sz.Height + 30
        r1 = New RectangleF(pt.X, pt.Y, s1.Width, s1.Height)
        r2 = New RectangleF(pt.X, pt.Y + 1 + s1.Height, s2.Width, s2.Height)
        g.FillRectangle(Brushes.LightYellow, pt.X, pt.Y, sz.Width, sz.Height)
        g.DrawRectangle(Pens.Black, pt.X, pt.Y, sz.Width, sz.Height)
        pn = New Pen(Color.Gray, 2)
        ' Two gray lines along the bottom and right edges form a shadow.
        g.DrawLine(pn, pt.X + 5, pt.Y + sz.Height + 1, pt.X + sz.Width + 2, pt.Y + sz.Height + 1)
        g.DrawLine(pn, pt.X + sz.Width + 1, pt.Y + 2, pt.X + sz.Width + 1, pt.Y + sz.Height + 2)
        pn.Dispose()
        g.DrawString(lbl, globals.mm.hovfont, Brushes.Black, r1)
        g.DrawString(detail, globals.mm.hovfont, Brushes.Gray, r2)
        g.DrawLine(Pens.Black, pt.X, pt.Y + globals.mm.hovfont.Height, pt.X + sz.Width + 1, pt.Y + globals.mm.hovfont.Height)
    End Sub
    ''' <summary>
    ''' Replaces each "$" in nameArg with the matching parameter name in angle brackets and lists
    ''' the parameters with their comments: "wait $ ms" with one parameter "time" returns "wait
    ''' &lt;time&gt; ms" and cnt "1 parameter:". Parameters beyond the "$" count are starred and add
    ''' a note about properties; bParam needs at least one entry per "$".
    ''' </summary>
    Public Function syntax(ByRef h3 As String, ByRef cnt As String) As String
        Dim extra As Boolean
        Dim s As String = ""
        h3 = ""
        Dim m As Match
        Dim n, i, pos, last As Integer
        For Each m In Regex.Matches(nameArg, "\$")
            pos = m.Index
            s &= nameArg.Substring(last, pos - last)
            last = pos + 1
            s &= String.Format("<{0}>", bParam(n).name)
            h3 = h3 & String.Format("  {0}: {1}{2}", bParam(n).name.ToUpper, bParam(n).commentt, vpwidget.globals.vbCrLF)
            n += 1
        Next
        For i = n To bParam.Count - 1
            h3 = h3 & String.Format("  *{0}*: {1}{2}", bParam(i).name.ToUpper, bParam(i).commentt, vpwidget.globals.vbCrLF)
            extra = True
        Next
        s &= nameArg.Substring(last)
        If extra Then h3 = h3 & "  *Right click on block to access Properties for custom parameters" & vpwidget.globals.vbCrLF
        If h3 > "" Then h3 = vpwidget.globals.vbCrLF & h3
        ' cnt stays empty when the label has no placeholders, even if custom parameters exist.
        cnt = If(n = 1, "1 parameter:", If(n > 1, CStr(n) & " parameters:", ""))
        Return s
    End Function
    Public Function nameid() As String
        Return String.Format("{0}:{1}", nameArg, id)
    End Function
    ''' <summary>
    ''' Family name without a leading "-" or "+"; empty when the block has no family.
    ''' </summary>
    Public Function gfamily() As String
        If l.family = "" Then Return ""
        If l.family(0) = "-" Or l.family(0) = "+" Then Return l.family.Substring(1)
        Return l.family
    End Function
    ''' <summary>
    ''' Stores the label up to the first "$", "(" or the two characters "\n", so "print $ now" gives
    ''' "print ". 100 stands for not found, so a marker at position 100 or later counts as absent.
    ''' </summary>
    Public Sub makejustname(cs As String)
        Dim m As Integer
        Dim d As Integer = cs.IndexOf("$")
        d = If(d = -1, 100, d)
        Dim p As Integer = cs.IndexOf("(")
        p = If(p = -1, 100, p)
        Dim nl As Integer = cs.IndexOf("\n")
        nl = If(nl = -1, 100, nl)
        m = Math.Min(Math.Min(d, p), nl)
        l.justname = If(m < 100, cs.Substring(0, m), cs)
    End Sub
    ''' <summary>
    ''' Shallow copy: the copy shares bParam, nB, l and the other reference fields with this block.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function
    ''' <summary>
    ''' Library info for this block's class, set by initfromclass, initcaller2 or the xml setter and
    ''' read by most methods.
    ''' </summary>
    Public l As libinfoC
    ''' <summary>
    ''' -1 takes the next number from globals.bUniqTotal and advances it; any other value is used as
    ''' given.
    ''' </summary>
    Public Sub New(Optional _id As Integer = -1)
        bTopHeight = 20
        bLength = bTopHeight
        If _id = -1 Then
            id = globals.bUniqTotal
            globals.bUniqTotal += 1
        Else
            id = _id
        End If
    End Sub
    ''' <summary>
    ''' With newid a fresh id is written back into the element before loading, so the element
    ''' changes. In idem mode library info comes from the class, with color defaulting to Red, and
    ''' the node's library attributes are skipped; otherwise they are read from the node.
    ''' </summary>
    Public Shared Function copyfromXML(c As XmlElement, newid As Boolean) As blockC
        Dim b As blockC
        If newid Then
            b = New blockC
            c.SetAttribute("id", b.id.ToString)
        Else
            b = New blockC(vpwidget.globals.vali(c.GetAttribute("id")))
        End If
        If vpwidget.globals.extd.idem Then
            Dim col As String = c.GetAttribute("color")
            col = If(col = "", "Red", col)
            b.initfromclass(c.GetAttribute("class"), Color.FromName(col))
            b(newid, New XmlDocument, False) = c
        Else
            b(newid, New XmlDocument, True) = c
        End If
        Return b
    End Function

    'examine the block parameters, and decide if value of parameter is mapped
    Public Sub calculatemapped()
        Dim ee As enumc = Nothing
        Try
            ' A parameter is mapped when its type names a known enum and its value is one of that
            ' enum's names; parameters of other types keep their flag.
            For Each p As param In bParam
                If p.type IsNot Nothing Then If globals.mlib.enumD.TryGetValue(p.type, ee) Then p.mapped = (Array.IndexOf(ee.names, p.value) > -1)
            Next
        Catch ex As Exception
            Throw New Exception("Problem reading in enum")
        End Try
    End Sub

    Public Function asList() As List(Of blockC)
        Dim m As New List(Of blockC)
        m.Add(Me)
        Return m
    End Function
    ''' <summary>
    ''' Pairs as "name=value" joined by commas, such as "a=1,b=2", or "" without parameters.
    ''' </summary>
    Public Function getParamsAsStr() As String
        Dim p As param
        Dim x As New List(Of String)
        For Each p In bParam
            x.Add(String.Format("{0}={1}", p.name, p.value))
        Next
        If x.Count = 0 Then Return ""
        Return vpwidget.globals.joinc(x, ",")
    End Function
    ''' <summary>
    ''' Ensures slot attach exists, giving a newly made slot width 20, and raises nkids to it;
    ''' existing slots and a larger nkids are kept.
    ''' </summary>
    Public Sub addkid(attach As Integer)
        If nB.Length <= attach Then
            ReDim Preserve nB(attach), childy(attach + 1), childw(attach + 1)
            childw(attach) = 20
        End If
        If nkids < attach Then nkids = attach
    End Sub
    Public Sub addparam()
        Dim p As New param(Me)
        p.type = "const"
        p.name = "condition"
        p.value = "0"
        bParam.Add(p)
    End Sub
    ''' <summary>
    ''' Returns the index of the parameter holding b among its inner blocks, setting idx to b's
    ''' position there and t to a copy of its ival list. When none holds b the result is 0, and idx
    ''' is -1 if any parameter with inner blocks was checked.
    ''' </summary>
    Public Function findParamIBlock(b As blockC, ByRef t() As String, ByRef idx As Integer) As Integer
        For i = 0 To bParam.Count - 1
            Dim p = bParam(i)
            If p.iblock Is Nothing Then Continue For
            idx = p.iblock.IndexOf(b)
            If idx <> -1 Then
                t = p.ival.ToArray
                Return i
            End If
        Next
    End Function
    ''' <summary>
    ''' Follows nB(0) to the last block of the chain, stopping early if the chain leads back to this
    ''' block.
    ''' </summary>
    Public Function tail() As blockC
        Dim af As blockC = Me, start As blockC = af
        While af.nB(0) IsNot Nothing
            af = af.nB(0)
            If af Is start Then Exit While
        End While
        Return af
    End Function
    ''' <summary>
    ''' Follows prevB to the top of the chain; myContainer is not followed.
    ''' </summary>
    Public Function head() As blockC
        Dim af As blockC = Me
        While af.prevB IsNot Nothing
            af = af.prevB
        End While
        Return af
    End Function
    Public Function getallL() As List(Of blockC)
        Dim m As New List(Of blockC)
        getall(m)
        Return m
    End Function
    ''' <summary>
    ''' Collects depth first: this block, blocks inside its parameters, each child slot with its
    ''' chains, then the following chain.
    ''' </summary>
    Public Sub getall(m As List(Of blockC))
        Dim af As blockC
        m.Add(Me)
        For Each p In bParam
            If p.iblock IsNot Nothing Then
                For Each af In p.iblock
                    af.getall(m)
                Next
            End If
        Next
        For i As Integer = 1 To nkids
            If nB(i) IsNot Nothing Then
                nB(i).getall(m)
            End If
        Next
        If nB(0) IsNot Nothing Then
            nB(0).getall(m)
        End If
    End Sub
    ''' <summary>
    ''' This block plus everything in its child slots, leaving out the chain after it; a slot
    ''' holding the same block as nB(0) is skipped too.
    ''' </summary>
    Public Function getinner() As List(Of blockC)
        Dim m As New List(Of blockC)
        Dim b As blockC
        m.Add(Me)
        For Each b In nB
            If b IsNot Nothing Then
                If b Is nB(0) Then Continue For
                b.getall(m)
            End If
        Next
        Return m
    End Function
    Public Function countVisibleParams() As Integer
        For Each p In bParam
            If p.hide Then Continue For
            countVisibleParams += 1
        Next
    End Function
    ''' <summary>
    ''' Offers this block's top-left corner as an attach-above target, kid -1, when its Manhattan
    ''' distance is not larger than the current best, so a tie goes to the later caller.
    ''' </summary>
    Public Sub contains3(px As Integer, py As Integer, ByRef att As dragC.attachS)
        Dim dist = Math.Abs(px - bx) + Math.Abs(py - by)
        If dist > att.dist Then Return
        att.blk = Me
        att.kid = -1
        att.dist = dist
    End Sub
    ''' <summary>
    ''' Offers each child slot, measured at x bx + 10 against childy shifted by the sheet offset,
    ''' then the bottom edge as kid 0; at equal distance the later candidate wins.
    ''' </summary>
    Public Sub contains2(px As Integer, py As Integer, ByRef att As dragC.attachS)
        Dim dist As Integer
        For i = 1 To nkids
            dist = Math.Abs(py - childy(i) + globals.sheet.Y) + Math.Abs(px - (bx + 10))
            If dist <= att.dist Then
                att.blk = Me
                att.kid = i
                att.dist = dist
            End If
        Next
        dist = Math.Abs(py - (by + bLength)) + Math.Abs(px - bx)
        If dist > att.dist Then Return
        att.blk = Me
        att.kid = 0
        att.dist = dist
    End Sub

    ''' <summary>
    ''' Even-odd ray test on the outline: each edge crossing the horizontal line at ty to the right
    ''' of tx flips the result. A point inside a rectangle crosses one edge and gives True; a point
    ''' left of it crosses two and gives False.
    ''' </summary>
    Public Function contains(tx As Integer, ty As Integer) As Boolean
        Dim i As Integer, j As Integer = npts - 1
        While i < npts
            If (pts(i).Y > ty) <> (pts(j).Y > ty) AndAlso (tx < (pts(j).X - pts(i).X) * (ty - pts(i).Y) / (pts(j).Y - pts(i).Y) + pts(i).X) Then
                contains = Not contains
            End If
            j = i
            i += 1
        End While
    End Function
    ''' <summary>
    ''' Picks the first child slot whose childy is at or below p.Y with its Manhattan distance; when
    ''' none qualifies, slot 0 with the distance to the bottom-left corner.
    ''' </summary>
    Public Function whichkid(p As Point, ByRef dist As Integer) As Integer

        For b As Integer = 1 To nkids
            If p.Y <= childy(b) Then
                dist = Math.Abs(p.Y - childy(b)) + Math.Abs(p.X - bx)
                Return b
            End If
        Next
        dist = Math.Abs(p.Y - (by + bLength)) + Math.Abs(p.X - bx)
        Return 0
    End Function
    ''' <summary>
    ''' True when b is this block or any block reached upward through prevB or myContainer.
    ''' </summary>
    Public Function isancestor(b As blockC) As Boolean
        If b Is Me Then Return True
        If prevB IsNot Nothing Then If prevB.isancestor(b) Then Return True
        If myContainer IsNot Nothing Then If myContainer.isancestor(b) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Same code counts, and otherwise a family member with b's code counts; anything else gives
    ''' False.
    ''' </summary>
    Public Function issamefamily(b As blockC) As Boolean
        If code = b.code Then Return True
        If l.family > "" Then
            For Each c In globals.mlib.families.Item(gfamily())
                If c.code = b.code Then Return True
            Next
        End If
    End Function
    Public Function paramNamed(n As String) As param
        For Each p In bParam
            If p.name = n Then Return p
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Draws a 10-pixel bar at the pending attach point from globals.drag: above the block for -1,
    ''' below it for 0, or at the slot's childy, indented 10, for others.
    ''' </summary>
    Public Sub drawHint(g As Graphics)
        Select Case globals.drag.att.kid
            Case -1
                g.FillRectangle(globals.hintBr, bx + globals.sheet.X, by + globals.sheet.Y - 10, bWidth, 10)

            Case 0
                g.FillRectangle(globals.hintBr, bx + globals.sheet.X, by + globals.sheet.Y + bLength, bWidth, 10)
            Case Else
                g.FillRectangle(globals.hintBr, bx + 10 + globals.sheet.X, childy(globals.drag.att.kid), bWidth - 10, 10)
        End Select
    End Sub
    ''' <summary>
    ''' Lays out the header from xt: the first label piece, then each parameter followed by its
    ''' label piece, setting each parameter's x, the header height to the tallest parameter plus 8,
    ''' and bWidth. Custom gui blocks take their size from the gui. An error leaves sizes as far as
    ''' they got.
    ''' </summary>
    Public Sub measure(g As Graphics, xt As Integer)
        Try
            If shape = 6 AndAlso Not islib AndAlso cgui IsNot Nothing Then
                bLength = cgui.rect.Height
                bWidth = cgui.rect.Width
                bTopHeight = bLength
                Return
            End If
            Dim xm As Integer = 5, xs As Integer = xt, p As param, arg As Integer
            bTopHeight = 20
            hd = CInt(g.MeasureString(msg(0), vplib.Globals.bfont).Width) + 5
            xt += hd
            ' if/else blocks put parameter 0 in the header and each further parameter on its own
            ' elseif row, aligned after the width of the word elseif; childw(arg) records each
            ' row's height.
            If nameArg = "if $ else" And Not islib Then
                p = bParam(0)

                p.xv = xt
                p.measure(p.xv)
                xt += p.dx + xm * 2
                If p.height + 8 > bTopHeight Then bTopHeight = p.height + 8
                bWidth = xt - xs
                bLength = bTopHeight
                For arg = 1 To bParam.Count - 1
                    p = bParam(arg)
                    xt = xs + CInt(g.MeasureString("elseif", vplib.Globals.bfont).Width) + 2
                    p.xv = xt
                    p.measure(p.xv)
                    xt += p.dx + xm * 2
                    childw(arg) = p.height + 8
                    bWidth = Math.Max(xt - xs, bWidth)
                Next
                ' Adds one child slot per call while the slot count is below the parameter count
                ' plus one.
                If bParam.Count > 1 And nkids < bParam.Count + 1 Then
                    nkids += 1
                    ReDim Preserve nB(nkids), childy(nkids + 1), childw(nkids + 2)
                End If
                ' After the loop arg equals bParam.Count, so the two slots after the last row
                ' default to height 20.
                childw(arg) = 20
                childw(arg + 1) = 20
            ElseIf nameArg = "switch $" And Not islib Then
                p = bParam(0)

                p.xv = xt
                p.measure(p.xv)
                xt += p.dx + xm * 2
                If p.height + 8 > bTopHeight Then bTopHeight = p.height + 8
                p = bParam(1)
                p.xv = xt
                p.measure(p.xv)
                Dim sk As Integer = xt
                xt += p.dx + xm * 2
                bWidth = xt - xs
                bLength = bTopHeight
                For arg = 2 To bParam.Count - 1
                    p = bParam(arg)
                    xt = sk
                    p.xv = xt
                    p.measure(p.xv)
                    xt += p.dx + xm * 2

                    Try
                        childw(arg - 1) = p.height + 8
                    Catch

                    End Try
                    bWidth = Math.Max(xt - xs, bWidth)
                Next
                childw(arg) = 20
            Else
                ' For "wait $ ms" with a parameter 30 wide, the parameter starts at xs + hd, then
                ' 30 plus 10 of margins and the width of " ms" are added, and bWidth adds 5 more.
                For i = 0 To msg.Length - 2
                    If bParam.Count > i Then
                        p = bParam(i)

                        p.xv = xt
                        p.measure(p.xv)
                        xt += p.dx + xm * 2
                        xt += CInt(g.MeasureString(msg(i + 1), vplib.Globals.bfont).Width)
                        If p.height + 8 > bTopHeight Then bTopHeight = p.height + 8
                    End If
                Next
                bLength = bTopHeight
                bWidth = xt - xs + 5
            End If
        Catch e As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The search index scans every parameter, then records this block with its label pieces.
    ''' </summary>
    Public Sub matches(f As indexC)
        For Each p As param In bParam
            p.matches(f)
        Next
        f.add(Me, msg)
    End Sub
    ''' <summary>
    ''' Outlines the block with a 5-pixel red pen, or blue when the block itself is red.
    ''' </summary>
    Public Sub drawPaused(g As Graphics)

        Try
            Using pn As New Pen(If(l.bcolor = Color.Red, Color.Blue, Color.Red), 5)
                g.DrawPolygon(pn, pts)
            End Using
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds the offset to the block position and forwards to the draw overload taking an absolute
    ''' position, passing False and Nothing for its other options.
    ''' </summary>
    Public Sub draw(g As Graphics, ofx As Integer, ofy As Integer, Optional nd As blockC = Nothing)
        draw(g, bx + ofx, by + ofy, False, Nothing, nd)
    End Sub


    ''' <summary>
    ''' Created by initFile for shape 6 blocks; its events reach mousee, cgui_setVarE and
    ''' cgui_setParamE, and addchild, processCursor, measure and updateCGlivEdit behave differently
    ''' when it is set.
    ''' </summary>
    Public WithEvents cgui As gui
End Class
