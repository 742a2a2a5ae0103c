' Compiles the current block program into a text program by filling named lists of code fragments
' (cgd) and then expanding a hardware template that refers to those lists by name. save12b picks a
' file handler from the extension and dosave passes the collected blocks and this object to that
' handler's save. createCG resets state through initcompile and compiles each head block, which
' adds fragments to cgd and object names to reql. It then calls getvarlist, getVPCfg and
' getObjList in that order, because each reads fields and lists set by the one before.
' fillTemplate walks mhw.templateL, honouring #if/#end if lines and $name directives, to produce
' the final text.
Imports System.IO
Imports System.Text.RegularExpressions

Public Class codeGenC
    'general info
    Public writebrk As Boolean
    Public dir As String
    Public delDir As String
    ''' <summary>
    ''' Section name to list of output lines; the constructor creates every key the code looks up,
    ''' initcompile empties the lists but keeps the keys, and fillTemplate can replace a list or add
    ''' new keys. Reading a key that was never created throws.
    ''' </summary>
    Public cgd As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Values tested by template "#if name=value" lines; createCG sets "txconduit" and "device".
    ''' </summary>
    Public tdef As New Dictionary(Of String, String)
    ''' <summary>
    ''' Extra object name to file; getObjList appends each pair to the "obj" section, and clear()
    ''' empties it.
    ''' </summary>
    Public extraobjd As New Dictionary(Of String, String)
    ''' <summary>
    ''' Object names required by the head block being compiled; startCompile empties it before each
    ''' head block.
    ''' </summary>
    Public reql As New List(Of String)   'order req's are met
    ''' <summary>
    ''' Joined into the "statescon" line by getVPCfg.
    ''' </summary>
    Public states As New List(Of String)
    ''' <summary>
    ''' Each entry becomes a "_c" variable with its current live value in getvarlist when liveedit
    ''' is positive.
    ''' </summary>
    Public controlVars As New List(Of param)
    ''' <summary>
    ''' createCG sets 0 when live editing was requested and -1 otherwise.
    ''' </summary>
    Public liveedit As Integer
    Public mhw As hardwarec = globals.defaulthw
    ''' <summary>
    ''' Blocks handed to compileBlocks; only those with no previous block start a compile.
    ''' </summary>
    Public mblks As New List(Of blockC)


    'set maily by the caller
    Public is12 As Boolean
    ''' <summary>
    ''' When set, objects that have inline text are pasted into the "inline" section instead of
    ''' being listed in "obj".
    ''' </summary>
    Public inlineblx As Boolean
    'working variables to localize info, save in a datadictionary if needed
    Public dtrans As Dictionary(Of String, String)

    'local variable vars
    Public varsAll As New List(Of String)
    ''' <summary>
    ''' Working list of variable names: initcompile refills it from the defined variables, then
    ''' trackvar and trackDatVar add names while blocks compile.
    ''' </summary>
    Private varsTemp As New List(Of String)
    ''' <summary>
    ''' Starts as "vars=" in compileBlocks; getvarlist appends ",name" for each variable.
    ''' </summary>
    Private varmap As String = ""
    'variables to eliminate static memory allocation
    Private indstr As String
    ''' <summary>
    ''' indstr holds the leading whitespace of the template directive being expanded, so list
    ''' entries are emitted at the same indent.
    ''' </summary>
    Private tmp As String   'indstr,tmp,ptmp
    ''' <summary>
    ''' Pin string built by getvarlist and copied to the first channel's bit string by getVPCfg.
    ''' </summary>
    Private pinc As String
    Private comnt As String
    Private lvar As String
    Private fvar As String
    Private tstr As String
    Private tfile As String
    Private compilefn As String   'file to be compiled
    Private b As blockC
    Private msgctr As Integer   'current free message number
    Private n As Integer
    ''' <summary>
    ''' Sum of o.cogs over the required objects; reset by initcompile and checked against 7 in
    ''' getObjList.
    ''' </summary>
    Private ncogs As Integer
    ''' <summary>
    ''' When true, initcompile keeps the old varsTemp and compileBlocks compiles no blocks.
    ''' </summary>
    Dim stopfile As Boolean

    Private modfunc As Boolean

    ''' <summary>
    ''' Names of library objects the whole program needs; "_txc" and "_vp" can be added here without
    ''' any block asking for them.
    ''' </summary>
    Public globalObj As New List(Of String)
    ''' <summary>
    ''' Set when getVPCfg had to add "_vp" itself because no block required it.
    ''' </summary>
    Public forcedvp As Boolean
    Private varoff As Integer  'byte offset for the array variable

    ''' <summary>
    ''' File handler selected by extension in save12b; it receives this object in dosave.
    ''' </summary>
    Public fc As fhandlerC

#Region "New stuff"
    ''' <summary>
    ''' With init true, also sets the default translations and handler. Then it creates one empty
    ''' list per section name; the sort only changes the order the keys are added, since lookups are
    ''' by name.
    ''' </summary>
    Public Sub New(ByVal init As Boolean)
        If init Then
            initautosave()
        End If
        cgd.Clear()
        'have a bunch of string arrays defined
        Dim ss() As String = "custom calibrate array stacksize xvar interrupt fdef other servo import ctrl media must precede follow state statescon extra initobj initvar con pub obj dat stack main event msg msgcon msgbcst msgbcstsync cfg cfgstr pin var function inline info".Split()
        Array.Sort(ss)
        For Each tmp As String In ss
            cgd(tmp) = New List(Of String)
        Next
    End Sub


    ''' <summary>
    ''' Defaults used when no device has been chosen: the default translation table and a fspinC
    ''' handler.
    ''' </summary>
    Public Sub initautosave()
        dtrans = globals.trans("Propeller")
        fc = New fspinC()
    End Sub

#End Region


    ''' <summary>
    ''' Takes the current hardware and the translation table of the active device.
    ''' </summary>
    Public Sub initui()
        mhw = globals.curhw
        dtrans = globals.trans(vpwidget.globals.d.name)

    End Sub

    ''' <summary>
    ''' Names in vl are added to varsTemp without a duplicate check; a non-empty data file name is
    ''' kept once in "dat", which createCG later turns into File lines.
    ''' </summary>
    Public Sub trackDatVar(ByVal dd As String, ByVal vl() As String)
        If vl IsNot Nothing Then
            varsTemp.AddRange(vl)
        End If
        ' String comparison with "" is true only for a non-empty name; Nothing compares equal to
        ' "" in VB.
        If dd > "" Then
            If Not cgd("dat").Contains(dd) Then
                cgd("dat").Add(dd)
            End If
        End If
    End Sub


    ''' <summary>
    ''' varsAll is only refreshed by getvarlist, so names tracked after the last compile are not
    ''' seen here.
    ''' </summary>
    Public Function declared(ByVal s As String) As Boolean
        'check current block temp variables

        Return (globals.definedArrays.ContainsKey(s) OrElse varsAll.Contains(s))
    End Function


    Public Sub clear()
        extraobjd.Clear()
        states.Clear()
    End Sub

    ''' <summary>
    ''' Saves file f from directory d using a fresh object whose default translations and handler
    ''' are already set, with every option off.
    ''' </summary>
    Public Shared Sub save12b(ByVal f As String, ByVal d As String)
        'create a new codegen object just for saving
        Dim cgc As New codeGenC(True)
        cgc.dir = d
        cgc.save12b(False, False, f, False, False, False, False)
    End Sub


    ''' <summary>
    ''' An empty extension returns at once, which also skips the sheet refresh at the end.
    ''' </summary>
    Public Sub save12b(ByVal addid As Boolean, ByVal _inlineblx As Boolean, ByVal f As String, ByVal stopfile As Boolean, ByVal clrflag As Boolean, ByVal livedit As Boolean, ByVal throwex As Boolean)
        Try
            vpwidget.globals.d.custom = globals.curhw.custom
            Dim ext As String = IO.Path.GetExtension(f)
            writebrk = vpwidget.globals.d.debugg And vpwidget.globals.d.id = 8 And livedit  'don't put breaktpoints in a VP widget
            If ext = "" Then
                Return
            End If

            ' A .12b file uses the default hardware and translations and is written by the handler
            ' registered for ".spin".
            is12 = (ext = ".12b")
            If is12 Then
                mhw = globals.defaulthw
                dtrans = globals.trans("Propeller")
                ext = ".spin"
            Else
                initui()
            End If

            ' Live editing stays on only when the extension matches the device's live-edit
            ' extension.
            If livedit Then
                livedit = (ext = vpwidget.globals.d.livedit)

            End If


            fc = globals.fhandlerD(ext)
            With fc
                .fn = f
                .stopfile = stopfile
                .clrflag = clrflag
                .throwex = throwex
                .livedit = livedit
                .inlineblx = _inlineblx
                .addID = addid
            End With
            dosave()

        Catch ex As compileex
            Throw ex
        Catch ex As Exception
            ' Messages that start with "*" pass through unchanged; any other error is wrapped with
            ' a "Couldn't save file." prefix.
            If ex.Message.StartsWith("*") Then
                Throw ex
            End If
            Throw New Exception("Couldn't save file. " + ex.Message)
        End Try
        globals.sheet.dorefresh("saveas", False)
    End Sub


    'function should write to the cg object or the text program
    Public Sub dosave()
        ' In text mode the editor text is written as-is and no blocks are compiled.
        If globals.mm.intxt Then
            IO.File.WriteAllText(fc.fn, globals.mm.vs.np.Text)
            Return
        End If
        'setup the block tree to be converted to a program
        mblks.Clear()
        mblks.AddRange(globals.gettop())
        ' With inlining, blocks of every imported file are saved with the program too.
        If fc.inlineblx Then
            'write out all the blocks in this file
            For Each iff As importedFileC In globals.importL.fileL
                mblks.AddRange(iff.iblks)   'should be saved with the spin program
            Next
        End If
        fc.save(Me)
    End Sub

#Region "createCode"
    ''' <summary>
    ''' Chooses the file to compile from the device id, prepares the search directories and saves
    ''' the program there; out is only copied into the device's rslt and is never assigned, and the
    ''' result is always True.
    ''' </summary>
    Public Function makeimg(ByRef out As String) As Boolean
        compilefn = ""
        If vpwidget.globals.extd.idem Then
            ' Id 8 builds compiler include flags and a source list and lets the device set up the
            ' compile.
            If vpwidget.globals.d.id = 8 Then   'compiling; full path, no slash, standard arguments
                vpwidget.globals.d.vars = mhw.vars
                Dim idirL As List(Of String) = New List(Of String) 'changes when dynamic code is compiled
                Dim pmb As List(Of String) = New List(Of String)
                Dim src As List(Of String) = New List(Of String)  'files that need to be compiled 
                idirL.Add("-I.")
                src.Add("12b.cpp")
                src.Add("VPMove.cpp")
                src.Add("VPServo.cpp")
                src.Add("VPSerial.cpp")
                ' A hardware "link" entry adds one more source file.
                If mhw.vars.ContainsKey("link") Then
                    src.Add(mhw.vars("link"))
                End If
                ' Imported files flagged include are skipped; every other one adds its directory
                ' as a quoted flag, e.g. -I"C:\lib", and its full path to pmb.
                For Each f As importedFileC In globals.importL.fileL
                    If f.include Then
                        Continue For
                    End If
                    Dim fi As New FileInfo(f.abs_file)
                    idirL.Add("-I""" & fi.DirectoryName & """")
                    pmb.Add(f.abs_file)
                Next
                compilefn = CType(vpwidget.globals.d, vplib.arduinoC).setupcompile(vpwidget.globals.joinc(idirL, " "), src, pmb)
            ElseIf vpwidget.globals.d.id = 16 Then
                ' Ids 16 and 1 and the fallback branch compile into a new temp directory,
                ' remembered in delDir, named by the hardware's fname; id 1 adds the "_12b"
                ' suffix.
                compilefn = vpwidget.globals.extd.makeUTempDir
                delDir = compilefn
                compilefn = globals.curhw.fname(compilefn, "")
                vpwidget.globals.extd.dbg("make img" + compilefn)
                vpwidget.globals.d.vars = mhw.vars
            ElseIf vpwidget.globals.d.id = 256 Then
                compilefn = globals.pcmb(New String() {vpwidget.globals.extd.makeUTempDir(), "aseba.aesl"})
                ' varsAll here is the list from the last getvarlist, joined with commas.
                CType(vpwidget.globals.d, vplib.asebaC).varl = vpwidget.globals.joinc(varsAll, ",")
            ElseIf vpwidget.globals.d.id = 1 Then
                compilefn = vpwidget.globals.extd.makeUTempDir
                delDir = compilefn
                compilefn = globals.curhw.fname(compilefn, "_12b")
                vpwidget.globals.extd.dbg("make img" + compilefn)
                vpwidget.globals.d.vars = mhw.vars


            Else     'propeller mode
                compilefn = vpwidget.globals.extd.makeUTempDir
                delDir = compilefn
                compilefn = globals.curhw.fname(compilefn, "")
                vpwidget.globals.extd.dbg("make img" + compilefn)
                vpwidget.globals.d.vars = mhw.vars
            End If
            ' The search list must be built before saving, since inline objects are looked up in
            ' it.
            doexport(compilefn)
            ' Saves with IDs, inline blocks, clearing, live edit and exceptions all on, plus the
            ' device's stop flag.
            save12b(True, True, compilefn, vpwidget.globals.d.dostop, True, True, True)
            vpwidget.globals.extd.dbg("about to compile" + compilefn)
        Else
            'propeller mode
            compilefn = globals.gfn + ".binary"
            ' Outside idem mode, the target is the program name plus ".binary" and the device is
            ' switched back.
            vpwidget.globals.extd.switchdevice("Propeller", "Default")
        End If
        vpwidget.globals.d.dontShowCompileError = True
        vpwidget.globals.d.fn = compilefn
        vpwidget.globals.d.rslt = out
        Return True
    End Function


    ''' <summary>
    ''' Recompiles the top blocks with every option off, so no imported blocks, no live-edit values
    ''' and no must/cog exceptions.
    ''' </summary>
    Public Sub quickMakeCG()
        If Not vpwidget.globals.extd.idem Then Return
        mblks.Clear()
        mblks.AddRange(globals.gettop())
        createCG(False, False, False, False, False)
    End Sub

    ''' <summary>
    ''' Order matters: compileBlocks fills cgd and globalObj, getvarlist sets pinc, fvar and lvar
    ''' and adds cfgstr lines that getVPCfg turns into cfg calls, and getVPCfg may add "_vp" that
    ''' getObjList must then resolve.
    ''' </summary>
    Public Sub createCG(ByVal _inlineblx As Boolean, ByVal _stopfile As Boolean, ByVal throwex As Boolean, ByVal _livedit As Boolean, ByVal _modfunc As Boolean)
        Try
            'called by save12b, upload, load, makeimg and evalAll
            stopfile = _stopfile
            modfunc = _modfunc

            liveedit = If(_livedit, 0, -1)


            inlineblx = _inlineblx
            'compile the code
            compileBlocks(True, Me)
            ' A port with isxbee set always needs "_txc", so the template define below reads
            ' "true".
            If vpwidget.globals.d.portd.isxbee AndAlso Not globalObj.Contains("_txc") Then
                globalObj.Add("_txc")
            End If

            tdef("txconduit") = If(globalObj.Contains("_txc"), "true", "false")

            tdef("device") = globals.curhw.name

            'compile var list
            getvarlist()
            'add on start-up code
            getVPCfg()
            getObjList(throwex)
            'add the datfiles
            tstr = ""
            ' Each data file becomes its objfy name, a newline and File "name"; the whole text
            ' then replaces the list as a single entry.
            For Each tmp In cgd("dat")
                tstr &= String.Format("{0} {1}File ""{2}""{1}", globals.objfy(tmp), vpwidget.globals.vbCrLF, tmp)
            Next
            cgd("dat").Clear()
            cgd("dat").Add(tstr)
            Dim vars As New List(Of String)
            ' Each hardware constant becomes an initvar line, e.g. x with value 5 gives "x:=5",
            ' and all of them share one "long x,..." declaration.
            If mhw.cons.Count > 0 Then
                For Each tmp In mhw.cons.Keys
                    cgd("initvar").Add(tmp + ":=" + mhw.cons(tmp))
                    vars.Add(tmp)
                Next
                cgd("var").Add("long " + vpwidget.globals.joinc(vars, ","))
            End If

            Dim hasinfo As Boolean
            ' Leading blank lines are dropped; after the first non-blank line, blank lines are
            ' kept.
            For Each ss As String In vpwidget.globals.split(globals.pifo.write(), vpwidget.globals.vbCrLF)
                If (Not hasinfo) And ss.Trim = "" Then Continue For
                hasinfo = True
                cgd("info").Add(ss)
            Next

            ' Lists every imported file not marked bot as "{import:a,b}"; vars is reused after
            ' clearing.
            If globals.importL.fileL.Count > 0 Then
                vars.Clear()
                For Each fi As importedFileC In globals.importL.fileL
                    If fi.bot Then Continue For
                    vars.Add(fi(dir))
                Next
                cgd("info").Add("{import:" + vpwidget.globals.joinc(vars, ",") + "}")

            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Names local to the current function, already tracked, or declared as arrays are not added.
    ''' </summary>
    Public Sub trackvar(ByVal v As String)
        'check current block temp
        If globals.currentLocals.contains(v) Then
            Return
        End If
        If varsTemp.Contains(v) Then Return
        If globals.definedArrays.ContainsKey(v) Then Return
        varsTemp.Add(v)

    End Sub


    ''' <summary>
    ''' ii tracks conditionals: 0 outside, 1 inside a true "#if name=value", 2 inside a false one.
    ''' "#if" and "#end if" lines are never emitted, and a second "#if" before "#end if" replaces
    ''' the first's state.
    ''' </summary>
    Function fillTemplate() As String
        Dim compiledTemplateSB As New Text.StringBuilder("")

        cgd("custom").Clear() 'reset custom
        cgd("custom").AddRange(globals.curhw.custom.templ)

        Dim ii As Integer

        ' e.g. "#if txconduit=true" keeps the following lines only while tdef("txconduit") is
        ' "true".
        For Each tmp In mhw.templateL
            Try
                Dim m As Match = Regex.Match(tmp, "#if (\w+)=(.+)")
                'need to process the following stuff correctly
                If m.Success Then
                    Dim s1 As String = m.Groups(1).Value
                    Dim s2 As String = m.Groups(2).Value
                    ii = If(tdef.ContainsKey(s1) AndAlso tdef(s1) = s2, 1, 2)
                    Continue For
                End If

                If (ii > 0) Then
                    'need to process the following stuff correctly
                    m = Regex.Match(tmp, "#end if")
                    If m.Success Then
                        ii = 0
                    End If
                    If ii = 0 Or ii = 2 Then
                        Continue For
                    End If

                End If
                ' Lines that don't start with optional spaces and $word are copied through
                ' unchanged.
                m = Regex.Match(tmp, "^(\s*)\$(\w+)")
                If Not m.Success Then
                    compiledTemplateSB.Append(tmp & vpwidget.globals.vbCrLF)
                    Continue For
                End If
                indstr = m.Groups(1).Value
                Dim ds As String = m.Groups(2).Value
                'make a list 
                m = Regex.Match(tmp, "^(\s*)\$(\w+)=(\w+)\((.+)\)")
                If m.Success Then
                    'copy, add or add on uniquesly
                    Dim ls As New List(Of String)
                    Dim comm As String = m.Groups(3).Value
                    Dim cn As String = m.Groups(4).Value
                    Dim t1 As String = ""
                    Dim t2 As String = ""
                    Dim t3 As String = ""

                    ' In fmt, {0} is a newline and {1} the item; t1 drops the leading "$". If this
                    ' pattern fails, t1 stays "" and the lookups below throw, which the catch
                    ' reports inline.
                    Dim cas As Match = Regex.Match(cn, "^(.+),'(.*)','(.*)'$")
                    If cas.Success Then
                        t1 = cas.Groups(1).Value.Substring(1)  'the list varaible
                        t2 = cas.Groups(2).Value 'the replace
                        t3 = cas.Groups(3).Value 'the prepend
                    End If

                    Select Case comm

                        ' Replaces ds with each item of t1 formatted by t2.
                        Case "foreach"
                            For Each tt As String In cgd(t1)
                                ls.Add(String.Format(t2, vpwidget.globals.vbCrLF, tt))
                            Next
                            cgd(ds) = ls
                        Case "add"
                            cgd(ds).AddRange(cgd(t1))
                        ' Here the whole argument minus "$" names the source, and duplicates are
                        ' dropped while order is kept.
                        Case "unique"
                            For Each tt As String In cgd(cn.Substring(1))
                                If Not ls.Contains(tt) Then
                                    ls.Add(tt)
                                End If
                            Next
                            cgd(ds) = ls
                        ' Like foreach, then entry 0 becomes all formatted items joined by t3,
                        ' e.g. items a,b with fmt "{1}" and ","  give ["a,b","b"].
                        Case "map"
                            Dim cm As String = ""
                            For Each tt As String In cgd(t1)
                                ls.Add(String.Format(t2, vpwidget.globals.vbCrLF, tt))
                            Next
                            If ls.Count > 0 Then
                                ls(0) = vpwidget.globals.joinc(ls, t3)
                            End If
                            cgd(ds) = ls
                        ' Only the first item of t1 is used; an empty t1 gives t3 formatted with
                        ' just the newline.
                        Case "prefix"
                            'becomes static mapping
                            If cgd(t1).Count > 0 Then
                                ls.Add(String.Format(t2, vpwidget.globals.vbCrLF, cgd(t1)(0)))
                            Else
                                ls.Add(String.Format(t3, vpwidget.globals.vbCrLF))
                            End If

                            cgd(ds) = ls
                        ' An empty t1 gives t3 alone; otherwise t2 is a header followed by t1's
                        ' items. Literal "\n" becomes a newline in both.
                        Case "prepend"
                            If cgd(t1).Count = 0 Then
                                ls.Add(t3.Replace("\n", vpwidget.globals.vbCrLF))
                            Else
                                ls.Add(t2.Replace("\n", vpwidget.globals.vbCrLF))
                                ls.AddRange(cgd(t1))
                            End If
                            cgd(ds) = ls

                    End Select


                ElseIf Not cgd.ContainsKey(ds) Then
                        If Not mhw.vars.ContainsKey("$" + ds) Then
                            Continue For
                        End If
                        compiledTemplateSB.Append(mhw.expand(tmp) + vpwidget.globals.vbCrLF)
                    Else
                        ' Entries are emitted at the directive's indent; an entry "$other" naming
                        ' a list is replaced by that list's items with both indents, one level
                        ' deep only.
                        For Each ttmp In cgd(ds)
                            Dim ppv As String = ttmp.Trim
                            If ppv.StartsWith("$") AndAlso cgd.ContainsKey(ppv.Substring(1)) Then
                                'recursive list construction 
                                m = Regex.Match(ttmp, "^(\s*)\$")
                                Dim indstr2 As String = m.Groups(1).Value
                                'print out the list
                                For Each ss As String In cgd(ppv.Substring(1))
                                    compiledTemplateSB.Append(indstr + indstr2 + ss + vpwidget.globals.vbCrLF)
                                Next

                            Else
                                compiledTemplateSB.Append(indstr + ttmp + vpwidget.globals.vbCrLF)
                            End If
                        Next
                    End If
            Catch ex As Exception
                ' A failing line writes a message into the output instead of stopping the fill.
                compiledTemplateSB.Append("Problem filling template at:" + tmp + ".Ex:" + ex.Message)
            End Try
        Next
        Return compiledTemplateSB.ToString
    End Function

    ''' <summary>
    ''' Returns hardware vars whose key starts with s, keyed by the rest after s and one more
    ''' character, e.g. "pin.led" with s "pin" becomes "led"; values are expanded.
    ''' </summary>
    Private ReadOnly Property hwvarsd(ByVal s As String) As Dictionary(Of String, String)
        Get
            Dim p As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim n As Integer = s.Length + 1
            For Each ts As String In mhw.vars.Keys

                If ts.StartsWith(s) Then
                    p(ts.Substring(n)) = mhw.expand(mhw.vars(ts))
                End If
            Next
            Return p
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the search list in order: output file's directory, each import directory once, the
    ''' hardware include directories under the app's "hardware" folder, the media directory and the
    ''' parallax directory. doinline takes the first match, so this order decides which file wins.
    ''' </summary>
    Private Sub doexport(ByVal f As String)
        Try
            Dim s As String
            With vpwidget.globals.extd.ldir
                .Clear()
                .Add(IO.Path.GetDirectoryName(f) + IO.Path.DirectorySeparatorChar)
                For Each imff As importedFileC In globals.importL.fileL
                    s = imff.getdir + IO.Path.DirectorySeparatorChar
                    If Not .Contains(s) Then .Add(s)

                Next
                'add in them hardware dirs
                For Each s In mhw.includeDirL
                    .Add(globals.pcmb(New String() {vpwidget.globals.extd.appdir, "hardware", s}) + IO.Path.DirectorySeparatorChar)
                Next
                .Add(globals.mediadir + IO.Path.DirectorySeparatorChar)
                .Add(vpwidget.globals.extd.parallaxDir)
            End With
            vpwidget.globals.extd.dbg("ldir=" + vpwidget.globals.joinc(vpwidget.globals.extd.ldir, ","))
        Catch ex As Exception
            ' Any failure is replaced by a fixed message, dropping the original one.
            Throw New Exception("Problem with export")
        End Try
    End Sub

    ''' <summary>
    ''' varsTemp is filled before auto-defined entries are removed below, so it still holds their
    ''' names.
    ''' </summary>
    Private Sub initcompile()
        Try
            'setup the local variables and clear out the output variables

            'create a list of all variables
            If Not stopfile Then
                varsTemp.Clear()
                For Each tmp In globals.definedVars.Keys
                    varsTemp.Add(tmp)
                Next
            End If
            globalObj.Clear()

            forcedvp = False

            controlVars.Clear()

            indstr = " "

            ncogs = 0

            ' Names are collected first and removed afterwards so the collection is not changed
            ' while being enumerated; array names are still in rlist during the variable pass.
            Dim rlist As New List(Of String)

            'remove autodefs from arrays
            For Each ad As arrayC In globals.definedArrays.Values
                If ad.manual Then Continue For
                rlist.Add(ad.name)
            Next
            For Each ss In rlist
                globals.definedArrays.Remove(ss)
            Next
            'remove autodefs from variables
            For Each av As varc In globals.definedVars.Values
                If av.manual Then Continue For
                rlist.Add(av.name)
            Next
            For Each ss In rlist
                globals.definedVars.Remove(ss)
            Next

            ' Lists are emptied rather than removed, so every section key stays available.
            tdef.Clear()
            For Each tmp In cgd.Keys
                cgd(tmp).Clear()
            Next

        Catch ex As Exception
            Throw
        End Try
    End Sub

    'setup callbacks, and compile the linked blocks
    Private Sub compileBlocks(ByVal addbn As Boolean, ByVal cg As codeGenC)
        initcompile()
        varoff = 0
        varmap = "vars="
        If Not stopfile Then
            For Each b As blockC In mblks
                'start a new subprogram at the head of every block list
                If b.prevB Is Nothing Then
                    'local variable to accumulate code in a subprogram
                    startCompile(b, cg)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Commented heads produce nothing. A "background" head is not compiled itself, but each
    ''' non-empty child from 1 to nkids is compiled as its own head.
    ''' </summary>
    Private Sub startCompile(ByVal bb As blockC, ByVal cg As codeGenC)
        'loop through the block tree
        Dim b As blockC = bb
        Dim reqname As String
        If b.commented Then Return
        If b.nameArg = "background" Then
            'skip the background block-don't put in a background objects
            For n As Integer = 1 To b.nkids
                'go into all the child blocks
                If b.nB(n) Is Nothing Then Continue For
                startCompile(b.nB(n), cg)

            Next
            Return

        End If

        ' startT sets the locals trackvar checks: a function keeps its funInfo, or an empty one
        ' when missing; an interrupt also adds a "setint a,b" line from its two parameters; ""
        ' compiles nothing.
        Select Case b.l.startT
            Case "function"
                globals.currentLocals = b.funInfo
                If globals.currentLocals Is Nothing Then
                    globals.currentLocals = New blockC.funInfoC
                End If

            Case "interrupt"
                cgd("interrupt").Add(String.Format("setint {0},{1}", b.bParam(0).value, b.bParam(1).value))
                globals.currentLocals = New blockC.funInfoC
            Case ""
                Return
            Case Else
                globals.currentLocals = New blockC.funInfoC

        End Select

        reql.Clear()
        Dim cpl As New List(Of String)

        'interate thru the code to generate template code for the block
        b.updateAllCG(cg)

        'fill in the object requirement

        For Each reqname In reql
            If globals.mlib.objL.ContainsKey(reqname) Then
                Dim o As objC = globals.mlib.objL(reqname)
                If o.pubinit > "" Then
                    cgd("pub").Add(o.pubinit)
                End If
                If Not globalObj.Contains(reqname) Then
                    globalObj.Add(reqname)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' The first search directory holding the inline file wins; if none has it, inlinetxt is left
    ''' unchanged.
    ''' </summary>
    Private Sub doinline(ByVal obj As objC)
        For Each s As String In vpwidget.globals.extd.ldir
            Dim inl As String = globals.pcmb(New String() {s, obj.inline})
            If IO.File.Exists(inl) Then
                obj.inlinetxt = IO.File.ReadAllLines(inl)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' The three hardware vars set first can be referenced by object files and req strings resolved
    ''' below.
    ''' </summary>
    Private Sub getObjList(ByVal throwex As Boolean)
        Dim td As String
        Dim ll As New List(Of String)
        'check for inline includes
        Dim stereo As Boolean = vplib.Globals.getflag("tv")
        mhw.vars("$vgatvgfx") = If(stereo, "tvgfx.spin", "vgagfx.spin")
        mhw.vars("$vgatvtext") = If(stereo, "tvtext.spin", "vgatext.spin")
        mhw.vars("$conduit") = If(cgd("extra").Contains("terminal"), "Terminal.spin", "Conduit.spin")
        ' First pass: inline objects whose first line is "'include a,b" and objects with a req
        ' pull in more names. These are held in ll and appended after the loop, and are not
        ' themselves scanned for further needs.
        For Each reqname In globalObj
            Dim o As objC = globals.mlib.objL(reqname)

            If o.inline > "" And inlineblx Then
                'if an object can be either used inline
                doinline(o)
                If o.inlinetxt IsNot Nothing AndAlso o.inlinetxt.Length > 0 Then
                    Dim m As Match = Regex.Match(o.inlinetxt(0), "'include (.+)")
                    If m.Success Then
                        Dim s As String = m.Groups(1).Value
                        For Each itd As String In s.Split(","c)
                            If globalObj.Contains(itd) Then Continue For
                            ll.Add(itd)
                        Next
                    End If
                End If
            End If

            If o.req > "" Then
                td = mhw.expand(o.req)
                If Not globalObj.Contains(td) Then
                    ll.Add(td)
                End If
            End If

        Next
        'i actually have to process a "REQ" command now
        globalObj.AddRange(ll)
        Dim n As Integer
        ' Second pass follows library key order and checks membership, so names listed twice in
        ' globalObj are still handled once.
        For Each reqname In globals.mlib.objL.Keys
            If Not globalObj.Contains(reqname) Then
                Continue For
            End If
            Dim o As objC = globals.mlib.objL(reqname)

            ' An object with must text that is not in "must" throws only when throwex is set.
            If o.must > "" AndAlso Not cgd("must").Contains(o.name) Then
                If throwex Then
                    Throw New compileex(o.must)
                End If
            End If
            ncogs += o.cogs
            n += o.stack
            If o.main > "" Then
                cgd("initobj").Add(o.main)
            End If
            ' Non-inline objects with a file are listed as name:"file"; a file starting with "$"
            ' comes from the hardware, e.g. x with y.spin gives x:"y.spin".
            If Not (o.inline > "" And inlineblx) Then
                If o.file = "" Then
                    Continue For
                End If
                tfile = If(o.file.StartsWith("$"), mhw(o.file), o.file)

                If tfile > "" Then
                    cgd("obj").Add(String.Format("{0}:{1}{2}{1}", o.name, ControlChars.Quote, tfile))
                End If

            ElseIf o.inlinetxt IsNot Nothing Then
                cgd("inline").AddRange(o.inlinetxt)
            End If

        Next
        ' Stack sizes are summed into one "_stack=" line, omitted when the sum is 0.
        If n > 0 Then
            cgd("stacksize").Add("_stack=" + n.ToString)
        End If
        If ncogs > 7 And throwex Then
            Throw New compileex("Your program uses too many cogs- try reducing the number of <start> blocks")
        End If

        For Each reqname In extraobjd.Keys
            cgd("obj").Add(String.Format("{0}:{1}{2}{1}", reqname, ControlChars.Quote, extraobjd(reqname)))
        Next

    End Sub

    Private Sub getvarlist()
        Dim i As Integer, n As Integer
        'add in the local variables
        Dim vl As New List(Of String)
        tstr = ""
        'fvar is the first variable
        fvar = "@_nada"
        lvar = "@_nada"
        n = 0
        varsAll.Clear()
        ' The sorted list also becomes the tab's variable list and varsAll.
        varsTemp.Sort()
        varsAll.AddRange(varsTemp)
        'record the global variables in the tab
        globals.curTab.vars = varsTemp.ToArray()

        If vpwidget.globals.d.portd.isxbee Then
            cgd("cfgstr").Add(String.Format("var:{0}", vpwidget.globals.joinc(cgd("xvar"), ",")))

        Else
            'not xbee
            pinc = "30tx,31rx"
            ' Pin p adds ",pPp", e.g. 5 gives ",5p5", after the fixed "30tx,31rx".
            For Each tmp In cgd("pin")
                pinc += String.Format(",{0}p{0}", tmp)
            Next
            Dim taa As String = ""
            If Not vplib.Globals.getflag("noconduit") Then
                ' The "qs" mode sends the io entry and variables as config, declares a 400-long
                ' frame buffer and registers sampling into it.
                If cgd("extra").Contains("qs") Then
                    'reimplementing a sort of back buffer
                    vl.Add(String.Format("io(bits=[{0}])", pinc))
                    If varsTemp.Count > 0 Then
                        fvar = "@" + varsTemp(0)
                    End If

                    If cgd("extra").Contains("terminal") Then
                        cgd("cfgstr").Add("terminal:1")
                    End If

                    vl.AddRange(varsTemp)
                    'add in variable name config
                    cgd("cfgstr").Add(String.Format("var:{0}", vpwidget.globals.joinc(vl, ",")))

                    cgd("cfg").Add(String.Format("_vp.register(_qs.sampleINA(@_frame,1))"))

                    vl.Clear()
                    vl.Add("_frame[400]")


                Else
                    fvar = "@_io"

                    ' Each defined array adds a "_vp.array(@a,max,5)" call and "a," is placed
                    ' before the list, e.g. "var:buf,io(bits=[30tx,31rx]),x".
                    If cgd("array").Count > 0 Then


                        For Each a As String In cgd("array")
                            If globals.definedArrays.ContainsKey(a) Then
                                taa += a + ","
                                cgd("cfg").Add("_vp.array(@" + a + "," & globals.definedArrays(a).max & ",5)")
                            End If
                        Next
                    End If

                    If cgd("extra").Contains("terminal") Then
                        cgd("cfgstr").Add("terminal:1")
                    End If

                    vl.Add(String.Format("io(bits=[{0}])", pinc))
                    vl.AddRange(varsTemp)

                    'add in variable name config
                    cgd("cfgstr").Add(String.Format("var:{0}" & "{1}", taa, vpwidget.globals.joinc(vl, ",")))


                    ' Only _io is declared here since the variables get their own declarations
                    ' below.
                    vl.Clear()
                    vl.Add(("_io"))
                    cgd("cfg").Add(String.Format("_vp.monitorINA(@_io)"))

                    lvar = "@_io"
                End If
                If cgd("extra").Contains("video") Then
                    cgd("cfg").Add("_vp.register(_vid.start(_vid#RGB6bit))")

                End If

            End If
            ' Nothing is declared here when the noconduit flag leaves vl empty.
            If vl.Count > 0 Then
                cgd("var").Add("long " + vpwidget.globals.joinc(vl, ","))
            End If

        End If


        'add in all the var's to cg.cgd["var"];
        Dim talt As String = ""
        ' With txconduit, xvar names go into varmap but are not declared here; other names use
        ' their defined text when one exists.
        If tdef.ContainsKey("txconduit") Then
            'individually define variables
            For Each tv As String In cgd("xvar")
                varmap &= "," & tv
            Next
            For Each tv As String In varsTemp
                If cgd("xvar").Contains(tv) Then Continue For
                cgd("var").Add(String.Format("long {0}", If(globals.definedVars.ContainsKey(tv), globals.definedVars(tv).text, tv)))
            Next
        Else
            For Each tv As String In varsTemp
                cgd("var").Add(String.Format("long {0}", If(globals.definedVars.ContainsKey(tv), globals.definedVars(tv).text, tv)))
                varmap &= "," & tv
            Next
        End If
        vpwidget.globals.d.dat.tmpV = New String() {}
        ' Each control gets a "_c" variable initialized through the device's initvar format, all
        ' declared on one line, followed by the "ctrl" lines.
        If liveedit > 0 Then
            Dim newvars As New List(Of String)
            Dim vname As String
            For Each v As param In controlVars
                vname = "_c" + v.controln.ToString
                cgd("initvar").Add(String.Format(vpwidget.globals.d.initvar, vname, v.getCurrentLiveValue))
                varmap &= "," & vname
                newvars.Add(vname)
            Next
            'then convert them to text
            cgd("var").Add(String.Format("long {0}", vpwidget.globals.joinc(newvars, ",")))

            For Each tmp In cgd("ctrl")
                cgd("initvar").Add(tmp)
            Next
        End If
        'save all var's to VARS but limit the size of the array
        vpwidget.globals.d.dat.tmpV = varsAll.ToArray
        ' Every defined array is declared with its own text.
        For Each av As KeyValuePair(Of String, arrayC) In globals.definedArrays
            Dim tv As String = String.Format("long {0}", av.Value.text)
            cgd("var").Add(tv)
            varoff += n
        Next

    End Sub

    Private Sub getVPCfg()
        ' e.g. messages go,stop give "#0,go,stop"; an empty list gives "".
        cgd("msgcon").Add(If(cgd("msg").Count = 0, "", "#0," + vpwidget.globals.joinc(cgd("msg"), ",")))
        cgd("statescon").Add(If(states.Count = 0, "", "#0," + vpwidget.globals.joinc(states, ",")))

        msgctr = 0

        If vpwidget.globals.d.connected Then
            Try
                ' Copies the pin string built by getvarlist to the first channel; any failure is
                ' ignored.
                If vpwidget.globals.d.dat.ch.Count > 0 Then
                    vpwidget.globals.d.dat.ch(0).bits.bitStr = pinc

                End If
            Catch
            End Try
        End If

        If vpwidget.globals.d.portd.isxbee Then
            'configuration strings
            If cgd("xvar").Count > 0 Then
                cgd("cfgstr").Add(String.Format("lsa:view={0},timescale=1ms", cgd("xvar")(0)))

                cgd("cfgstr").Add(String.Format("overview:view=[{0}]", vpwidget.globals.joinc(cgd("xvar"), ",")))

                cgd("cfgstr").Add(String.Format("dso:view={0}", cgd("xvar")(0)))

            End If
        Else
            ' With the noconduit flag no config calls are added.
            If vplib.Globals.getflag("noconduit") Then
                'no conduit-so skip and return

            Else
                'configuration strings
                cgd("cfgstr").Add(String.Format("lsa:view=io,timescale=1ms"))

                ' lvar becomes the last variable; it stays "@_nada" only when there are no
                ' variables and getvarlist did not set "@_io".
                cgd("cfgstr").Add(String.Format("overview:view=[{0}]", vpwidget.globals.joinc(varsTemp, ",")))
                If varsTemp.Count > 0 Then
                    cgd("cfgstr").Add(String.Format("dso:view={0}", varsTemp(0)))
                    lvar = "@" + varsTemp(varsTemp.Count - 1)
                End If
                'make sure there are SOME variables- even if it is a nada var'
                If lvar = "@_nada" Then
                    cgd("var").Add(String.Format("long {0}", "_nada"))
                End If
                ' "_vp" is added here so getObjList, which runs next, lists its object.
                If Not globalObj.Contains("_vp") Then

                    globalObj.Add("_vp")
                    forcedvp = True
                End If

                'config string

                For Each cs As String In cgd("cfgstr")
                    cgd("cfg").Add(String.Format("_vp.config(string(""{0}""))", cs))
                Next
                If vpwidget.globals.d.portd.bluetooth > "" Then
                    cgd("cfg").Add("_vp.rxtx(" + vpwidget.globals.d.portd.bluetooth + ")")
                End If

                ' e.g. "_vp.share(@_io,@z)" with z the last variable.
                cgd("cfg").Add(String.Format("_vp.share({0},{1})", fvar, lvar))

            End If

        End If

    End Sub

#End Region

End Class
