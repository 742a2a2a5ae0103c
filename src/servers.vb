' Drives one start, stop or compile request for the program currently on the sheet, and answers a
' small text protocol for polling and control. dostop and the two-argument dorun record the
' request in shared state on d and hand the parameterless dorun to ProgressD, with finishrun as
' the completion callback. A nonzero run type goes through dostartsimulate, which builds the image
' and starts the emulator. A zero run type goes through compileLoad, which compiles and links.
' poke and request read and change the same shared state2, changed and d values that the run path
' sets up.
Imports System.Text.RegularExpressions
Imports GUIBase
Imports vplib
Imports vpwidget
Imports vpwidget.compilerC
Imports emulatorglob

Public Class servers
    Dim httpthread As System.Threading.Thread
    Public status As String
    Public testing As Integer
    ''' <summary>
    ''' The run type saved by the two-argument dorun and read later by the parameterless dorun,
    ''' which ProgressD calls without arguments.
    ''' </summary>
    Dim rt As vpwidget.runE
    ''' <summary>
    ''' Sets the stop flags before calling dorun, so the queued action takes its stop branch and
    ''' finishrun reports "Stopped".
    ''' </summary>
    Public Sub dostop()         'user input
        d.livevalues = False
        d.dostop = True
        emu.stopc(True)
        dorun("Stop", curhw.runtype)         'this will terminate the running program
    End Sub

    ''' <summary>
    ''' Only queues the work and returns True at once; the outcome arrives later through finishrun.
    ''' </summary>
    Public Function dorun(ByVal m As String, ByVal i As runE) As Boolean
        If Not d.dostop Then
            For Each g As gui In New blksgui
                g.clear()   'clear in case started from errs panel
            Next
        End If
        rt = i
        ' The label m selects the mode, so "Burn to EEPROM" and "Compile" must match the caller's
        ' strings exactly.
        d.toEEPROM = m = "Burn to EEPROM"
        d.compileO = m = "Compile"
        ' No time limit: a slow compile still ends with its result (an error on its block).
        ProgressD.run(md, m, 0, New ProgressD.actionD(AddressOf dorun), mm.geth(), New ProgressD.finishD(AddressOf finishrun))
        Return True
    End Function

    Public Sub finishrun(ByRef i As Integer)
        ' d.dostop is read before it is cleared on the next line, so the status branch below still
        ' knows this was a stop.
        Dim wasstop As Boolean = d.dostop
        Dim res1 = d.lresult
        If d.dostop Then d.dostop = False : extd.disconnectProp()

        If res1.Compile.Error > "" Then
            Dim where As String
            ' An error in the main file or with no filename is shown as "line N"; any other file
            ' is shown as "included file:name line N".
            If res1.Compile.Filename = d.fn Or res1.Compile.Filename = "" Then
                where = "line " & res1.Compile.line
            Else
                where = String.Format("included file:{0} line {1}", System.IO.Path.GetFileName(res1.Compile.Filename), res1.Compile.line)
            End If
            showError(where)
            i = 1
            Exit Sub 'something went wrong
        End If
        ' now check if it is the buggy compiler.
        'cant do this in extd.process because on failure the compiler may have been fixed- the logging may have too. So just do it here
        doAddID = False 'since the block has already been tested
        ' A stresult of 2 counts a buggy-compiler run; only a stresult of 1 goes on to reconfigure
        ' the blocks and set the status.
        If extd.stresult = 2 And Not curTab.web Is Nothing Then
            With curTab.web
                .bugload += 1
            End With
        End If

        If extd.stresult <> 1 Then Exit Sub
        For Each g As gui In New blksgui
            g.cfg()
        Next
        If wasstop Then
            mm.updstat("Stopped") : d.dat.clear()
        Else
            Select Case curhw.runtype
                Case runE.emulate : mm.updstat("Emulating")
                Case runE.simulate : mm.updstat("Simulating")
                Case runE.cntlboard : mm.updstat("Controlling")
                Case Else : mm.updstat(If(d.debugg, "Debugging", "Running"))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' In text mode the whole error goes to a message box. Otherwise it is attached to a block
    ''' whose name is taken from l2.
    ''' </summary>
    Private Shared Sub showError(ByVal where As String)
        Dim s2 As String = ""
        Dim g As Match
        Dim result = d.lresult
        If Not curTab.web Is Nothing Then
            With curTab.web
                .bugcomp += 1
            End With
        End If
        If mm.intxt Then
            extd.msg(d.lresult.Compile.Error & vbCrLf & d.lresult.Compile.msg & d.lresult.Compile.Detail & "Line: " & d.lresult.Compile.line, "Error")
        Else
            If result.Compile.l2 > "" Then
                ' (.+) is greedy, so group 3 holds the text after the last '#'. For example, "
                ' a#b#blk1" gives "blk1".
                g = Regex.Match(result.Compile.l2, "(\s*)(.+)#(.+)")
                If g.Success Then s2 = g.Groups(3).Value
                ' With a known line number, the full compile record and its location are shown;
                ' otherwise the plain error and detail are shown below.
                If result.Compile.line > 0 Then sheet.showblockmsg(s2, New bugm("Compile problem", d.lresult.Compile, where, d.lresult.logstr)) : Exit Sub
            End If
            sheet.showblockmsg(s2, New bugm("Compile problem", String.Format("{0}{1}{2}", result.Compile.Error, vbCrLf, result.Compile.Detail), d.lresult.logstr))
        End If
    End Sub

    Public Function dorun() As Boolean
        Dim lim As String
        Dim newload As Boolean = False
        ' newload is always False here, so the connection is always marked down and any open bot
        ' is closed.
        If Not newload Then
            d.connected = False
            If Not emu.bot Is Nothing Then emu.bot.close()
        End If
        ' A nonzero run type starts emulation or simulation; zero falls through to compile and
        ' load.
        If rt Then
            d.lresult.init()
            Dim paused As Boolean
            If emu.sstep And extd.paused > 0 Then paused = True
            If paused Then extd.paused = 1
            If d.dostop Then
                state2 = "stopped" : d.connected = False : drw.drawPausedParams.Clear() : Return True
            Else
                Return dostartsimulate(rt, newload)
            End If
        End If
        ' The tab name becomes the title, cut to its first 8 characters, or "n" when it is empty.
        ' For example, "motortest1" becomes "motortes".
        lim = curTab.name
        If lim.Length < 1 Then lim = "n"
        If lim.Length > 8 Then lim = lim.Substring(0, 8)
        d.ftitle = lim
        If TypeOf d.com Is simulateC Then
            emu.reset()
            d.com.Close()
            d.com = extd.getcom(d)
        End If
        ' Stopping or the "noconduit" flag selects doS.c instead of sendl; compile-only then
        ' overrides both with vasmonly.
        d.how = If(d.dostop Or vplib.Globals.getflag("noconduit"), doS.c, doS.sendl)
        If d.compileO Then d.how = doS.vasmonly
        Return compileLoad()
    End Function

    Public Function compileLoad() As Boolean
        doAddID = True
        pifo.nb = 0  'take all blocks
        d.custom = curhw.custom
        Dim pp As String = d.portd.port
        With UIcodeGen
            ' delDir is cleared first, so a path left from an earlier run is not deleted if
            ' makeimg does not set one.
            .delDir = ""
            .initui()
            ' If makeimg fails, the link step is skipped and the function keeps its default of
            ' False.
            If .makeimg(pp) Then
                compileLoad = linkg.link()
            End If
            ' Removes the temporary directory; any delete failure is ignored.
            If IO.Directory.Exists(.delDir) Then
                Try
                    IO.Directory.Delete(.delDir, True)
                Catch ex As Exception
                End Try
            End If
        End With
    End Function

    Public Function dostartsimulate(ByVal rt As runE, ByVal kc As Boolean) As Boolean
        Dim cgen = globals.UIcodeGen
        cgen.initui()
        cgen.makeimg("")
        ' Each doer is called in phases 1, 2 and 3 around the rebuild of the connection and
        ' configuration, so this order has to be kept.
        For Each f1 As ExtData.doer In extd.obj.Values
            f1.dothis(1, Nothing)
        Next
        emu.reset()
        d.com.Close()
        d.com = extd.getcom(d)

        ' Unless kc is set, the connection from getcom is replaced by a new simulateC bound to d.
        If Not kc Then d.com.Close() : d.com = New simulateC : d.com.myd = d
        extd.ts = True
        For Each f1 As ExtData.doer In extd.obj.Values
            f1.dothis(2, Nothing)
        Next
        ' varlen starts at -1 before the config string is processed; a "terminal" extra later adds
        ' 8 to it.
        d.cfg.varlen = -1
        d.cfg.process(d, cgen.cgd("cfgstr").ToArray)
        d.haslivevalues = True
        d.livevalues = True
        ' 100 samples per second gives a sample period of 0.01 seconds.
        extd.samplehz = 100
        extd.timeSample = 1.0 / extd.samplehz
        extd.finishcfg(d)
        extd.qslen = 0 : extd.tv.len = 0
        If cgen.cgd("extra").Contains("terminal") Then d.cfg.varlen += 8
        For Each f2 As ExtData.doer In extd.obj.Values
            f2.dothis(3, Nothing)
        Next
        extd.starttime = DateTime.Now
        If Not gr Is Nothing Then
            Try
                WidgetBgnd.fromcfg()
            Catch
            End Try
        End If
        For Each gf As graphV In extd.allgraphs
            gf.autoinit()
        Next
        d.com.InitStream()
        d.custom = curhw.custom
        ' Returns True whenever a bot is obtained, even if runEmu fails and the state is left
        ' unchanged.
        If emu.getBot(rt, True, kc) Then
            If emu.runEmu() Then state2 = "running"
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' valu is split on ':' for the "hilight" and "print" items; "update" reads valu whole.
    ''' </summary>
    Public Sub poke(ByVal item As String, ByVal valu As String)
        Dim val = split(valu, ":")
        Dim nam As String
        Select Case item
            ' When paused, it only reconnects and resumes; otherwise it calls dorun with run type
            ' 0, which compiles and loads.
            Case "run" : drw.drawPausedParams.Clear() : sheet.dorefresh("run", False) : If state2 = "paused" Then extd.connectProp(False) : state2 = "running" Else dorun("Run", 0)
            Case "stop" : extd.disconnectProp() : state2 = "stopped"
            Case "pause" : extd.disconnectProp() : state2 = "paused"
            Case "hilight"
                drw.drawPausedParams.Clear()
                Dim bf As param = Nothing
                ' val(0) holds block names separated by ';'. Each block found is highlighted, and
                ' the view centres on the lookup for the final name when it succeeds.
                For Each it As String In val(0).Split(";")
                    bf = sheet.findblock(it)
                    If Not bf Is Nothing Then drw.drawPausedParams.Add(bf)
                Next
                If Not bf Is Nothing Then sheet.center(bf)
                mf.Refresh()
            ' Here val(0) is the block, val(1) the message text and val(2) the title.
            Case "print" : sheet.showblockmsg(val(0), New bugm(val(2), val(1), ""))
            Case "update"
                nam = valu.Trim
                If nam > "" Then
                    ' Entries look like "a=1;b=2". Each entry sets that variable's default value
                    ' through vali.
                    For Each vl As String In nam.Split(";")
                        Dim nv As String() = split(vl, "=")
                        d.dat.lookup(nv(0), True).defaultValue = vali(nv(1))
                    Next
                End If
        End Select
    End Sub

    Public Function request(ByVal item As String) As String
        Dim result As New List(Of String)
        Select Case item
            Case "$tabs" : Return globals.getxml(True, False)
            Case "$xml", "$xml:all" : Return globals.getxml(item = "$xml:all", True)
            ' Returns pending changes as "name=value" pairs joined by ';', then clears them, so
            ' each change is reported once.
            Case "$changed"
                If changed.Keys.Count = 0 Then Return ""
                For Each n As String In changed.Keys
                    result.Add(String.Format("{0}={1}", n, changed(n)))
                Next
                changed.Clear()
                Return joinc(result, ";")
            Case "$last" : Return If(lastb Is Nothing, "-1", lastb.id.ToString)
            Case "$state" : Return state2
            Case "$constants"
                ' Pending changes are dropped, since this reply already gives every control
                ' variable as "_c<n>=value", sorted.
                changed.Clear()
                For Each pp As param In UIcodeGen.controlVars
                    result.Add(String.Format("_c{0}={1}", pp.controln, pp.getCurrentLiveValue))
                Next
                result.Sort()
                Return joinc(result, ";")
            Case Else : Return "illegal item:" & item
        End Select
    End Function


End Class
