' Translates a program written with sequential pseudo-commands (waits, loops, if and select tests,
' function calls, moves and _t terminal commands) into event code in which each sequence runs as a
' state machine inside an "onevent timer0" handler. pprocess reads the source lines and matches
' each against an ordered list of regular expressions. It writes output either to normalL (plain
' event code) or to timerL (numbered "elseif(_pc==N)" states), and ptrL points at the current
' target. startLoop, addLoop/addLoop2 and starttest/addtest/finishtest allocate state numbers
' through loopIdx and leave placeholder lines, which are rewritten with procLinC.change once the
' jump target is known. save must run pprocess before writing the variable list, because the
' counts of loop counters and return variables come from it.
Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Text.RegularExpressions

Public Class asebC
    Inherits fhandlerC
    ''' <summary>
    ''' Stack of loops whose closing "}" has not been read yet; the last entry is the innermost
    ''' loop.
    ''' </summary>
    Private loopL As New List(Of loopC)
    ''' <summary>
    ''' Number of the most recently allocated timer state; addLoop and addLoop2 add one before
    ''' writing the matching "elseif(_pc==N)" header.
    ''' </summary>
    Private loopIdx As Integer
    ''' <summary>
    ''' Line buffer that prefixes every added line with tab spaces; callers raise and lower tab
    ''' around nested blocks.
    ''' </summary>
    Private Class procLinC
        Public l As New List(Of String)
        Public tab As Integer
        Private Function ind() As String
            Return New String(" "c, tab)
        End Function
        Public Sub clear()
            tab = 0
            l.Clear()
        End Sub
        Public Sub add(ByVal s As String)
            l.Add(ind() & s)
        End Sub
        Public Sub add(ByVal l As List(Of String))
            For Each s In l
                add(s)
            Next
        End Sub
        Public Sub add(ByVal ParamArray o() As String)
            For Each s In o
                add(s)
            Next
        End Sub
        ''' <summary>
        ''' The indentation is joined to the format string before formatting, so the arguments land
        ''' after the spaces.
        ''' </summary>
        Public Sub addF(ByVal s As String, ByVal ParamArray o() As Object)
            l.Add(String.Format(ind() + s, o))
        End Sub
        ''' <summary>
        ''' Overwrites an earlier line by index, indenting it with the current tab rather than the
        ''' tab it was written with; used to fill in jump targets once they are known.
        ''' </summary>
        Public Sub change(ByVal i As Integer, ByVal s As String)
            l(i) = ind() & s
        End Sub
    End Class
    ''' <summary>
    ''' timerL collects the state-machine body of the timer event and normalL the plain event code;
    ''' ptrL points at the one being written.
    ''' </summary>
    Dim timerL As New procLinC
    Dim normalL As New procLinC
    Dim ptrL As procLinC
    ''' <summary>
    ''' One open loop. iniL lines run once before the loop, startL lines head each pass, and endL
    ''' lines close it and jump back. A "{0}" in startL is later filled with the exit state, and a
    ''' "{0}" in endL with idx.
    ''' </summary>
    Private Class loopC
        Public startIdx, idx As Integer
        ''' <summary>
        ''' Marks loops whose startL opens an if/else that needs a closing "end" before the next
        ''' state header.
        ''' </summary>
        Public addend As Boolean
        Public code As String
        Public iniL, startL, endL As New List(Of String)
        Public Sub New(ByVal t As String)
            code = t
        End Sub
        Public Sub seti(ByVal i As setw, ByVal ParamArray o() As String)
            Select Case i
                Case setw.ini
                    iniL.AddRange(o)
                Case setw.start
                    startL.AddRange(o)
                Case setw.fin
                    endL.AddRange(o)
            End Select
        End Sub
    End Class
    Public Enum setw
        ini
        start
        fin
    End Enum
    ''' <summary>
    ''' Number of such pending "end" lines; addLoop and addLoop2 write one at each new state header
    ''' and decrement it.
    ''' </summary>
    Public addend As Integer
    ''' <summary>
    ''' Label of the last state written, reported in the error message of pprocess.
    ''' </summary>
    Public lastL As String
    ''' <summary>
    ''' lpc counts repeat(n) counters (_lp variables) and fctr counts defined functions (_ret
    ''' variables); save declares that many of each.
    ''' </summary>
    Dim lpc, fctr As Integer

    ''' <summary>
    ''' The timer handler does "_pc+=1" before choosing a state, so a jump always stores the target
    ''' number minus one. That is why idx is loopIdx - 1 just after addLoop has opened the loop's
    ''' first state.
    ''' </summary>
    Private Sub startLoop(ByVal l As loopC)
        lastL = l.code

        With l
            ' Coming from plain event code, the ini lines run there and _pc is set so the next
            ' timer tick enters the loop state. A period of 1 makes that tick come at once.
            If ptrL IsNot timerL Then
                ptrL.add(.iniL)
                ptrL.addF("_pc={0}", loopIdx)
                ptrL.add("timer.period[0]=1")
                ptrL = timerL
            Else
                ' Inside the timer, ini lines need a state of their own, so that jumping back to
                ' idx does not run them again.
                If .iniL.Count > 0 Then
                    ptrL.add(.iniL)
                    addLoop("loop")
                End If
            End If

            loopL.Add(l)
            addLoop("loop for" & l.code)
            ' startIdx records where the start lines sit, so the closing "}" can rewrite their
            ' "{0}" with the exit state.
            .startIdx = timerL.l.Count
            .idx = loopIdx - 1
            timerL.add(.startL)
            ' The start lines left an "else" open; the extra indentation is for the body, and the
            ' counter makes the next state header close it with "end".
            If .addend Then
                addend += 1
                timerL.tab += 2
            End If
        End With
    End Sub

    ''' <summary>
    ''' Opens a new timer state labelled w. If the current test branch is still open, it is first
    ''' closed with an else that jumps on to the next test. That "_pc=next" line is a placeholder
    ''' whose index goes to curtest.lastpc for later patching.
    ''' </summary>
    Private Sub addLoop(ByVal w As String)
        If curtest IsNot Nothing AndAlso curtest.inif Then
            ptrL.tab -= 2
            ptrL.add("else")
            ptrL.tab += 2

            curtest.lastpc = ptrL.l.Count
            ptrL.add("_pc=next")
            ptrL.tab -= 2

            ptrL.add("end")
            curtest.inif = False
        End If
        loopIdx += 1
        If addend > 0 Then
            timerL.tab -= 2
            timerL.add("end")
            addend -= 1
        End If
        timerL.tab -= 2
        ' The header is written two spaces out so it lines up with the preceding "if(_pc==...)"
        ' chain, and the body under it is indented back in.
        timerL.addF("elseif(_pc=={0})then #{1}", loopIdx, w)
        timerL.tab += 2
        lastL = w
    End Sub
    ''' <summary>
    ''' Same as addLoop without closing an open test branch; the test routines call it because they
    ''' close branches themselves.
    ''' </summary>
    Private Sub addLoop2(ByVal w As String)
        loopIdx += 1
        If addend > 0 Then
            timerL.tab -= 2
            timerL.add("end")
            addend -= 1
        End If
        timerL.tab -= 2
        timerL.addF("elseif(_pc=={0})then #{1}", loopIdx, w)
        timerL.tab += 2
        lastL = w
    End Sub

    ''' <summary>
    ''' A defined function: pc is the state number stored just before its body state, idx numbers
    ''' its _ret variable, and oldptr is the buffer to resume after its closing "}".
    ''' </summary>
    Private Class funcC
        Public nam, arg As String
        Public idx, pc As Integer
        Public oldptr As procLinC
    End Class
    Dim funcL As New List(Of funcC)
    Dim callerL As New List(Of callerC)
    ''' <summary>
    ''' One call site: ptr and pc locate the "_pc=?" placeholder, with "_ret=?" just before it, and
    ''' loopidx is the return target.
    ''' </summary>
    Private Class callerC
        Public nam, arg As String
        Public idx, pc, loopidx As Integer
        Public ptr As procLinC
        Sub New(ByVal s As String)
            nam = s : arg = ""
        End Sub
    End Class
    ''' <summary>
    ''' Writes two placeholder lines for a call and opens the state in which execution resumes;
    ''' pprocess later replaces them with "_ret{n}=return point" and "_pc=function start". With
    ''' loopIdx 7, the return value is 7, and "_pc=_ret{n}" plus the handler's increment lands in
    ''' state 8, the one opened here.
    ''' </summary>
    Private Sub initc(ByVal f As callerC)
        callerL.Add(f)
        f.ptr = ptrL
        f.pc = ptrL.l.Count + 1
        f.loopidx = loopIdx
        ptrL.addF("_ret=?")
        ptrL.add("_pc=?")
        If ptrL IsNot timerL Then
            ptrL.add("timer.period[0]=1")
            ptrL = timerL
        End If
        addLoop("return from:" & f.nam)
    End Sub
    ''' <summary>
    ''' State of one if or select chain; chains nest through testL, and curtest is the innermost.
    ''' </summary>
    Private Class testc
        Public iscase As Boolean
        Public inif As Boolean
        Public casev As String
        ''' <summary>
        ''' Line indices of each branch's "_pc=end" placeholder, all rewritten by finishtest so that
        ''' they leave the chain.
        ''' </summary>
        Public pcs As New List(Of Integer)
        ''' <summary>
        ''' Zero can mean none, because index 0 of the timer buffer is always the onevent line.
        ''' </summary>
        Public lastpc As Integer 'nr of code line at end of last test
        Public Sub addend(ByVal i As Integer)
            pcs.Add(i)
        End Sub
    End Class
    Dim testL As New List(Of testc)
    Dim curtest As testc
    ''' <summary>
    ''' Starts a test chain in the timer. With v Nothing, i is a plain condition; otherwise i is the
    ''' select expression and v the first case value, compared with "==".
    ''' </summary>
    Private Sub starttest(ByVal i As String, Optional ByVal v As String = Nothing)
        ' Coming from plain event code, _pc is set to the current number and addLoop2 opens the
        ' next state, so the test runs on the next tick.
        If ptrL IsNot timerL Then
            ptrL.addF("_pc={0}", loopIdx)
            ptrL.add("timer.period[0]=1")
            ptrL = timerL
            addLoop2("first test")
        End If
        curtest = New testc
        If v Is Nothing Then
            ptrL.addF("if ({0}) then", i)
        Else
            curtest.iscase = True
            curtest.casev = i
            ptrL.addF("if ({0}=={1}) then", i, v)
        End If
        testL.Add(curtest)
        ptrL.tab += 2
        curtest.inif = True
    End Sub
    ''' <summary>
    ''' Ends the current branch with a "_pc=end" placeholder and opens a new state holding the next
    ''' branch; v Nothing starts the else or default branch, which runs unconditionally. A false
    ''' test needs no jump, because the handler's loop simply moves on to that next state.
    ''' </summary>
    Private Sub addtest(ByVal v As String)
        curtest.addend(ptrL.l.Count)
        ptrL.addF("_pc=end")
        If curtest.inif Then
            ptrL.tab -= 2
            ptrL.addF("end")
        End If
        ' If the branch spanned states, its else jump is pointed here: storing loopIdx makes the
        ' handler enter the state that addLoop2 is about to open.
        If curtest.lastpc > 0 Then
            ptrL.change(curtest.lastpc, "_pc=" & loopIdx)
            curtest.lastpc = 0
        End If
        addLoop2("next test")
        If v Is Nothing Then
            curtest.inif = False
            curtest.lastpc = 0
        Else
            curtest.inif = True
            If curtest.iscase Then
                ptrL.addF("if ({0}=={1}) then", curtest.casev, v)
            Else
                ptrL.addF("if ({0}) then", v)
            End If
        End If
        ptrL.tab += 2
    End Sub
    ''' <summary>
    ''' Closes the innermost chain. Every pending "_pc=end" and "_pc=next" is set to loopIdx, so
    ''' after the increment they all reach the "finished test" state opened next; then the chain is
    ''' popped.
    ''' </summary>
    Private Sub finishtest()
        With curtest
            If .lastpc > 0 Then
                ptrL.change(.lastpc, "_pc=" & loopIdx)
            End If
            ptrL.tab -= 2
            If .inif Then
                ptrL.add("end")
            End If
            For Each i In .pcs
                ptrL.change(i, "_pc=" & loopIdx)
            Next
            addLoop2("finished test")
        End With
        testL.RemoveAt(testL.Count - 1)
        If testL.Count = 0 Then
            curtest = Nothing
        Else
            curtest = testL(testL.Count - 1)
        End If
    End Sub

    Public Sub New()
        comment = "# "
        delim = ""
        functparen = True
    End Sub

    ''' <summary>
    ''' Builds the block tree, fills the template sections "info", "pub" and "var", and writes the
    ''' filled template to fn as ASCII, replacing any existing file.
    ''' </summary>
    Public Overrides Sub save(ByVal cg As codeGenC)
        Dim d As XmlDocument = blks2code(Nothing, cg)

        Dim sw As StreamWriter
        Dim i As Integer
        Dim elmt As XmlElement

        With (cg.cgd("info"))
            .Clear()
            For Each elmt In d.SelectSingleNode("/blocks/imports").ChildNodes
                .Add(String.Format("#include ""{0}""", elmt.GetAttribute("file")))
            Next
        End With
        ' This must come before the variable list, since it sets lpc and fctr.
        pprocess(cg.cgd("pub"))
        With (cg.cgd("var"))
            .Clear()
            ' Fixed variables used by the emitted code: _pc is the state number, _m1, _m2 and _mc
            ' serve the moves, and _tcmd, _t1 and _t2 serve the _t commands.
            .Add(String.Format("var _t1"))
            .Add(String.Format("var _t2"))
            For Each elmt In d.SelectSingleNode("/blocks/variables").ChildNodes
                .Add(String.Format("var {0}", elmt.GetAttribute("name")))
            Next
            For i = 0 To lpc - 1
                .Add(String.Format("var _lp{0}", i))
            Next
            For i = 0 To fctr - 1
                .Add(String.Format("var _ret{0}", i))
            Next
            .Add(String.Format("var _pc"))
            .Add(String.Format("var _m1"))
            .Add(String.Format("var _m2"))
            .Add(String.Format("var _mc"))
            .Add(String.Format("var _tcmd"))
        End With

        sw = New System.IO.StreamWriter(fn, False, System.Text.Encoding.ASCII)
        sw.Write(cg.fillTemplate())
        sw.Close()
    End Sub

    ''' <summary>
    ''' Rewrites argL in place. The source lines are copied to srcL, argL becomes the buffer of
    ''' normalL, and at the end the timer handler is appended after the plain code.
    ''' </summary>
    Private Sub pprocess(ByRef argL As List(Of String))
        ' An empty program still gets a startup block that idles the state machine and stops both
        ' motors.
        If argL.Count = 0 Then
            argL.Add("timer.period[0]=1000")
            argL.Add("_pc=0")
            argL.Add(" motor.left.target=0")
            argL.Add(" motor.right.target=0")
        End If
        lastL = "init process"
        Dim hideMode As Boolean
        Dim curLine As String = ""
        Dim finAdded As Boolean
        Dim funcD As Dictionary(Of String, funcC)
        Dim inFunc As Boolean
        Dim tcode As Integer
        Dim h As Integer
        Dim line As String
        Dim m As Match
        Try
            Dim srcL As New List(Of String)
            srcL.AddRange(argL)
            ' normalL shares argL's list object, so clearing it here also empties argL; the copy
            ' in srcL keeps the input.
            normalL.l = argL
            ptrL = normalL
            normalL.clear()
            timerL.clear()
            loopIdx = 1
            addend = 0
            fctr = 0
            loopL.Clear()
            funcL.Clear()
            testL.Clear()
            curtest = Nothing
            ptrL.add("_mc=500")
            ptrL.add("_t1=0")
            ' The handler sets the period to 3000 and keeps stepping _pc while it stays 3000. A
            ' state that changes the period ends the pass, and the next state runs on the next
            ' tick. State 1 sets _pc to 0 and returns, so _pc=0 means idle.
            timerL.add("onevent timer0#begin setting up timer")
            timerL.tab += 2
            timerL.add("timer.period[0]=3000",
                       "while(timer.period[0]==3000)do",
                       "  _pc+=1",
                       "  if(_pc==1)then",
                       "    _pc=0",
                       "    return #end setting up timer")
            ' The extra indentation makes the "elseif" headers written later join the "if(_pc==1)"
            ' chain.
            timerL.tab += 4
            lpc = 0
            callerL.Clear()
            funcD = New Dictionary(Of String, funcC)
            Dim patL As New List(Of String)
            ' Patterns are tried in order and the first match wins. So the four-argument repeat
            ' precedes the one-argument one, the "}_..." forms precede the bare "}", and the
            ' generic call pattern comes last.
            patL.Add("_wait\((.+)\)")
            patL.Add("_repeat{")
            patL.Add("_while\((.+)\){")
            patL.Add("_repeat\((.+),(.+),(.+),(.+)\){")
            patL.Add("_until\((.+)\){")
            patL.Add("_repeat\((.+)\){")
            patL.Add("_func (.+)\((.*)\){")
            patL.Add("_move_mm\((.*),(.*)\)")
            patL.Add("_move_deg\((.*),(.*)\)")
            patL.Add("_motor_set_cruise\((.*)\)")
            patL.Add("_if\((.+)\){")
            patL.Add("}_elseif\((.+)\){")
            patL.Add("}_else{")
            patL.Add("}_endif")
            patL.Add("_select \((.+)\) case \((.+)\){")
            patL.Add("}_case\((.+)\){")
            patL.Add("}_default{")
            patL.Add("}_endcase")
            patL.Add("}")
            patL.Add("^onevent")
            patL.Add("^_start")
            patL.Add("#h")
            patL.Add("_t(\S+)\((.*)\)")
            patL.Add("^(\w+)\((.*)\)")
            ' Built-in functions for the move and _t commands are appended after the user program
            ' and compiled like user functions. _mm drives both motors the same way and _deg in
            ' opposite directions, each at half of _mc, with _m2 choosing the sign and _m1 the
            ' wait.
            srcL.Add("_func _mm(){")
            srcL.Add("if _m2==0 then")
            srcL.Add(" motor.left.target=_mc/2")
            srcL.Add(" motor.right.target=_mc/2")
            srcL.Add("else")
            srcL.Add(" motor.left.target=-_mc/2")
            srcL.Add(" motor.right.target=-_mc/2")
            srcL.Add("end")
            srcL.Add("_wait(_m1)")
            srcL.Add(" motor.left.target=0")
            srcL.Add(" motor.right.target=0")
            srcL.Add("}")
            srcL.Add("_func _deg(){")
            srcL.Add("if _m2==0 then")
            srcL.Add(" motor.left.target=-_mc/2")
            srcL.Add(" motor.right.target=_mc/2")
            srcL.Add("else")
            srcL.Add(" motor.left.target=_mc/2")
            srcL.Add(" motor.right.target=-_mc/2")
            srcL.Add("end")
            srcL.Add("_wait(_m1)")
            srcL.Add(" motor.left.target=0")
            srcL.Add(" motor.right.target=0")
            srcL.Add("}")
            ' _term adds 4000 to _tcmd when it equals the stored _t1, then stores it in _t1 and
            ' sets a 50 ms period.
            srcL.Add("_func _term(){")
            srcL.Add("if _tcmd==_t1 then")
            srcL.Add(" _tcmd+=4000")
            srcL.Add("end")
            srcL.Add("timer.period[0]=50")
            srcL.Add("_t1=_tcmd")
            srcL.Add("}")
            ' Empties the string table that addstr fills, so indexes restart at 0 for each run.
            If TypeOf vpwidget.globals.d Is vplib.asebaC Then
                CType(vpwidget.globals.d, vplib.asebaC).strs.Clear()
            End If
            For Each line In srcL
                line = line.Trim()
                If line = "" Then
                Else
                    curLine = line
                    ' Lines between two "#h" markers are dropped.
                    If hideMode Then
                        If Regex.Match(line, "#h").Success Then
                            hideMode = False
                        End If
                    Else
                        ' Each _cond(lhs,op,rhs) becomes "lhs op rhs", where op picks the entry of
                        ' ops at the index vali returns for the middle argument; the loop repeats
                        ' until no _cond is left. If vali gives 0, "_if(_cond(a,0,b)){" becomes
                        ' "_if(a == b){".
                        Do
                            m = Regex.Match(line, "_cond\((.+?),(.+?),(.+?)\)")
                            If Not m.Success Then Exit Do
                            Dim p As Integer = vpwidget.globals.vali(m.Groups(2).Value)
                            Dim ops() As String = "==,&gt;,&lt;,!=,and,or".Split(","c)
                            Dim opr As String = ops(p)
                            p = m.Index + m.Length
                            Dim pre As String = line.Substring(0, m.Index)
                            Dim lhs As String = m.Groups(1).Value
                            Dim rhs As String = m.Groups(3).Value
                            Dim rest As String = line.Substring(p, line.Length - p)
                            line = String.Format("{0}{1} {2} {3}{4}", pre, lhs, opr, rhs, rest)
                        Loop
                        For h = 0 To patL.Count - 1
                            m = Regex.Match(line, patL(h))
                            If m.Success Then
                                Select Case h
                                    Case 0
                                        ' A wait sets the period to the delay, which ends the
                                        ' handler pass; the new state runs on the next tick, so
                                        ' the code after the wait runs about that many
                                        ' milliseconds later.
                                        ptrL.addF("timer.period[0]={0}", m.Groups(1).Value)
                                        If ptrL IsNot timerL Then
                                            ptrL.addF("_pc={0} #switch to timer for {1}", loopIdx, line)
                                            ptrL = timerL
                                        End If
                                        addLoop("finished wait")
                                    Case 1
                                        Dim repL As New loopC(line)
                                        ' Endless repeat: its only step is the jump back at the
                                        ' closing "}".
                                        repL.seti(setw.fin, "_pc={0} #end of repeat loop, back to begin")
                                        startLoop(repL)
                                    Case 2
                                        Dim whileL As New loopC(line)
                                        whileL.seti(setw.start,
                                                    String.Format("if(not({0})) then", m.Groups(1).Value),
                                                    "  _pc={0} #exit while",
                                                    "else")
                                        whileL.addend = True
                                        whileL.seti(setw.fin, "_pc={0} #end of while, back to begin")
                                        startLoop(whileL)
                                    Case 3
                                        ' repeat(v,from,to,step) tests at the bottom: with
                                        ' repeat(i,1,3,1), the body runs with i at 1, 2 and 3 and
                                        ' leaves when i equals 3. The jump back uses the current
                                        ' loopIdx, which after the increment reaches the loop's
                                        ' first state, through an empty state when startLoop gives
                                        ' the ini lines their own.
                                        Dim forL As New loopC(line)
                                        forL.seti(setw.ini, String.Format("{0}={1}#init {2})", m.Groups(1).Value, m.Groups(2).Value, line))
                                        forL.seti(setw.fin,
                                                  String.Format("if(not({0}=={1})) then #back to begin{2}", m.Groups(1).Value, m.Groups(3).Value, line),
                                                  String.Format("  {0}+={1}", m.Groups(1).Value, m.Groups(4).Value),
                                                  "  _pc=" & loopIdx,
                                                  "end")
                                        startLoop(forL)
                                    Case 4
                                        Dim untilL As New loopC(line)
                                        untilL.seti(setw.start,
                                                    String.Format("if({0}) then", m.Groups(1).Value),
                                                    "  _pc={0} #exit while",
                                                    "else")
                                        untilL.addend = True
                                        untilL.seti(setw.fin, "_pc={0} #end of while, back to begin")
                                        startLoop(untilL)
                                    Case 5
                                        ' repeat(n) has its own counter _lp{lpc}, which is set to
                                        ' n before the loop, tested at the top and decremented at
                                        ' the bottom, so n=2 runs the body twice and n=0 skips it.
                                        Dim repNL As New loopC(line)
                                        repNL.seti(setw.ini, String.Format("_lp{1}={0}#init repeat({0})", m.Groups(1).Value, lpc))
                                        repNL.seti(setw.start,
                                                   String.Format("if(_lp{0}==0) then #finish {1} ", lpc, line),
                                                   "  _pc={0}",
                                                   "else")
                                        repNL.addend = True
                                        repNL.seti(setw.fin,
                                                   String.Format("_lp{0}-=1", lpc),
                                                   "_pc={0} #end of repeat(), back to begin")
                                        startLoop(repNL)
                                        lpc += 1
                                    Case 6
                                        ' Ends the preceding timer sequence with "_pc=0", so it
                                        ' goes idle instead of falling into the function's first
                                        ' state.
                                        If ptrL Is timerL And Not finAdded Then
                                            finAdded = True
                                            ptrL.add("_pc=0#fin")
                                        End If
                                        Dim newF As New funcC
                                        newF.nam = m.Groups(1).Value
                                        newF.arg = m.Groups(2).Value
                                        ' addLoop below opens state loopIdx+1 as the body,
                                        ' matching the rule that jumps store the target minus one.
                                        newF.pc = loopIdx
                                        newF.idx = fctr
                                        newF.oldptr = ptrL
                                        fctr += 1
                                        funcL.Add(newF)
                                        funcD(newF.nam) = newF
                                        ptrL = timerL
                                        addLoop(line)
                                        inFunc = True
                                    Case 7, 8
                                        ' For _move_mm(d,dir) and _move_deg(d,dir), _m1 and _m2
                                        ' get the two arguments, and the call goes to _mm or _deg.
                                        ptrL.addF("_m1={0}", m.Groups(1).Value)
                                        ptrL.addF("_m2={0} #{1}", m.Groups(2).Value, line)
                                        initc(New callerC(If(h = 7, "_mm", "_deg")))
                                    Case 9
                                        ptrL.addF("_mc={0}", m.Groups(1).Value)
                                    Case 10
                                        starttest(m.Groups(1).Value, Nothing)
                                    Case 11
                                        addtest(m.Groups(1).Value)
                                    Case 12
                                        addtest(Nothing)
                                    Case 13
                                        finishtest()
                                    Case 14
                                        starttest(m.Groups(1).Value, m.Groups(2).Value)
                                    Case 15
                                        addtest(m.Groups(1).Value)
                                    Case 16
                                        addtest(Nothing)
                                    Case 17
                                        finishtest()
                                    Case 18
                                        ' A "}" first closes the innermost open loop; only when
                                        ' none is open does it end the current function, and
                                        ' otherwise it is an error.
                                        If loopL.Count > 0 Then
                                            Dim lp As loopC = loopL(loopL.Count - 1)
                                            loopL.RemoveAt(loopL.Count - 1)
                                            lastL = "}" & lp.code
                                            ' The start lines' "{0}" becomes loopIdx, the state
                                            ' holding the end lines, so the exit lands in the
                                            ' "finished loop" state opened below. The end lines'
                                            ' "{0}" becomes idx, the jump back to the loop's first
                                            ' state.
                                            If lp.startL.Count > 0 Then
                                                For Each sl As String In lp.startL
                                                    If sl.Contains("{0}") Then
                                                        ptrL.change(lp.startIdx, String.Format(sl, loopIdx))
                                                    Else
                                                        ptrL.change(lp.startIdx, sl)
                                                    End If
                                                    lp.startIdx += 1
                                                Next
                                            End If
                                            For Each sl As String In lp.endL
                                                If sl.Contains("{0}") Then
                                                    ptrL.addF(sl, lp.idx)
                                                Else
                                                    ptrL.add(sl)
                                                End If
                                            Next
                                            addLoop("finished loop")
                                        ElseIf inFunc Then
                                            inFunc = False
                                            Dim retF As funcC = funcL(funcL.Count - 1)
                                            funcL.RemoveAt(funcL.Count - 1)
                                            ' The return jumps to the value that the caller stored
                                            ' in this function's _ret variable.
                                            timerL.addF("_pc=_ret{1} #return from:{0}", retF.nam, retF.idx)
                                            ptrL = retF.oldptr
                                        Else
                                            Throw New Exception("Extra }")
                                        End If
                                    Case 19
                                        ' A new onevent ends any open timer sequence and switches
                                        ' back to plain code; the event line is copied after a
                                        ' blank line.
                                        If ptrL Is timerL And Not finAdded Then
                                            ptrL.add("_pc=0#fin")
                                        End If
                                        finAdded = False
                                        ptrL = normalL
                                        ptrL.add("")
                                        ptrL.add(line)
                                    Case 20
                                        ' _start only switches output back to plain code.
                                        ptrL = normalL
                                    Case 21
                                        hideMode = Not hideMode
                                    Case 22
                                        ' Terminal commands put a kind code in _tcmd and its
                                        ' argument in _t2, then call _term. String kinds encode
                                        ' the table index: _tstr with index 3 gives 2003, and
                                        ' _tstrnum gives 1000 plus the index. _tpos(3,4) gives
                                        ' _t2=3*256+4=772.
                                        Select Case m.Groups(1).Value
                                            Case "str"
                                                tcode = 2000 + addstr(m.Groups(2).Value)
                                            Case "dec"
                                                tcode = 2
                                                ptrL.addF("_t2={0}", m.Groups(2).Value)
                                            Case "strnum"
                                                Dim parts() As String = m.Groups(2).Value.Split(","c)
                                                tcode = 5
                                                If parts.Length = 2 Then
                                                    ptrL.addF("_t2={0}", parts(1))
                                                    tcode = 1000 + addstr(parts(0))
                                                Else
                                                    ptrL.addF("_t2=0 ######ERROR, could not parse strnum")
                                                End If
                                            Case "cmd"
                                                tcode = 4
                                                ptrL.addF("_t2={0}", m.Groups(2).Value)
                                            Case "pos"
                                                Dim xy() As String = m.Groups(2).Value.Split(","c)
                                                tcode = 5
                                                If xy.Length = 2 Then
                                                    ptrL.addF("_t2={0}*256+{1}", xy(0), xy(1))
                                                Else
                                                    ptrL.addF("_t2=0 ######ERROR, could not parse x,y")
                                                End If
                                            Case "col"
                                                tcode = 6
                                                ptrL.addF("_t2={0}", m.Groups(2).Value)
                                        End Select
                                        ptrL.addF("_tcmd={0} #", tcode, line)
                                        initc(New callerC("_term"))
                                    Case 23
                                        ' Any other "name(args)" line calls a function defined
                                        ' with _func; the arguments are not passed.
                                        initc(New callerC(m.Groups(1).Value))
                                End Select
                                ' Setting h past the end stops the search. If nothing matched, the
                                ' For leaves h equal to patL.Count and the line is copied
                                ' verbatim.
                                h = patL.Count + 1
                            End If
                        Next
                        If h = patL.Count Then
                            ptrL.add(line)
                        End If
                    End If
                End If
            Next
            ' If the last sequence was not ended, it is ended here with _pc=0.
            If Not finAdded Then
                ptrL.add("_pc=0")
            End If
            ' Closes the "if(_pc==...)" chain and the while loop of the handler.
            timerL.tab -= 4
            timerL.add("  end", "end")
            ' Call targets are patched only now, because a function may be defined after it is
            ' called; a name without a definition raises an error.
            For Each cr As callerC In callerL
                Dim fdef As funcC = Nothing
                If Not funcD.TryGetValue(cr.nam, fdef) Then
                    Throw New Exception("Function not defined:" & cr.nam)
                End If
                cr.ptr.change(cr.pc - 1, String.Format("_ret{2}={0}#jump to {1}", cr.loopidx, fdef.nam, fdef.idx))
                cr.ptr.change(cr.pc, String.Format("_pc={0}", fdef.pc))
            Next
            argL.AddRange(timerL.l)
        Catch ex As Exception
            ' Any failure is rethrown with the source line being processed and the last state
            ' label.
            Throw New Exception("Problem processing code:" & curLine & ". Last loop was:" & lastL & ". " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of s in the string table of vpwidget.globals.d, adding it when absent,
    ''' after stripping one pair of surrounding double quotes, so "\"hi\"" and "hi" share one index.
    ''' </summary>
    Private Function addstr(ByVal s As String) As Integer
        If s.Length < 1 Then
            s = ""
        End If
        If s.Length > 1 AndAlso s(0) = """" AndAlso s(s.Length - 1) = """" Then
            s = s.Substring(1, s.Length - 2)
        End If
        Dim idx As Integer
        Dim strL As List(Of String) = CType(vpwidget.globals.d, vplib.asebaC).strs
        idx = strL.IndexOf(s)
        If idx > -1 Then
            Return idx
        End If
        strL.Add(s)
        Return strL.Count - 1
    End Function
End Class
