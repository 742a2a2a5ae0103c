' Holds one parameter of a block: either a plain text value, or an expression made of inner blocks
' in iblock interleaved with text segments in ival, with ival kept one entry longer than iblock
' (text before, between and after the blocks). dosetcode validates new text according to the
' parameter type, and for expression types isExpression turns it into inner blocks through
' addnewiblock; insertblock and rmblock change the inner blocks directly. measure computes the
' size and records segment boundaries in dxl, which draw and processCursor rely on, so measure
' must run before hit-testing gives current positions. The xml property writes and reads the same
' value and inner-block structure, and updateCGliveEdit feeds each value into code generation.
Imports vpwidget.globals
Imports vplib.Globals
Imports System.Text.RegularExpressions
Partial Public Class param
  Public myBlock As blockC
  Dim pts1(5) As Point
  ''' <summary>
  ''' Inner blocks of an expression; Nothing when the parameter holds only plain text in value.
  ''' </summary>
  Public iblock As List(Of blockC)
  ''' <summary>
  ''' Text segments around the inner blocks: ival(0) precedes iblock(0) and ival(i + 1) follows
  ''' iblock(i).
  ''' </summary>
  Public ival As List(Of String)
  ''' <summary>
  ''' Horizontal boundaries from measure, in pairs per segment (text start, text end / block start),
  ''' plus a final start for the trailing text.
  ''' </summary>
  Public dxl As List(Of Int32)
  Public value As String = "", name, datatype, type As String
  ''' <summary>
  ''' controln of -1 means no control index is attached; olds keeps the plain value saved when the
  ''' first inner block is inserted, so rmblock2 can restore it.
  ''' </summary>
  Public controln As Int32 = -1, controlVar As String = "", commentt As String, olds As String = ""
  ''' <summary>
  ''' The extreme defaults mean no range check applies, and createxmlnode writes min and max only
  ''' when they differ from these defaults.
  ''' </summary>
  Public min, max As Double
  ''' <summary>
  ''' Screen positions set by draw and measure, and read by hit-testing, hints and help placement.
  ''' </summary>
  Public xs, yt, xn, xv, dx, height, y, ymid, xmid, bot As Int32
  ''' <summary>
  ''' True when value holds an enum name that stands for a value in mlib.enumD(type).
  ''' </summary>
  Public mapped As Boolean
  Public hide As Boolean
  Public isenum As enumc
  ''' <summary>
  ''' An optional custom editor for the parameter; when present it supplies size, value, cursor and
  ''' XML in place of the text logic.
  ''' </summary>
  Public WithEvents vp As visualParam

  Sub New(ByVal b As blockC)
    myBlock = b
    min = Double.MinValue
    max = Double.MaxValue
    ' 17 pixels is the default single-line height that measure also falls back to.
    height = 17
  End Sub
  Sub New(ByVal b As blockC, ByVal v As String)
    myBlock = b
    min = Double.MinValue
    max = Double.MaxValue
    height = 17
    value = v
    type = ""
    name = ""
  End Sub
  ''' <summary>
  ''' An odd i replaces the block at index i &gt;&gt; 1 in place; an even i inserts a new block at
  ''' index i \ 2. The returned array is the text state before the change (the old value for a first
  ''' block, otherwise the old ival), which rmblock2 accepts back to undo the insert.
  ''' </summary>
  Function insertblock(ByVal i As Integer, ByVal b As blockC) As String()
    Dim tt() As String = {value}, tx() As String
    ' The first inner block turns a plain parameter into an expression; the plain value is saved
    ' in olds and cleared.
    If iblock Is Nothing Then
      olds = value
      iblock = New List(Of blockC)
      ival = New List(Of String)
      value = ""
    End If
    If i Mod 2 = 1 Then
      iblock(i >> 1) = b
      Return ival.ToArray
    End If
    i = i \ 2
    tx = ival.ToArray
    ' A first block needs two empty segments (before and after); later inserts add one empty
    ' segment, e.g. with 2 blocks and 3 segments, insertblock(2, b) inserts a segment and the
    ' block at index 1, giving 4 segments and 3 blocks.
    If iblock.Count = 0 Then
      ival.Add("") : ival.Add("")
    ElseIf i >= iblock.Count Then
      ival.Insert(i, "")
    Else
      ival.Insert(i, "")
    End If
    iblock.Insert(i, b)
    b.myContainer = myBlock
    If b.shape = blockC.shapeE.none Then b.shape = blockC.shapeE.rrect
    ' The owning block is remeasured because the parameter's width has changed.
    myBlock.measure(extd.gfxnull, myBlock.bx + 5)
    If iblock.Count = 1 Then Return tt Else Return tx
  End Function
  ''' <summary>
  ''' Reverses insertblock: removes the block and restores the segment list passed back from that
  ''' call; when no blocks remain, the plain value saved in olds returns.
  ''' </summary>
  Sub rmblock2(ByVal parami As Int32, ByVal paramt() As String)
    iblock.RemoveAt(parami)
    ival = New List(Of String)
    ival.AddRange(paramt)
    If iblock.Count = 0 Then
      iblock = Nothing
      value = olds
      ival = Nothing
    End If
  End Sub
  ''' <summary>
  ''' Removing a block joins the texts on both sides of it and collapses a doubled plus, e.g. "a+"
  ''' and "+b" become "a+b". When the last block goes, the remaining text becomes the plain value,
  ''' and a single space stands in for empty text. Any failure resets the parameter to the plain
  ''' value "0".
  ''' </summary>
  Function rmblock(ByVal b As blockC) As blockC
    Try
      Dim idx As Int32 = iblock.IndexOf(b)
      iblock.RemoveAt(idx) : ival(idx + 1) = (ival(idx) + ival(idx + 1)).Replace("++", "+")
      ival.RemoveAt(idx)
      If iblock.Count = 0 Then
        iblock = Nothing
        value = ival(0) : ival = Nothing
        If value = "" Then value = " "
      End If
    Catch ex As Exception
      value = "0"
      iblock = Nothing
    End Try
    Return b
  End Function
  ''' <summary>
  ''' Sets dx and height, and for expressions fills dxl; x is the left edge where the parameter
  ''' starts.
  ''' </summary>
  Sub measure(ByVal x As Int32)
    Dim p As visualParam
    If Not vp Is Nothing Then
      ' Library blocks get a fixed size: 60 wide for comments, 30 otherwise.
      If myBlock.islib Then
        height = 17
        dx = If(type = "comment", 60, 30)
      Else
        vp.measure()
        p = vp
        dx = p.size.Width - 2 : height = p.size.Height - 2
      End If
      Return
    Else
      height = 17
      If iblock Is Nothing OrElse iblock.Count = 0 Then
        ' While this parameter is being edited, its width follows the edit text box.
        If Me Is drag.clickedParam Then
          dx = tb.Width : Return
        ElseIf type = "filenames" Then
          dx = 50
          Dim t() As String = split(value, ",")
          For Each s As String In t
            If s = "" Then Continue For
            dx = Math.Max(dx, extd.MeasureString(s, biufont).Width)
            height += 18
          Next
        Else
          dx = extd.MeasureString(value, bfont).Width
          dxl = Nothing
        End If

      Else
        Dim w As Int32 = x
        dxl = New List(Of Int32)

        Dim i = 0
        While i <= iblock.Count - 1
          dxl.Add(x)
          ' Each text segment is at least 5 wide; the segment being edited takes the text box
          ' width instead.
          x += If(i = editparidx AndAlso drag.clickedParam Is Me, tb.Width - 5, Math.Max(5, extd.MeasureString(ival(i), bfont).Width))
          dxl.Add(x)
          ' Inner blocks are measured at their own position, and the tallest of them sets the
          ' parameter's height.
          iblock(i).measure(extd.gfxnull, x + 5)
          x += iblock(i).bWidth
          If iblock(i).bLength > height Then height = iblock(i).bLength
          i += 1
        End While
        dxl.Add(x) ' last one
        Dim w2 As Int32 = x : Dim w4 As Int32 = 5
        ' The trailing segment (ival at index Count) is sized the same way, plus a 5-pixel gap.
        Dim w3 As Int32 = If(i = editparidx AndAlso drag.clickedParam Is Me, tb.Width - 5, Math.Max(5, extd.MeasureString(ival(i), bfont).Width))
        x = w2 + (w4 + w3)
        dx = x - w
      End If
    End If
    ' Every parameter ends at least 12 pixels wide so it stays clickable when empty.
    dx = Math.Max(12, dx)
  End Sub

  ''' <summary>
  ''' Plain parameters add their block and value to the index; expression parameters search only
  ''' their inner blocks, not the text segments.
  ''' </summary>
  Sub matches(ByVal f As indexC)
    If iblock Is Nothing Then
      f.add(myBlock, value) : Return
    End If
    For Each block As blockC In iblock
      block.matches(f)
    Next
  End Sub

  Sub drawHint(ByVal g As Graphics)
    ' Fills the parameter bounds with a 4-pixel margin on the sides and 3 above and below.
    g.FillRectangle(hintBr, xv - 4, y - 3, dx + 8, height + 6)
  End Sub
  Sub drawPaused(ByVal g As Graphics)
    ' The brush is switched to orange only while this parameter is drawn and then set back to
    ' yellow; xs > 0 means draw has positioned it at least once.
    myBlock.drawPaused(g) : parameterBr = Brushes.Orange
    If xs > 0 Then drawp(g, Nothing)
    parameterBr = Brushes.Yellow
  End Sub
  Sub draw(ByVal g As Graphics, ByVal x As Int32, ByVal yi As Int32, ByVal ep As param)
    ' Records the layout centre and top edges from the given vertical centre before painting.
    xs = x : ymid = yi : xmid = x + dx \ 2
    yt = ymid - bfonth2
    y = ymid - height \ 2 - 1
    drawp(g, ep)
  End Sub
  ''' <summary>
  ''' Walks dxl to find the first boundary at or right of px: an odd boundary index means a text
  ''' segment, so the search stops there; an even one means an inner block, and the search continues
  ''' inside that block. On the non-delegating paths idx ends as n - 1 (e.g. 0 for boundary 1), and
  ''' -1 when dxl is Nothing. Errors are swallowed and Me is returned.
  ''' </summary>
  Function processCursor(ByVal px As Int32, ByVal py As Int32, ByRef cb As blockC, Optional ByRef mc As Cursor = Nothing, Optional ByRef idx As Int32 = 0) As param
    Dim n As Int32
    Try
      If vp IsNot Nothing Then
        mc = vp.hover(px, py) : If mc Is Nothing Then mc = Cursors.IBeam
      Else
        mc = Cursors.IBeam
      End If

      If Not dxl Is Nothing Then
        For n = 1 To dxl.Count - 1
          If px <= dxl(n) Then
            If n Mod 2 = 1 Then idx = n \ 2 : Exit For Else Return iblock(n \ 2 - 1).processCursor(px, py, cb, mc, idx)
          End If
        Next
      End If

      idx = n - 1
    Catch
    End Try
    Return Me
  End Function
  ''' <summary>
  ''' Custom editors raise newvalueE; the new value goes through doparam, and the tab is marked
  ''' changed.
  ''' </summary>
  Private Sub newv(ByVal nvalue As String) Handles vp.newvalueE
    doparam(Me, nvalue, -1, False, False) : curTab.changed()
  End Sub

  Sub updatecode(ByVal nvalue As String, Optional ByVal setbig As Boolean = False)
    doparam(Me, nvalue, -1, setbig, False)
  End Sub
  ''' <summary>
  ''' Stores the new value and, for control-linked parameters on a connected target, sends the live
  ''' value (enum names translated to numbers) to the control address or the named variable.
  ''' </summary>
  Sub update(ByVal nv As String)
    setcode(Nothing, nv, True)
    If controln > -1 Then
      If d.connected Then extd.send(d.controlvaraddr(controln), vali(getCurrentLiveValue), True)
      varCache(name) = nv
    ElseIf controlVar > "" AndAlso d.connected Then
      d.dat.send(controlVar, vali(getCurrentLiveValue))
    End If

    changed(name) = nv
  End Sub
  ''' <summary>
  ''' Registers the value in the code generator's collections according to type, and returns True
  ''' only when the value can be edited live: a plain number, a numeric pin or servo, or a mapped
  ''' enum name. Expressions recurse into inner blocks and return False, and so does any exception.
  ''' </summary>
  Function updateCGliveEdit(ByVal cg As codeGenC) As Boolean
    Try
      If Not vp Is Nothing Then Return vp.liveEdit
      If iblock IsNot Nothing Then
        For i As Int32 = 0 To iblock.Count - 1
          iblock(i).updateCGlivEdit(cg)
        Next
        Return False
      End If
      Select Case type
        Case "const"
        Case "functionname"
        Case "arglist"
        Case "size"
        Case "position"
        Case "functionname"
        Case "arglist"
        Case "comment"
        Case "state"
          ' Only non-numeric state names are collected, each once.
          If Not isnumeric(value) Then If Not cg.states.Contains(value) Then cg.states.Add(value)
        Case "msg"
          If Not cg.cgd("msg").Contains(value) Then cg.cgd("msg").Add(value)
        Case "speech"
          ' A speech value produces one object entry pairing an underscore-prefixed name with its
          ' ".say" file.
          Dim t As String = String.Format("_{0}:""{1}.say""", value, value)
          If Not cg.cgd("obj").Contains(t) Then cg.cgd("obj").Add(t)
        Case "wav", "mid", "hsfx", "hmus"
          Dim t As String = value & "." & type
          If Not cg.cgd("dat").Contains(t) Then cg.cgd("dat").Add(t)
        Case "code"
          For Each s As String In split(value, vbCr)
            ' Lines of raw code can declare extra objects with a comment of the form 'obj: name :
            ' "value".
            Dim m1 As Match = Regex.Match(s, "\s*'obj:\s*(\w+)\s*:\s*\""(\w+)\""")
            If m1.Success Then
              cg.extraobjd(m1.Groups(1).Value) = m1.Groups(2).Value
            End If
          Next
        Case "receivevars", "broadcastvars"
          ' The comma-separated names are appended to the shared xvar list, and the block's
          ' parameters 1 and 2 receive the start index and count, e.g. 3 existing entries and
          ' "a,b" give "3" and "2".
          Dim first As Int32 = cg.cgd("xvar").Count
          myBlock.bParam(1).value = first.ToString
          For Each s As String In split(value, ",")
            cg.cgd("xvar").Add(s)
          Next
          Dim last As Int32 = cg.cgd("xvar").Count
          myBlock.bParam(2).value = (last - first).ToString
        Case "pin"
          If Not valueIsNumber() Then Return False
          If Not cg.cgd("pin").Contains(value) Then cg.cgd("pin").Add(value)
          Return True
        Case "servo"
          If Not valueIsNumber() Then Return False
          If Not cg.cgd("pin").Contains(value) Then cg.cgd("pin").Add(value)
          If Not cg.cgd("servo").Contains(value) Then cg.cgd("servo").Add(value)
          Return True
        Case "string"
          ' Bare names that are not yet defined, local or quoted get an implicit declaration whose
          ' form depends on d.id (1, 8 or other).
          If Not definedArrays.ContainsKey(value) AndAlso Not definedVars.ContainsKey(value) AndAlso Not currentLocals.contains(value) AndAlso value > "" AndAlso Not value.StartsWith("""") Then
            If d.id = 1 Then
              definedArrays(value) = New arrayC(value, "32", "", False)
            ElseIf d.id = 8 Then
              definedVars(value) = New varc("String " + value, False)
            Else
              definedVars(value) = New varc("string " + value, False)
            End If
          End If
        Case "array"
          If Not definedArrays.ContainsKey(value) AndAlso Not definedVars.ContainsKey(value) AndAlso Not currentLocals.contains(value) AndAlso value > "" AndAlso Not value.StartsWith("""") Then definedArrays(value) = New arrayC(value, "32", "", False)

        Case "var"
          cg.trackvar(value)
        Case "vars"
          For Each s As String In value.Split(",")
            ' Reserved words in a variable list are skipped instead of tracked.
            If reservedD.ContainsKey(s) Then Continue For
            cg.trackvar(s)
          Next
        Case "var+"
          If reservedD.ContainsKey(value) Then Return False
          cg.trackvar(value)
        Case Else
          If valueIsNumber() Then Return True
          If mapped Then
            ' A mapped enum name counts as live-editable when it is one of the names in
            ' mlib.enumD(type).
            If Array.IndexOf(mlib.enumD(type).names, value) > -1 Then Return True
          End If
      End Select
    Catch ex As Exception
      ex = ex
    End Try
    Return False
  End Function
  ''' <summary>
  ''' Translates a mapped enum name to its value; unmapped values and names not found come back
  ''' unchanged.
  ''' </summary>
  Function getCurrentLiveValue() As String
    If mapped Then
      Dim p As enumc = mlib.enumD(type)
      Dim i As Int32 = Array.IndexOf(p.names, value)
      If i > -1 Then Return p.values(i)
    End If
    Return value
  End Function
  Private Function valueIsNumber() As Boolean
    Return (isnumeric(value) AndAlso iblock Is Nothing)
  End Function
  ''' <summary>
  ''' Same translation without the found check: value must be one of the enum names, or the index -1
  ''' makes the lookup throw.
  ''' </summary>
  Function unmap() As String
    With mlib.enumD(type)
      Return .values(Array.IndexOf(.names, value))
    End With
  End Function
  ''' <summary>
  ''' Splits value at + - * / and tracks every token that does not start with a digit and is neither
  ''' local nor an array; the result says whether any such name was found. For type "var" exactly
  ''' one non-numeric token is required, e.g. "x+2" throws. Exceptions other than compileex are
  ''' swallowed and give False.
  ''' </summary>
  Function checkexpression(ByVal cg As codeGenC) As Boolean
    Try
      Dim vs() As String = value.Split("+-/*".ToCharArray), b As Boolean
      For Each v As String In vs
        If v = "" Then Continue For
        If Char.IsDigit(v(0)) Then Continue For
        b = True
        If currentLocals.contains(v) Then Continue For
        If definedArrays.ContainsKey(v) Then Continue For
        cg.trackvar(v)
      Next
      If type = "var" AndAlso (Not b Or vs.Length <> 1) Then Throw New compileex("Must specify a variable", Nothing, Me)
      Return b
    Catch ex As Exception When Not TypeOf ex Is compileex
    End Try
  End Function
  ''' <summary>
  ''' Turns one name or call found by isExpression into an inner block. Without a definition, only
  ''' calls with brackets or names listed as no-parameter functions become caller blocks; any other
  ''' name is appended to the pending text v. Otherwise the definition is cloned through XML, the
  ''' call text is parsed into the block's parameters, and the pending text is moved to vl as the
  ''' segment before it. The result is always False.
  ''' </summary>
  Public Function addnewiblock(ByVal pp As parse, ByVal hasparen As Boolean, ByVal cmd As String, ByVal fp As String, ByRef v As String, ByVal vl As List(Of String)) As Boolean
    Dim b As blockC = Nothing, t As String = "", bd As blkcodeC = Nothing
    bd = name2blk.findexact(fp, cmd)
    If bd Is Nothing Then If hasparen OrElse importL.noparamfunc.Contains(fp) Then b = New blockC : t = b.initcaller(fp) Else v &= fp : Return False
    If b Is Nothing Then
      b = New blockC
      Dim xdoc As New Xml.XmlDocument
      ' Copying the layout and the XML of the definition gives the new block its own copy of the
      ' definition.
      With b : .l = bd.b.l : .xml(True, xdoc, False) = bd.b.xml(True, xdoc, False) : End With
      t = bd.c
    End If
    If pp Is Nothing Then pp = New parse
    b.myContainer = myBlock
    pp.parseParamsFile(b, 0, fp, t, True, 0, New String() {fp}, False)
    If b.shape = blockC.shapeE.none Then b.shape = blockC.shapeE.rrect
    iblock.Add(b) : blksadd(b)
    vl.Add(v.Trim) : v = "" : Return False
  End Function
  ''' <summary>
  ''' Scans s with a small state machine: parencount 0 is plain text, 1 is reading a name, 2 is
  ''' inside that name's brackets, with tempcount and squarecount tracking nesting. Plain text
  ''' accumulates in tv until a name or call is handed to addnewiblock. For "x+f(2)", "x" is
  ''' appended to the text, and "f(2)" is looked up with command "f"; because it has brackets it
  ''' always becomes a block, giving segments "x+" and "" around it. s is replaced by the trailing
  ''' text.
  ''' </summary>
  Function isExpression(ByVal pp As parse, ByRef s As String, ByVal l As Int32, ByVal throwex As Boolean, ByVal vl As List(Of String)) As Boolean
    Dim parencount As Int32, c As Char, i As Int32, haveparen As Boolean, squarecount As Int32, tempcount As Int32, lastp As Int32, tv As String = ""
    Dim yy As Int32
    Try
      Do While i < s.Length
        c = s(i) : i += 1
        If c = "(" Then
          If parencount > 0 Then tempcount += 1
          ' The first "(" after a name opens its argument list; yy marks the position just after
          ' it, so the command name excludes the bracket.
          If parencount = 1 Then yy = i : parencount = 2 : Continue Do
        ElseIf c = ")" Then
          If parencount > 0 Then tempcount -= 1
          If parencount = 2 Then
            ' Only a ")" that brings both depths back to zero closes the call; inner brackets are
            ' skipped.
            If tempcount + squarecount = 0 Then
              parencount = 0 : haveparen = True
              addnewiblock(pp, True, s.Substring(lastp, yy - lastp - 1), s.Substring(lastp, i - lastp), tv, vl)
              Continue Do
            Else
              Continue Do
            End If
          End If
        ElseIf c = "[" Then
          If parencount > 0 Then squarecount += 1
          If parencount = 1 And (tempcount + squarecount = 1) Then parencount = 2 : Continue Do
        ElseIf c = "]" Then
          If parencount > 0 Then squarecount -= 1
          If parencount = 2 Then
            If tempcount + squarecount = 0 Then
              ' Consecutive index groups such as "a[1][2]" are kept in one block.
              If i < s.Length AndAlso s(i) = "["c Then
                Continue Do
              Else
                parencount = 0 : haveparen = True
                addnewiblock(pp, True, s.Substring(lastp, i - lastp), s.Substring(lastp, i - lastp), tv, vl)
                Continue Do
              End If
            Else
              Continue Do
            End If
          End If
        ElseIf (c = "_" And parencount = 0) Then
          ' A leading underscore starts a name and also marks the text as an expression, even
          ' without brackets.
          lastp = i - 1 : haveparen = True : parencount = 1 : Continue Do
        ElseIf Char.IsLetter(c) And parencount = 0 Then
          lastp = i - 1 : parencount = 1 : Continue Do
        End If
        If parencount = 1 Then
          ' The character ending a bare name is added to the text after the name is handed over,
          ' because parencount is already back to 0 when tv is extended.
          If Not (Char.IsLetterOrDigit(c) Or c = "_" Or c = ".") Then
            addnewiblock(pp, False, s.Substring(lastp, i - lastp - 1), s.Substring(lastp, i - lastp - 1), tv, vl)
            parencount = 0
          End If
        End If
        If parencount = 0 Then tv &= c
      Loop
      If parencount > 0 Then
        addnewiblock(pp, False, s.Substring(lastp, i - lastp), s.Substring(lastp, i - lastp), tv, vl)
      End If
      ' Leftover nesting is an error, but it is raised to the caller only when throwex is set;
      ' otherwise parsing keeps what it found.
      If tempcount + squarecount > 0 Then Throw New compileex("Unmatched parenthesis in:" & s)
    Catch ex As Exception
      If throwex Then Throw ex
    End Try
    If iblock.Count > 0 Then vl.Add(tv.Trim) : haveparen = True
    s = tv : Return haveparen
  End Function
  Public Sub checkvalidfile(ByVal nv As String)
    ' File names must be non-empty and may not contain an underscore, a slash, a backslash or a
    ' space.
    Dim sp As Char() = "_/\ ".ToCharArray
    If nv = "" Then Throw New compileex("Must specify file name")
    If nv.IndexOfAny(sp) > -1 Then Throw New compileex("File name can't contain:" & New String(sp))
  End Sub
  ''' <summary>
  ''' Reads comma-separated "name=value" pairs into d; only the name is trimmed, and the greedy
  ''' pattern splits at the last "=", so "a=b=c" gives key "a=b".
  ''' </summary>
  Sub parseconstants(ByVal d As Dictionary(Of String, String))
    Dim ss() As String = split(value, ",")
    For Each s As String In ss
      Dim m As Match = Regex.Match(s, "(.+)=(.+)")
      If m.Success Then d(m.Groups(1).Value.Trim) = m.Groups(2).Value
    Next
  End Sub
  ''' <summary>
  ''' Blocks can be dropped into this parameter unless it has a custom editor or one of the listed
  ''' text-like types.
  ''' </summary>
  Function candock() As Boolean
    If type Is Nothing Then type = ""
    If paramh.ContainsKey(type) Then Return False
    Select Case type
      Case "code", "char", "constant", "comment", "value", "functionname", "locallist", "arglist", "size", "array", "string", "position", "wav", "mid", "speech", "msg", "var", "var+", "hsfx", "hmus", "receivevars", "broadcastvars"
        Return False
    End Select
    Return True
  End Function
  ''' <summary>
  ''' After storing, the block's custom GUI is told the new value.
  ''' </summary>
  Sub setcode(ByVal pp As parse, ByVal nvalue As String, Optional ByVal userAct As Boolean = True)
    dosetcode(pp, nvalue, userAct)
    If myBlock.cgui IsNot Nothing Then
      myBlock.cgui.updateParameter(name, value)
    End If
  End Sub
  Sub dosetcode(ByVal pp As parse, ByVal nvalue As String, ByVal userAct As Boolean)
    mapped = False
    ' "@" and "string(...)" wrappers are stripped; "long[" text is parsed as an expression at
    ' once, skipping all type checks.
    If nvalue.StartsWith("@") Then
      nvalue = nvalue.Substring(1)
    ElseIf nvalue.StartsWith("string(") Then
      Dim m As Match = Regex.Match(nvalue, "^string\((.+)\)$")
      If m.Success Then nvalue = m.Groups(1).Value
    ElseIf nvalue.StartsWith("long[") Then
      iblock = New List(Of blockC) : ival = New List(Of String)
      If isExpression(pp, nvalue, 0, userAct, ival) AndAlso iblock.Count = 0 Then iblock = Nothing : ival = Nothing
      value = nvalue
      Return
    End If

    ' The escape sequences \x( and \x) stand for braces in the incoming text.
    nvalue = nvalue.Replace("\x)", "}").Replace("\x(", "{").Trim
    If vp IsNot Nothing Then
      value = nvalue
      vp.setvalue(nvalue)
      If vp.value IsNot Nothing Then value = vp.value
      Return
    End If
    Select Case type
      Case "code", "config", "comment"
        value = nvalue : Return
      Case "char"
        If nvalue = "" Then Throw New compileex("can't be empty")
      Case "value"
        If nvalue = "" Then Throw New compileex("can't be empty")
        value = nvalue : Return
      Case "size"
        ' Both sizes are clamped to 30..1000 and written back normalised, e.g. "20,2000" becomes
        ' "30,1000".
        myBlock.bWidth = inrange(vali2(nvalue, 0), 30, 1000)
        myBlock.bLength = inrange(vali2(nvalue, 1), 30, 1000)
        nvalue = myBlock.bWidth & "," & myBlock.bLength
        myBlock.bTopHeight = myBlock.bLength
      Case "string", "array"
        If userAct Then
          If nvalue = "" Then Throw New compileex("can't be empty")
          ' Typed strings must be a defined array name or be wrapped in double quotes; text loaded
          ' without userAct is stored as is.
          If definedArrays.ContainsKey(nvalue) Then
          ElseIf nvalue.StartsWith("""") AndAlso nvalue.EndsWith("""") Then
          Else
            Throw New compileex("must use quotes (""" & """) for text")
          End If
        End If
        value = nvalue : Return
      Case "position"
        If myBlock.myContainer IsNot Nothing Then
          With myBlock.myContainer
            ' Inside a container the position is stored as an offset from the container origin.
            Dim idx As Int32 = Array.IndexOf(.nB, myBlock)
            .childw(idx) = vali2(nvalue, 0) - .bx
            .childy(idx) = vali2(nvalue, 1) - .by
          End With
        Else
          myBlock.bx = vali2(nvalue, 0)
          myBlock.by = vali2(nvalue, 1)
        End If
    End Select
    ' onv keeps the untrimmed text so enum names can be matched after their own trim.
    Dim onv As String = nvalue : nvalue = nvalue.Trim
    Select Case type
      Case "receivevars", "broadcastvars"
        If nvalue = "" Then Throw New compileex("can't be empty")
      Case "functionname"
        If userAct Then
          If nvalue = "" Then Throw New compileex("can't be empty")
          If nvalue.Contains(" ") Then Throw New compileex("can't contain spaces")
          If reservedD.ContainsKey(nvalue) Then Throw New compileex("can't use reserved word:" & nvalue)
          ' Renaming a function or changing its arguments records this block in
          ' importL.refactfunctions.
          importL.refactfunctions = myBlock
        End If
        value = nvalue
      Case "locallist", "arglist"
        If nvalue > "" Then
          If nvalue(0) = "|"c Then nvalue = nvalue.Substring(1)
          If userAct Then
            For Each v As String In nvalue.Split(",")
              If reservedD.ContainsKey(v) Then Throw New compileex("can't use reserved word:" & v)
            Next
          End If
        End If
        value = nvalue
        If userAct Then importL.refactfunctions = myBlock
      Case "wav", "mid", "speech", "hsfx", "hmus"
        If userAct Then checkvalidfile(nvalue)
        ' Stored file names drop the "_type" suffix and any "@".
        nvalue = nvalue.Replace("_" & type, "").Replace("@", "")
      Case "msg", "var", "var+"
        If userAct Then
          If nvalue = "" Then Throw New compileex("Can't be empty")
          If nvalue.Contains(" ") Then Throw New compileex("can't contain spaces")
          If type <> "var+" AndAlso reservedD.ContainsKey(nvalue) Then Throw New compileex("Can't use reserved word:" & nvalue)
        End If
      Case Else
        ' Any other type is tried as an expression first; only when it is not one is it checked as
        ' a number or an enum.
        iblock = New List(Of blockC) : ival = New List(Of String)
        If isExpression(pp, nvalue, 0, userAct, ival) Then
          If iblock.Count = 0 Then iblock = Nothing : ival = Nothing
        Else
          iblock = Nothing
          Dim dx As Double = pval(nvalue)
          ' pval returning 0 counts as a number only for the literal "0".
          If dx <> 0 Or nvalue = "0" Then
            Select Case type
              Case "ms"
                If userAct AndAlso dx <= 0 Then Throw New compileex("Duration must be >0")
              Case "pin"
                If nvalue = "" Then Throw New compileex("can't be empty")

              Case Else
                If Not isenum Is Nothing Then
                  With isenum
                    Dim n As Int32 = Array.IndexOf(.names, onv.Trim)
                    ' An exact enum name is stored and marked mapped immediately; a matching enum
                    ' value is replaced by its name.
                    If n > -1 Then mapped = True : value = onv.Trim : Return
                  End With
                  With isenum
                    Dim n As Int32 = Array.IndexOf(.values, nvalue)
                    If n > -1 Then nvalue = .names(n) : mapped = True
                  End With
                Else
                  If userAct AndAlso dx < min Then Throw New compileex("Must be greater than " & min.ToString)
                  If userAct AndAlso dx > max Then Throw New compileex("Must be less than " & max.ToString)
                  If nvalue = "" Then Throw New compileex("can't be empty")
                End If
            End Select
          Else
            ' Non-numeric text is accepted as is, but is mapped when it is an enum name or value.
            If Not isenum Is Nothing Then
              With isenum
                Dim n As Int32 = Array.IndexOf(.names, onv.Trim)
                If n > -1 Then mapped = True : nvalue = onv.Trim
                n = Array.IndexOf(.values, onv.Trim)
                If n > -1 Then mapped = True : nvalue = .names(n)
              End With
            End If
          End If
        End If
    End Select
    value = nvalue
  End Sub
  ''' <summary>
  ''' Steps by one in either direction (0 counts as forward): numbers are incremented, enum names
  ''' cycle with wrap-around, e.g. with 3 names the last one goes to index (2 + 3 + 1) Mod 3 = 0. A
  ''' value not found moves to the first name.
  ''' </summary>
  Private Function nextEnum(ByVal p As Int32) As Boolean
    p = If(p < 0, -1, 1)
    If isenum Is Nothing Then
      value = (vali(value) + p).ToString : Return False
    Else
      Dim oi As Int32
      For i As Int32 = 0 To isenum.len - 1
        If isenum.names(i) = value Then oi = (i + isenum.len + p) Mod isenum.len
      Next
      value = isenum.names(oi)
    End If
  End Function
  Sub showhelp(ByVal g As Graphics)
    ' Default help text for expressions; enum parameters prefix it, and types not listed return
    ' without drawing.
    Dim t As String = String.Format("Type an expression using{0}operators(+,-,*,/) numbers or variables", vbCrLf)
    If Not isenum Is Nothing Then
      t = "Choose from the values or " & t
    Else
      Select Case type
        Case ""
        Case "locallist" : t = "Type the local variables for this function separated by commas"
        Case "arglist" : t = "Type the list of argument variables separated by commas"
        Case "char" : t = "Type a character"
        Case "var+" : t = "Type a variable name"
        Case "functionname" : t = "Type the name of this function"
        Case "receivevars" : t = "Type the list of variables to receive separated by commas"
        Case "broadcastvars" : t = "Type the list of variables to broadcast separated by commas"
        Case "var" : t = "Type a variable name"
        Case "condition" : t = String.Format("Type a condition using{0}operators(<,>,==,<>) numbers or variables", vbCrLf)
        Case "ms" : t &= vbCrLf & " for the number of milliseconds (1000=1 second)"
        Case "comment" : t = "Type a comment to explain your program"
        Case "code" : t = "Type raw text code"
        Case "state" : t = "Type the name of a state"
        Case "msg" : t = "Type the name of a task"
        Case "string" : t = "Type a string, must start and end with quotes:"" "
        Case "sprite" : t = "Use the wizard to draw a sprite or load a file"
        Case "vector" : t = "Use the wizard to draw a vector or load a file"
        Case "angle" : t &= " for an angle"
        Case "array" : t = "Type the name of an array"
        Case "servo" : t &= vbCrLf & " for the pin of your servo"
        Case "pin" : t &= vbCrLf & " for the pin to use"
        Case "speech", "hmus", "hsfx", "wav" : t = "Use the wizard to load a music file"
        Case "score" : t = String.Format("Type a music score, must start and end with quotes:""{0}Type notes (a-g, A-G) rest periods ( ,_,.){0}volume (+,-) length of note (0-9){0}octave (>,<,#,$) ", vbCrLf)
        Case Else : Return
      End Select
    End If

    Dim ht As String = String.Format("{0}: {1}{2}", name.ToUpper, commentt, vbCrLf)
    Dim loc As Point = New Point(xv, ymid + 20)

    Dim sz1 As SizeF = g.MeasureString(ht, mm.hovfont, 1000)
    Dim sz2 As SizeF = g.MeasureString(t, mm.hovfont, 1000)
    Dim s As Size = New Size(CInt(Math.Max(sz1.Width, sz2.Width)) + 2, sz1.Height + sz2.Height + 2)
    With drag
      .help.Width = s.Width : .help.Height = s.Height
      If Not cb Is Nothing Then
        ' Next to an open combo the box sits to its right, or to its left when it would pass the
        ' drawing area; otherwise it goes below the parameter and above it when there is no room
        ' below.
        If cb.Right + .help.Width + 8 > drw.drawr.Right Then .help.X = cb.Left - .help.Width - 8 Else .help.X = cb.Right + 8
        If cb.Top + .help.Height > drw.drawr.Bottom Then .help.Y = drw.drawr.Bottom - .help.Height Else .help.Y = cb.Top
      Else
        If loc.X + .help.Width > drw.drawr.Right Then .help.X = drw.drawr.Right - .help.Width Else .help.X = loc.X
        If loc.Y + .help.Height > drw.drawr.Bottom Then .help.Y = loc.Y - .help.Height - 30 Else .help.Y = loc.Y
      End If
      g.FillRectangle(Brushes.LightYellow, drag.help)
      g.DrawRectangle(Pens.Black, drag.help)
      g.DrawString(ht, mm.hovfont, Brushes.Black, .help.X, .help.Y + 1)
      g.DrawString(t, mm.hovfont, Brushes.Black, .help.X, .help.Y + 1 + CInt(sz1.Height))
      Using p1 As New Pen(Color.Gray, 2)
        g.DrawLine(p1, .help.X + 5, .help.Y + s.Height + 1, .help.X + s.Width + 2, .help.Y + s.Height + 1)
      End Using
    End With
  End Sub
  ''' <summary>
  ''' Follows myContainer links up to the outermost block.
  ''' </summary>
  Function getContainer() As blockC
    getContainer = myBlock
    While Not getContainer.myContainer Is Nothing
      getContainer = getContainer.myContainer
    End While
  End Function
  ''' <summary>
  ''' Opens the editor that suits the parameter. Returns False when an inline text box or combo was
  ''' set up, and True when a custom editor or dialog handled the edit.
  ''' </summary>
  Function startedit(ByVal px As Int32, ByVal py As Int32) As Boolean
    If curTab.web IsNot Nothing Then
      curTab.web.texts += 1
    End If
    If vp IsNot Nothing Then
      sheet.finishedit()
      drag.mode = dragC.modeE.nada
      sheet.doUrefresh("startedit")
      If Not vp.click(px, py) Then vp.edit(mm)
      Return True
    End If
    Select Case type
      Case "wav", "hsfx", "hmus"
        sheet.finishedit()
        Using t As pickfile = New pickfile(Me, type)
          mm.showdialog2(t)
        End Using
      Case "mid"
      Case "speech"
        sheet.finishedit()
        Using c As pickWord = New pickWord(Me)
          mm.showdialog2(c)
        End Using
      Case Else
        If Not isenum Is Nothing Then
          ' Short enum lists use the inline combo; ten or more names use setupcombo2.
          If isenum.names.Length < 10 Then
            setuptb(value, px) : cb = New comboc : cb.init(isenum.names, xv, y, value)
          Else
            setupcombo2()
          End If
          Return False
        Else
          setuptb(value, px)
          Return False
        End If

    End Select
    sheet.doUrefresh("startedit")
    Return True
  End Function
  ''' <summary>
  ''' Writes name, comment and either custom-editor XML, a file path, or the expression structure,
  ''' then the attributes shared by every parameter after done.
  ''' </summary>
  Function createxmlnode(ByVal xdoc As Xml.XmlDocument, ByVal livedit As Boolean) As Xml.XmlElement
    createxmlnode = xdoc.CreateElement("param")
    createxmlnode.SetAttribute("name", name)
    If commentt > "" Then
      createxmlnode.SetAttribute("c2", commentt)
    End If
    If value Is Nothing Then value = ""
    If vp IsNot Nothing Then
      vp.setxml(createxmlnode)
      GoTo done
    End If
    Select Case type
      Case "wav", "sprite", "speech", "mid", "hsfx", "hmus"
        ' The file path joins the tab folder, the value and the type as extension, with ".say" for
        ' speech.
        Dim t As String = String.Format("{0}\{1}.{2}", curTab.dir, value, If(type = "speech", "say", type))
        createxmlnode.SetAttribute("file", t)

      Case Else
#Region "mapped"
        If mapped Then
          With mlib.enumD(type)
            Dim idx As Int32 = Array.IndexOf(.names, value)
            ' A mapped name no longer in the enum drops the mapping, so the plain value is written
            ' instead.
            If idx = -1 Then
              mapped = False
            Else
              Dim v As String = .values(idx).ToString
              createxmlnode.SetAttribute("mapped", v)
            End If
          End With
        End If
#End Region
        If Not mapped AndAlso Not iblock Is Nothing Then
          Dim inners As Xml.XmlElement = xdoc.CreateElement("inners"), svar As String = ""
          Try
            ' The first segment, then each inner block element carrying the segment after it,
            ' rebuilds the interleaving; checkinner adds spaces so names do not fuse with
            ' neighbouring text. Failures are recorded as "CX" attributes.
            inners.SetAttribute("innertext", checkinner(ival(0), 1))
            For i As Int32 = 0 To iblock.Count - 1
              iblock(i).getXmlforkids(inners, Nothing, xdoc, True, livedit).SetAttribute("innertext", checkinner(ival(i + 1), 0))
            Next
            createxmlnode.AppendChild(inners)
          Catch ex As Exception
            createxmlnode.SetAttribute("innertext", "CX" & ex.Message)
            createxmlnode.SetAttribute("expression", "CX" & ex.Message)
          End Try
        End If
    End Select
done:
    If definedArrays.ContainsKey(value) Then createxmlnode.SetAttribute("pointer", "1")
    If controln > -1 Then createxmlnode.SetAttribute("var", "_c" & controln.ToString)
    ' During live editing a control-linked parameter writes "_c" plus its live value instead of
    ' the text.
    If livedit And controln > -1 Then createxmlnode.SetAttribute("value", "_c" & getCurrentLiveValue()) Else createxmlnode.SetAttribute("value", value)
    If datatype > "" Then createxmlnode.SetAttribute("datatype", datatype)
    If type > "" Then createxmlnode.SetAttribute("type", type)
    If min > Double.MinValue Then createxmlnode.SetAttribute("min", min.ToString)
    If max < Double.MaxValue Then createxmlnode.SetAttribute("max", max.ToString)
    If hide Then createxmlnode.SetAttribute("hide", "true")
  End Function
  ''' <summary>
  ''' Pads a segment with spaces where it meets an inner block: p = 1 (first segment) pads the end,
  ''' p = 0 pads both ends, p = -1 pads the start, and only when that edge is a letter or digit,
  ''' e.g. p = 0 turns "and" into " and " but "+1" into "+1 ".
  ''' </summary>
  Function checkinner(ByVal s As String, ByVal p As Int32) As String
    Select Case p
      Case -1
        If s = "" Then
          Return ""
        ElseIf Not Char.IsLetterOrDigit(s(0)) Then
          Return s
        Else
          Return " " + s
        End If
      Case 0
        If s = "" Then Return ""
        s = If(Char.IsLetterOrDigit(s(0)), " " + s, s)
        If Char.IsLetterOrDigit(s(s.Length - 1)) Then Return s & " " Else Return s
      Case 1
        If s = "" Then
          Return ""
        ElseIf Not Char.IsLetterOrDigit(s(s.Length - 1)) Then
          Return s
        Else
          Return s & " "
        End If
      Case Else
        Return ""
    End Select
  End Function
  Default Property xml(ByVal dom As Xml.XmlDocument, ByVal livedit As Boolean, ByVal newid As Boolean) As Xml.XmlElement
    Get
      Return createxmlnode(dom, livedit)
    End Get
    Set(ByVal value As Xml.XmlElement)
      name = value.GetAttribute("name")
      type = value.GetAttribute("type")
      ' The enum is resolved from the type name, so isenum follows the type given in the XML.
      isenum = If(mlib.enumD.ContainsKey(type), mlib.enumD(type), Nothing)
      Dim t As String = value.GetAttribute("min") : If t > "" Then min = val(t)
      t = value.GetAttribute("max") : If t > "" Then max = val(t)
      Me.value = value.GetAttribute("value")
      If paramh.ContainsKey(type) Then
        ' A type registered in paramh gets a new custom editor instance, which is also set as the
        ' block's vp; library blocks do not load the value into it.
        vp = CType(Activator.CreateInstance(paramh(type)), visualParam)
        vp.type = type : vp.mblock = Me.myBlock
        If Not myBlock.islib Then
          vp.setvalue(Me.value)
        End If

        myBlock.vp = vp
      End If

      datatype = value.GetAttribute("datatype")
      t = value.GetAttribute("mapped") : If t > "" Then mapped = True
      t = value.GetAttribute("c2") : If t > "" Then commentt = t
      hide = value.GetAttribute("hide") = "true"
      ' Rebuilds the lists written by createxmlnode; when child nodes exist but none is "inners",
      ' the lists are left empty rather than Nothing.
      If value.HasChildNodes Then
        iblock = New List(Of blockC) : ival = New List(Of String)
        For Each inners As Xml.XmlElement In value.ChildNodes
          If inners.Name <> "inners" Then Continue For
          ival.Add(inners.GetAttribute("innertext"))
          For Each xe As Xml.XmlElement In inners.ChildNodes
            Dim b As blockC = blockC.copyfromXML(xe, newid) : b.myContainer = myBlock
            blksadd(b)
            If b.shape = blockC.shapeE.none Then b.shape = blockC.shapeE.rrect
            iblock.Add(b) : ival.Add(xe.GetAttribute("innertext"))
          Next
        Next
      End If
    End Set
  End Property
End Class
