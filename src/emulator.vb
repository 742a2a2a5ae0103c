' Interprets a visual block program, either simulated or driving a connected device, with one
' thread per start block or started task and one polling thread for event blocks. runEmu sorts the
' top-level blocks into states, start cogs, events and named tasks, sets the shared run flag and
' starts the threads; dob then walks each block, dispatches on its class, and follows the block's
' slot 0 to the next block. Blocks talk to each other through a ctxC context that carries
' variables, result, state and a stack of local frames. Clearing run, by stopc or a reported
' problem, makes every loop, wait and pause give up; stopc then aborts any cog threads still
' alive. getBot picks which runC implementation is the bot before a run, and revertbot restores
' the previous one.
Imports System.Threading
Imports PiSharp.LibGpio
Imports PiSharp.LibGpio.Entities
Imports vpwidget
Imports vplib

Public Class emulator
    ''' <summary>
    ''' Shared flag polled by every cog thread, the event thread, wait, dopause and the loop blocks;
    ''' setting it False is how a run is ended.
    ''' </summary>
    Public Shared run As Boolean
    Dim rnd As New System.Random
    ''' <summary>
    ''' sstep releases a paused block once; dostep, checked when that happens, turns on single
    ''' stepping so the next block pauses again.
    ''' </summary>
    Public sstep, dostep As Boolean
    ''' <summary>
    ''' Context shared by every start cog and every event condition and handler; runEmu replaces it
    ''' each run and stores each state name in its constants.
    ''' </summary>
    Dim globc As New ctxC
    Public mytab As tabC
    ''' <summary>
    ''' Declared WithEvents so bot_problem stays attached to the problem event of whichever runC is
    ''' assigned here, including ones swapped in by getBot and revertbot.
    ''' </summary>
    Public WithEvents bot As New runC
    ''' <summary>
    ''' Task blocks by name; a later task with the same name replaces an earlier one.
    ''' </summary>
    Dim tasks As New Dictionary(Of String, blockC)
    Dim states As New stateC
    Dim eventD As New List(Of eventC)
    Dim eventThr As Thread
    ''' <summary>
    ''' Bot that was current when getBot was last called, kept so revertbot can go back to it.
    ''' </summary>
    Dim oldbot As runC
    ''' <summary>
    ''' Stops and disconnects the current bot, replaces it with a fresh base runC and resets the
    ''' arm, scara and hex models.
    ''' </summary>
    Public Sub reset()
        stopc(True)
        bot = New runC()
        uiarmm.armmod.reset()
        scaram.scaramod.reset()
        hexm.hexmod.reset()
    End Sub
    ''' <summary>
    ''' Reports only while a run is live and extd.running is set with a nonzero extd.stresult.
    ''' Clearing run first halts all threads, so only the first problem in a run is shown and later
    ''' ones return early.
    ''' </summary>
    Private Sub bot_problem(ByVal b As Object, ByVal e As String) Handles bot.problem
        If run = False Then Exit Sub
        If extd.running = False Then Exit Sub
        If extd.stresult = 0 Then Exit Sub
        run = False
        sheet.showb(CType(b, blockC), New bugm("Problem simulating your code", e, ""))
    End Sub
    ''' <summary>
    ''' Drives a distance mm toward a heading turn in degrees. A negative distance becomes a
    ''' positive one with the heading reversed: mm = -100, turn = 0 gives mm = 100, turn = 180, and
    ''' both motors then run at minus cruise, a straight reverse.
    ''' </summary>
    Private Sub movemm(ByVal mm As Integer, ByVal turn As Integer)
        If mm < 0 Then
            turn = turn + 180
            mm = 0 - mm
        End If
        ' Adding 720 keeps Mod from giving a negative result for headings down to -720: turn = -90
        ' gives 630 Mod 360 = 270.
        turn = (turn + 720) Mod 360
        ' When the bot's moveturn returns True nothing more is done here; otherwise the move is
        ' timed with raw motor powers below.
        If bot.moveturn(mm, turn) Then
            Exit Sub
        End If
        If bot.motorcruise = 0 Then Exit Sub
        ' Run time in ms grows with distance and shrinks with cruise speed: mm = 100 at cruise 500
        ' gives 100 * 3000 \ 500 = 600 ms.
        Dim t As Integer = CInt(mm * 500 * 6) \ bot.motorcruise
        With bot
            ' The heading sets the power ratio of the two wheels, one held at cruise. Heading 0
            ' drives both at cruise, 45 stops the right wheel, 90 runs it at minus cruise, a spin;
            ' 315 stops the left wheel; 180 runs both backward.
            Select Case turn
                Case 270 To 359 : bot.setmotor(.motorcruise * (turn - 315) \ 45, .motorcruise)
                Case 180 To 269 : bot.setmotor(.motorcruise * (turn - 225) \ 45, 0 - .motorcruise)
                Case 91 To 179 : bot.setmotor(0 - .motorcruise, .motorcruise * (135 - turn) \ 45)
                Case Else : bot.setmotor(.motorcruise, .motorcruise * (45 - turn) \ 45)
            End Select
        End With
        ' Motors are stopped after the timed wait, including when wait returns early because run
        ' was cleared.
        wait(t)
        bot.setmotor(0, 0)
    End Sub
    Private Sub turn(ByVal deg As Integer, ByVal right As Integer)
        If deg = 0 Then Exit Sub
        ' A positive deg spins with the left wheel forward and the right wheel backward, a turn to
        ' the right; without the right flag the sign flips.
        If right <= 0 Then
            deg = -deg
        End If
        ' As in movemm, a True from bot.turn means it handled the turn and the timed spin is
        ' skipped.
        If bot.turn(deg) Then Exit Sub
        With bot
            If deg > 0 Then
                .setmotor(.motorcruise, -.motorcruise)
            Else
                .setmotor(-.motorcruise, .motorcruise)
            End If
            ' The spin lasts as long as bot.getmsturn reports for this angle at cruise power, then
            ' both motors stop.
            wait(bot.getmsturn(deg, .motorcruise))
            .setmotor(0, 0)
        End With
    End Sub
    ''' <summary>
    ''' Body of the event thread. Every 50 ms it evaluates one event condition in the shared context
    ''' and runs that event's block inline when it gives 1, so handlers run on this thread one at a
    ''' time and a slow handler delays the other events.
    ''' </summary>
    Private Sub runevents()
        While run
            For Each e As eventC In eventD
                Thread.Sleep(50)
                If run = False Then Exit Sub
                If eval(globc, e.cond) = 1 Then
                    dob(e.b, globc)
                End If
            Next
            ' After each pass it checks whether any cog thread is still alive. With no live cog
            ' and no event blocks the program is finished and run is cleared; with event blocks
            ' present the loop keeps polling until stopped from outside.
            If run Then
                Dim cogloop As Boolean = False
                Thread.Sleep(50)
                For Each c As cogC In cogs.ToArray
                    If Not c.t Is Nothing AndAlso c.t.IsAlive Then
                        cogloop = True
                        Exit For
                    End If
                Next
                If (Not cogloop AndAlso eventD.Count = 0) Then
                    run = False
                End If
            End If
        End While
    End Sub
    ''' <summary>
    ''' Ends a run: clears the pause count and run, stops the motors when connected, and with disc
    ''' also closes the bot. Threads are then wound down before their references are dropped.
    ''' </summary>
    Public Sub stopc(ByVal disc As Boolean)
        trace(String.Format("stopping emulator, paused={0}, run={1}, bot={2}", extd.paused, run, bot))
        extd.paused = 0
        run = False
        If Not bot Is Nothing Then
            If bot.isconnected Then
                bot.setmotor(0, 0)
            End If
            If disc Then
                bot.close()
            End If
        End If
        drw.drawPausedParams.Clear()
        sheet.dorefresh("clear paused", False)
        ' tot counts cogs that had a thread and k counts aborts; both are only written to the
        ' trace.
        Dim tot As Integer = 0
        For Each c As cogC In cogs.ToArray
            If Not c.t Is Nothing Then tot = tot + 1
        Next
        Dim k As Integer = 0
        Dim l As Integer = 0
        ' Up to 11 rounds, 100 ms apart, of aborting live cog threads. The event thread is not
        ' aborted; it is only waited for, and it leaves on its own because run is now False. The
        ' rounds end as soon as nothing is left alive.
        For i As Integer = 0 To 10
            Dim more As Boolean = False
            For Each c As cogC In cogs.ToArray
                If Not c.t Is Nothing AndAlso c.t.IsAlive Then
                    c.t.Abort()
                    k = k + 1
                    more = True
                End If
            Next
            If Not eventThr Is Nothing AndAlso eventThr.IsAlive Then
                more = True
            End If
            If Not more Then Exit For
            Thread.Sleep(100)
            l += 1
        Next
        trace("stopped emulator with " & tot & " after " & l.ToString & ", total kills=" & k.ToString)
        For Each c As cogC In cogs.ToArray
            If Not c.t Is Nothing Then
                c.t = Nothing
            End If
        Next
    End Sub
    ''' <summary>
    ''' Closes the current bot, puts back the one saved by getBot and reconnects it with an empty
    ''' device description.
    ''' </summary>
    Public Sub revertbot()
        bot.close()
        bot = oldbot
        bot.connect("", curhw.vars)
    End Sub
    ''' <summary>
    ''' Chooses the bot for a run and saves the current one in oldbot. defaultS becomes realemu only
    ''' with forceemu; otherwise it matches no case and the bot is left unchanged. The result is
    ''' True on every path.
    ''' </summary>
    Public Function getBot(ByVal rr As runE, ByVal forceemu As Boolean, ByVal kc As Boolean) As Boolean
        If rr = runE.defaultS Then
            If forceemu Then rr = runE.realemu
        End If
        oldbot = bot
        Dim cx As String = curhw.devicexml
        Select Case rr
            Case runE.bluet
                bot.close()
                bot = New cogMc
                bot.connect(cx, curhw.vars)
            Case runE.realemu
                Dim rb As runC = d.getrunner()
                ' The runner is kept when it is of the same type and already connected; with kc
                ' set the current bot is kept as well.
                If Not (bot.type = rb.type AndAlso bot.isconnected) Then
                    If Not kc Then
                        bot.close()
                        bot = rb
                        bot.connect(cx, curhw.vars)
                    End If
                End If
            Case runE.serial
                bot.close()
                bot = New simC
                bot.connect(cx, curhw.vars)
        End Select
        Return True
    End Function
    ''' <summary>
    ''' Prepares and starts a run. The order matters: all collections and the shared context are
    ''' rebuilt, the top-level blocks are sorted, state names get their constants, and only then is
    ''' run set True, since cogs and the event thread stop at once while run is False.
    ''' </summary>
    Public Function runEmu() As Boolean
        mytab = curTab
        extd.paused = 0
        extd.stepped = False
        bot.init()
        bot.motorcruise = 500
        bot.brake = True
        cogs.Clear()
        states.init()
        eventD.Clear()
        tasks.Clear()
        globc = New ctxC
        For Each bb As blockC In gettop()
            ' Each top-level block is filed by class: states are numbered in the order found,
            ' start blocks get a cog on the shared context, event blocks keep their first
            ' parameter as the condition, and tasks are stored by name for call_task and
            ' start_task.
            Select Case bb.l.clas
                Case "block.state"
                    states.assign(bb.bParam(0).value, bb)
                Case "block.start"
                    cogs.Add(New cogC(bb, globc))
                Case "block.event"
                    eventD.Add(New eventC(bb.bParam(0), bb))
                Case "block.task"
                    tasks(bb.bParam(0).value) = bb
            End Select
        Next
        Dim ii As Integer = 0
        ' Each state name becomes a constant equal to its index, so with states named A and B, A
        ' reads as "0" and B as "1", the numbers call_state and set_state use.
        For Each s As String In states.stateN
            globc.constants(s) = ii.ToString
            ii = ii + 1
        Next
        run = True
        ' Walks over cogs go over a copy: a running cog adds the cog of each task it starts.
        For Each cog As cogC In cogs.ToArray
            cog.start()
        Next
        eventThr = New Thread(AddressOf runevents)
        eventThr.Start()
        Return True
    End Function
    ''' <summary>
    ''' Runs the chain in child slot i of b and returns the context state it leaves. dob always
    ''' follows slot 0 last, so slot 0 is the next block in sequence, while loops and branches keep
    ''' their bodies in higher slots. When run is off it marks the context stopped, so callers
    ''' unwind.
    ''' </summary>
    Private Function dobl(ByVal b As blockC, ByVal i As Integer, ByRef c As ctxC) As ctxC.breakE
        If Not run Then
            c.state = ctxC.breakE.stopE
            Return c.state
        End If
        If Not b.nB(i) Is Nothing Then
            dob(b.nB(i), c)
            Return c.state
        End If
        Return ctxC.breakE.noneE
    End Function
    Public Sub drawend()
        sheet.dorefresh("a", False)
    End Sub
    ''' <summary>
    ''' Holds the calling thread at block b. The block is centred and marked, and the wait lasts
    ''' until sstep is set, extd.paused falls to 0 or run is cleared. If dostep was set when
    ''' released, stepped stays on and paused is reset, so the very next dob pauses again, one block
    ''' at a time.
    ''' </summary>
    Public Sub dopause(ByVal b As blockC)
        sheet.center(b)
        drw.drawPausedParams.Add(New param(b))
        mm.updstat("Paused")
        If extd.paused > 0 Then extd.paused += 1
        drawend()
        ' A step pause raises the count from 0 to 1 so the wait below actually holds.
        If extd.stepped Then extd.paused += 1
        While run = True And extd.paused > 0 And sstep = False
            Thread.Sleep(50)
        End While
        If dostep Then
            extd.stepped = True
            extd.paused = 0
            dostep = False
        Else
            extd.stepped = False
        End If
        sstep = False
        drw.drawPausedParams.Clear()
        sheet.dorefresh("a", False)
    End Sub
    ''' <summary>
    ''' Acts only on the device whose id is devcodes.piton. The number is used as a Broadcom pin,
    ''' set as an output and then written; any failure is reported as a problem on the block.
    ''' </summary>
    Private Sub rasppin(ByVal b As blockC, ByVal p As Integer, ByVal v As Boolean)
        If d.id <> devcodes.piton Then Exit Sub
        Try
            Dim m As BroadcomPinNumber = p
            LibGpio.Gpio.SetupChannel(m, Direction.Output)
            LibGpio.Gpio.OutputValue(m, v)
        Catch ex As Exception
            bot_problem(b, "Problem with block: couldn't set pin")
        End Try
    End Sub
    ''' <summary>
    ''' Called between loop passes so a pause or single step can stop inside a loop body that has no
    ''' other blocks.
    ''' </summary>
    Private Sub checkpause(ByVal b As blockC)
        If extd.paused > 0 Or extd.stepped Then
            dopause(b)
        End If
    End Sub
    ''' <summary>
    ''' Runs one block and then, through slot 0, the rest of its chain, so each following block is
    ''' one nested call deeper. Break, next, return and stop are passed through c.state: a block
    ''' that sets one leaves without going on to slot 0, and the loop, call or task above it decides
    ''' what to do.
    ''' </summary>
    Public Sub dob(ByVal b As blockC, ByRef c As ctxC)
        ' A breakpoint counts only when d.debugg is set; it raises the pause count so the check
        ' below stops here.
        If b.breakpoint And d.debugg Then
            extd.paused += 1
        End If
        If extd.paused > 0 Or extd.stepped Then
            dopause(b)
        End If
        Try
            ' A commented block skips its own action but still continues with the next block in
            ' slot 0.
            If (Not b.commented) Then
                Select Case b.l.clas
                    Case "pins.set_low"
                        rasppin(b, eval(c, b.bParam(0)), False)
                    Case "pins.set_high"
                        rasppin(b, eval(c, b.bParam(0)), True)
                    Case "create.color"
                        Dim cc As Color
                        uiColor.decode(cc, b.bParam(0).value)
                        bot.setcolor(CInt(cc.R), CInt(cc.G), CInt(cc.B))
                    ' Leaves without continuing to slot 0, so nothing after this block runs in its
                    ' chain.
                    Case "headless"
                        Exit Sub
                    Case "block.start"
                    Case "block.repeat" 'while (1)
                        ' Endless loop over the body in slot 1. Break leaves the loop and goes on
                        ' with the next block; next clears the state and repeats; return and stop
                        ' leave dob with the state still set. The same handling is used by the
                        ' four loops below.
                        While run
                            Select Case dobl(b, 1, c)
                                Case ctxC.breakE.breakE
                                    c.state = ctxC.breakE.noneE
                                    Exit While
                                Case ctxC.breakE.nextE : c.state = ctxC.breakE.noneE
                                Case ctxC.breakE.returnE, ctxC.breakE.stopE : Exit Sub
                            End Select
                            checkpause(b)
                        End While
                    Case "block.repeat_count" 'repeat x
                        For i As Integer = 1 To eval(c, b.bParam(0))
                            Select Case dobl(b, 1, c)
                                Case ctxC.breakE.breakE
                                    c.state = ctxC.breakE.noneE
                                    Exit For
                                Case ctxC.breakE.nextE : c.state = ctxC.breakE.noneE
                                Case ctxC.breakE.returnE, ctxC.breakE.stopE : Exit Sub
                            End Select
                            checkpause(b)
                        Next
                    Case "block.repeat_loop"
                        ' Start, end and step are read once. The loop variable, named by parameter
                        ' 0, is written before each pass and read back after it, so the body can
                        ' move the counter: start 1, step 2, and a body that sets it to 6 make the
                        ' next pass use 8.
                        Dim startx As Integer = eval(c, b.bParam(1))
                        Dim endx As Integer = eval(c, b.bParam(2))
                        Dim stepx As Integer = eval(c, b.bParam(3))
                        For i As Integer = startx To endx Step stepx
                            c(b.bParam(0).value) = i.ToString
                            Select Case dobl(b, 1, c)
                                Case ctxC.breakE.breakE
                                    c.state = ctxC.breakE.noneE
                                    Exit For
                                Case ctxC.breakE.nextE : c.state = ctxC.breakE.noneE
                                Case ctxC.breakE.returnE, ctxC.breakE.stopE : Exit Sub
                            End Select
                            checkpause(b)
                            i = vali(c(b.bParam(0).value))
                        Next
                    Case "block.repeat_while"
                        While eval(c, b.bParam(0)) = 1
                            Select Case dobl(b, 1, c)
                                Case ctxC.breakE.breakE
                                    c.state = ctxC.breakE.noneE
                                    Exit While
                                Case ctxC.breakE.nextE : c.state = ctxC.breakE.noneE
                                Case ctxC.breakE.returnE, ctxC.breakE.stopE : Exit Sub
                            End Select
                            checkpause(b)
                        End While
                    Case "block.repeat_until"
                        While eval(c, b.bParam(0)) <> 1
                            Select Case dobl(b, 1, c)
                                Case ctxC.breakE.breakE
                                    c.state = ctxC.breakE.noneE
                                    Exit While
                                Case ctxC.breakE.nextE : c.state = ctxC.breakE.noneE
                                Case ctxC.breakE.returnE, ctxC.breakE.stopE : Exit Sub
                            End Select
                            checkpause(b)
                        End While
                    Case "block.wait_time" 'wait
                        wait(eval(c, b.bParam(0)))
                    ' Compares parameter 0 with parameter 2 using the operator code in parameter
                    ' 1: 0 equal, 1 greater, 2 less, 3 not equal, 4 both nonzero, 5 either
                    ' nonzero. The result is 1 or 0; with 5, 1, 3 the result is 1. Other codes
                    ' leave c.result as it was.
                    Case "block.condition"
                        Dim val1 = eval(c, b.bParam(0))
                        Dim val2 = eval(c, b.bParam(1))
                        Dim val3 = eval(c, b.bParam(2))
                        Select Case val2
                            Case 0 : c.result = If(val1 = val3, 1, 0)
                            Case 1 : c.result = If(val1 > val3, 1, 0)
                            Case 2 : c.result = If(val1 < val3, 1, 0)
                            Case 3 : c.result = If(val1 = val3, 0, 1)
                            Case 4 : c.result = If(val1 <> 0 And val3 <> 0, 1, 0)
                            Case 5 : c.result = If(val1 <> 0 Or val3 <> 0, 1, 0)
                        End Select
                    Case "block.if"
                        ' Each parameter is a condition tried in order; the first nonzero one runs
                        ' slot i + 1. With two conditions, slots 1 and 2 hold the branches and
                        ' slot 3 the else part, run only when nothing matched and the block has
                        ' more than one child. A returned state with a nonzero value leaves dob so
                        ' it reaches the enclosing loop or call.
                        Dim done As Boolean = False
                        For i As Integer = 0 To b.bParam.Count - 1
                            If eval(c, b.bParam(i)) Then
                                If dobl(b, 1 + i, c) Then Exit Sub
                                done = True
                                Exit For
                            End If
                        Next
                        If Not done AndAlso b.nkids > 1 Then
                            If dobl(b, b.bParam.Count + 1, c) Then Exit Sub
                        End If
                    Case "block.case"
                        ' Parameter 0 is the selector and parameters 1 to Count-1 are the values;
                        ' a match at parameter i runs slot i and otherwise slot Count runs. With a
                        ' selector and two values, slots 1 and 2 are the cases and slot 3 the
                        ' default. Only the first match runs.
                        Dim val1 = eval(c, b.bParam(0))
                        Dim found As Boolean = False
                        For i As Integer = 1 To b.bParam.Count - 1
                            If eval(c, b.bParam(i)) = val1 Then
                                If dobl(b, i, c) Then Exit Sub
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            If dobl(b, b.bParam.Count, c) Then Exit Sub
                        End If
                    Case "_t.readline($)read line sensor($)"
                        Dim i As Integer = eval(c, b.bParam(0))
                        ' Line sensor numbers are offset by 10 on the bot: sensor 2 is read as
                        ' getval(12, 0, 0).
                        c.result = bot.getval(10 + i, 0, 0)
                    Case "_t.GetProximity($)get $"
                        Dim i As Integer = eval(c, b.bParam(0))
                        c.result = bot.getval(i, 0, 0)
                    Case "sense.prox.ping", "sense.prox.nxtultra"
                        c.result = bot.getval(eval(c, b.bParam(0)), 1, 0)
                    Case "sense.touch"
                        c.result = bot.getval(eval(c, b.bParam(0)), 0, 0)
                    Case "sense.light.color"
                        ' The mode value in parameter 0 is turned into the third getval argument;
                        ' the three listed values get their own numbers and anything else gets 1.
                        Dim i As Integer = eval(c, b.bParam(0))
                        Select Case i
                            Case &HE80 : i = 5
                            Case &H1080 : i = 2
                            Case &HF80 : i = 3
                            Case &H1180 : i = 1
                            Case Else : i = 1
                        End Select
                        c.result = bot.getval(eval(c, b.bParam(1)), 3, i)
                    Case "sense.htcolor1"
                        c.result = bot.getval(eval(c, b.bParam(0)), 8, 0)
                    Case "sense.light.light"
                        Dim v As Integer = eval(c, b.bParam(0))
                        ' Only the single listed value selects 0 as the third getval argument;
                        ' every other value selects 1.
                        Select Case v
                            Case &H680 : v = 0
                            Case Else : v = 1
                        End Select
                        c.result = bot.getval(eval(c, b.bParam(1)), 8, v)
                    Case "sense.color.all"
                        c.result = bot.getval(eval(c, b.bParam(0)), 2, 0)
                    Case "sense.motor.tach"
                        c.result = bot.getval(eval(c, b.bParam(0)), 9, 0)
                    Case "block.break"
                        c.state = ctxC.breakE.breakE
                        Exit Sub
                    Case "block.next"
                        c.state = ctxC.breakE.nextE
                        Exit Sub
                    Case "block.constant"
                        b.bParam(0).parseconstants(c.constants)
                    Case "block.return"
                        c.result = eval(c, b.bParam(0))
                        c.state = ctxC.breakE.returnE
                        Exit Sub
                    Case "block.stop"
                        c.state = ctxC.breakE.stopE
                        Exit Sub
                    Case "block.call_state"
                        ' The variable named in parameter 0 holds a state index. The state block
                        ' runs in a new local frame with that index in stateV(0), where set_state
                        ' can change it; the new index is written back to the variable so the
                        ' caller can loop to the next state. Stop leaves without popping the
                        ' frame.
                        Dim s As String = b.bParam(0).value
                        Dim i As Integer = vali(c(s))
                        If states.stateI.ContainsKey(i) Then
                            c.push(New blockC.localC)
                            c.stateV(0) = i
                            dob(states.stateI(i), c)
                            c(s) = c.stateV(0).ToString
                            If c.state = ctxC.breakE.stopE Then Exit Sub
                            c.pop()
                            c.state = ctxC.breakE.noneE
                        End If
                    ' Reached when one of these header blocks is run directly: its chain in slot 0
                    ' is run and dob returns right away, so slot 0 is not run a second time by the
                    ' line at the end.
                    Case "block.function", "block.state", "block.event", "block.start", "block.task"
                        dobl(b, 0, c)
                        Exit Sub
                    Case "block.set_state"
                        c.stateV(0) = eval(c, b.bParam(0))
                    Case "block.call_task"
                        Dim s As String = b.bParam(0).value
                        ' A called task runs synchronously in its own local frame; a return
                        ' ends only the task, and stop still propagates to the caller.
                        If tasks.ContainsKey(s) Then
                            c.push(New blockC.localC)
                            dob(tasks(s), c)
                            c.pop()
                            If c.state = ctxC.breakE.stopE Then Exit Sub
                            c.state = ctxC.breakE.noneE
                        End If
                    Case "block.start_task"
                        ' Unlike call_task, the task runs on a new cog thread and the caller goes
                        ' straight on. Adding the cog to cogs lets runevents see it as alive and
                        ' lets stopc abort it.
                        Dim s As String = b.bParam(0).value
                        If tasks.ContainsKey(s) Then
                            Dim cog As New cogC(tasks(s), c)
                            cogs.Add(cog)
                            cog.start()
                        End If
                    Case "terminal.str"
                        ' Each terminal block sends text to d.com, cast to simulateC, through tx;
                        ' numbers are sent as decimal text and some output is framed with control
                        ' characters.
                        CType(d.com, simulateC).tx(evalstr(c, b.bParam(0)))
                    Case "terminal.send"
                        CType(d.com, simulateC).tx(chr(eval(c, b.bParam(0))))
                    Case "terminal.strnum"
                        CType(d.com, simulateC).tx(chr(11))
                        CType(d.com, simulateC).tx(evalstr(c, b.bParam(0)))
                        CType(d.com, simulateC).tx(chr(17) & chr(2))
                        CType(d.com, simulateC).tx(eval(c, b.bParam(1)).ToString)
                        CType(d.com, simulateC).tx(chr(17) & chr(1))
                    Case "terminal.dec"
                        CType(d.com, simulateC).tx(eval(c, b.bParam(0)).ToString)
                    Case "terminal.position"
                        CType(d.com, simulateC).tx(chr(2) & chr(eval(c, b.bParam(0))) & chr(eval(c, b.bParam(1))))
                    Case "terminal.setcolor"
                        CType(d.com, simulateC).tx(chr(17) & chr(eval(c, b.bParam(0))))
                    Case "terminal.strin"
                        Dim ss As String = ""
                        ' The input wait is given endpause, which returns True once run is
                        ' cleared, so a stopped program can end the wait. The variable, or
                        ' c.result for decin, is written only when strin returns True.
                        If CType(d.com, simulateC).strin(ss, AddressOf endpause) Then c(b.bParam(0).value) = ss
                    Case "terminal.decin"
                        Dim ss As String = ""
                        If CType(d.com, simulateC).strin(ss, AddressOf endpause) Then c.result = vali(ss)
                    Case "terminal.charin"
                        c.result = CType(d.com, simulateC).charin()
                    Case "terminal.rxavailable"
                        c.result = CType(d.com, simulateC).hasdata()
                    Case "sound.play_song"
                        sound("HSS", evalstr(c, b.bParam(0)))
                    Case "sound.stop_song"
                    Case "sound.play_sfx"
                        sound("SFX", evalstr(c, b.bParam(0)))
                    Case "sound.play_score"
                        sound("SCORE", evalstr(c, b.bParam(0)))
                    Case "sound.pluck_score"
                        sound("SCORE", evalstr(c, b.bParam(0)))
                    Case "sound.set_pluck"
                        Dim v As Integer = eval(c, b.bParam(0)) + eval(c, b.bParam(1)) + eval(c, b.bParam(2))
                    Case "sound.play_wav"
                        sound("WAV", evalstr(c, b.bParam(0)))
                    Case "sound.record_mic"
                        sound("RECORD MIC", "")
                    Case "sound.play_record"
                        sound("PLAYBACK RECORDED", "")
                    Case "sound.read_mic"
                        c.result = 42
                    Case "sound.read_mic_amp"
                        c.result = 42
                    Case "sound.read_mic_freq"
                        c.result = 42
                    Case "sound.play_tone"
                        bot.sound(eval(c, b.bParam(0)), eval(c, b.bParam(1)))
                    Case "sound.set_tone_volume"
                        Dim v As Integer = eval(c, b.bParam(0))
                    Case "sound.speak_text"
                        sound("SPEAK", evalstr(c, b.bParam(0)))
                    Case "sound.speak"
                        sound("SPEAK FILE", evalstr(c, b.bParam(0)))
                    Case "sound.spell"
                        sound("SPELL", evalstr(c, b.bParam(0)))
                    Case "sound.set_speach_volume"
                        Dim v As Integer = eval(c, b.bParam(0))
                    Case "sound.set_speach_param"
                        Dim v As Integer = eval(c, b.bParam(0)) + eval(c, b.bParam(1)) + eval(c, b.bParam(2)) + eval(c, b.bParam(3))
                    Case "sound.set_speach_base"
                        Dim v As Integer = eval(c, b.bParam(0)) + eval(c, b.bParam(1))
                    Case "motion.tbug.set"
                        hexm.hexmod.setj(eval(c, b.bParam(0)), eval(c, b.bParam(1)), eval(c, b.bParam(2)))
                    Case "motion.tbug.move"
                        hexm.hexmod.adjust(eval(c, b.bParam(0)))
                    Case "motion.tarm.go"
                        uiarmm.armmod.setj(New Integer() {eval(c, b.bParam(0)), eval(c, b.bParam(1)), eval(c, b.bParam(2)), eval(c, b.bParam(3)), eval(c, b.bParam(4))})
                    Case "motion.tarm.sweep"
                        uiarmm.armmod.sweep(eval(c, b.bParam(5)), New Integer() {eval(c, b.bParam(0)), eval(c, b.bParam(1)), eval(c, b.bParam(2)), eval(c, b.bParam(3)), eval(c, b.bParam(4))})
                    Case "motion.tscara.move"
                        scaram.scaramod.move(eval(c, b.bParam(0)), eval(c, b.bParam(1)), eval(c, b.bParam(2)))
                    Case "motion.tscara.target"
                        scaram.scaramod.target(eval(c, b.bParam(0)), eval(c, b.bParam(1)), eval(c, b.bParam(2)))
                    Case "motion.tscara.zero"
                        scaram.scaramod.zero()
                    Case "motion.tscara.speed"
                        scaram.scaramod.speed(eval(c, b.bParam(0)))
                    Case "motion.motor.set1"
                        ' Motor blocks go to the bot, except mm and turn, which use the timed
                        ' helpers above when the bot does not handle the move itself.
                        bot.setmotor2(eval(c, b.bParam(0)), eval(c, b.bParam(1)), eval(c, b.bParam(2)))
                    Case "motion.motor.mm"
                        movemm(eval(c, b.bParam(0)), eval(c, b.bParam(1)))
                    Case "motion.motor.turn"
                        turn(eval(c, b.bParam(0)), eval(c, b.bParam(1)))
                    Case "motion.motor.set_power"
                        bot.setmotor(eval(c, b.bParam(0)), eval(c, b.bParam(1)))
                    Case "motion.motor.set_brake"
                        ' Brake is on when the parameter is 0 and off for any other value.
                        bot.brake = eval(c, b.bParam(0)) = 0
                    Case "motion.motor.set_cruise"
                        ' The new cruise power is also what movemm and turn use for their timed
                        ' moves; updcruise is called after it is stored.
                        bot.motorcruise = eval(c, b.bParam(0))
                        bot.updcruise()
                    Case "vars.set_var"
                        c(b.bParam(0).value) = eval(c, b.bParam(1)).ToString
                    Case "vars.add_value"
                        ' "add value to variable": the variable is the second parameter.
                        c(b.bParam(1).value) = (vali(c(b.bParam(1).value)) + eval(c, b.bParam(0))).ToString
                    Case "vars.set_bit"
                    Case "vars.get_bit"
                    Case "vars.set_array"
                    Case "vars.add_array"
                    Case "vars.get_array"
                    Case "string.set_str"
                        ' The string blocks write back to the variable whose name is held by the
                        ' given parameter, so for most of them the same parameter is both the
                        ' source and the target.
                        c(b.bParam(0).value) = evalstr(c, b.bParam(1))
                    Case "string.set_dec"
                        c(b.bParam(0).value) = eval(c, b.bParam(1)).ToString
                    Case "string.tolower"
                        c(b.bParam(0).value) = evalstr(c, b.bParam(0)).ToLower
                    Case "string.toupper"
                        c(b.bParam(0).value) = evalstr(c, b.bParam(0)).ToUpper
                    Case "string.capitalize"
                        ' Lowercases the whole text, then uppercases its first character: "hELLO"
                        ' becomes "Hello"; empty text stays empty.
                        Dim s As String = evalstr(c, b.bParam(0)).ToLower
                        If s > "" Then
                            s = Char.ToUpper(s(0)) & s.Substring(1)
                        End If
                        c(b.bParam(0).value) = s
                    Case "string.reverse"
                        ' Inserting each character at the front builds the reverse: "abc" becomes
                        ' "cba".
                        Dim dst As List(Of String) = New List(Of String)
                        For Each ss As Char In evalstr(c, b.bParam(0))
                            dst.Insert(0, ss)
                        Next
                        c(b.bParam(0).value) = joinc(dst, "")
                    Case "string.repeat"
                        ' Parameter 0 is the count and parameter 1 both the text and the target:
                        ' "ab" with 3 becomes "ababab", and a count of 0 or less gives empty text.
                        Dim dst As List(Of String) = New List(Of String)
                        Dim ss = evalstr(c, b.bParam(1))
                        For i As Integer = 1 To eval(c, b.bParam(0)) : dst.Add(ss) : Next
                        c(b.bParam(1).value) = joinc(dst, "")
                    Case "string.trim"
                        c(b.bParam(0).value) = evalstr(c, b.bParam(0)).Trim()
                    Case "string.pad"
                        ' Appends the literal value of parameter 2 once per missing character up
                        ' to the length in parameter 1: "7", 3, "0" gives "700". Text already that
                        ' long or longer is unchanged.
                        Dim dst As List(Of String) = New List(Of String)
                        dst.Add(evalstr(c, b.bParam(0)))
                        For i As Integer = 1 To eval(c, b.bParam(1)) - dst(0).Length
                            dst.Add(b.bParam(2).value)
                        Next
                        c(b.bParam(0).value) = joinc(dst, "")
                    Case "string.replace"
                        Dim srch As String = evalstr(c, b.bParam(0))
                        Dim rep As String = evalstr(c, b.bParam(1))
                        Dim str As String = evalstr(c, b.bParam(2))
                        c(b.bParam(2).value) = str.Replace(srch, rep)
                    Case "string.concat"
                        c(b.bParam(1).value) = evalstr(c, b.bParam(1)) & evalstr(c, b.bParam(0))
                    Case "string.split"
                        ' Splits parameter 1 on commas and stores element number parameter 0 in
                        ' the variable named by parameter 2: "a,b,c" with 1 gives "b". An index
                        ' out of range leaves the target unchanged.
                        Dim x As String = evalstr(c, b.bParam(1))
                        Dim dst() As String = split(x, ",")
                        Dim i As Integer = eval(c, b.bParam(0))
                        If i > -1 And i < dst.Length Then
                            c(b.bParam(2).value) = dst(i)
                        End If
                    Case "string.concat_byte"
                        c(b.bParam(1).value) = evalstr(c, b.bParam(1)) & chr(eval(c, b.bParam(0)))
                    Case "string.getchar"
                        c.result = asc(evalstr(c, b.bParam(0))(eval(c, b.bParam(1))))
                    Case "string.substr"
                        ' Substring throws when the position or length runs past the text; the
                        ' catch at the end of dob reports it as a block problem.
                        Dim str As String = evalstr(c, b.bParam(0))
                        Dim p As Integer = eval(c, b.bParam(1))
                        Dim i As Integer = eval(c, b.bParam(2))
                        c(b.bParam(3).value) = str.Substring(p, i)
                    Case "string.strstr"
                        ' Parameter 0, cut from the offset in parameter 2, is searched for inside
                        ' parameter 1; when found, the target gets parameter 1 from the match
                        ' onward, and otherwise it is left unchanged.
                        Dim res As String = evalstr(c, b.bParam(1))
                        Dim str As String = evalstr(c, b.bParam(0))
                        str = str.Substring(eval(c, b.bParam(2)))
                        Dim index As Integer = res.IndexOf(str)
                        If index > (-1) Then
                            c(b.bParam(3).value) = res.Substring(index)
                        End If
                    Case "string.find_str"
                        Dim srch As String = evalstr(c, b.bParam(1))
                        Dim str As String = evalstr(c, b.bParam(0))
                        str = str.Substring(eval(c, b.bParam(2)))
                        c.result = srch.IndexOf(str)
                    Case "string.find_char"
                        ' The offset is cut off before searching, so the index counts from the
                        ' offset: "banana" from offset 2 is "nana", where "a" is found at 1, and
                        ' the last "a" at 3; -1 means not found.
                        Dim str As String = evalstr(c, b.bParam(1))
                        Dim srch As String = b.bParam(0).value
                        str = str.Substring(eval(c, b.bParam(2)))
                        c.result = str.IndexOf(srch)
                    Case "string.rfind_char"
                        Dim str As String = evalstr(c, b.bParam(1))
                        Dim srch As String = b.bParam(0).value
                        str = str.Substring(eval(c, b.bParam(2)))
                        c.result = str.LastIndexOf(srch)
                    Case "string.length"
                        c.result = evalstr(c, b.bParam(0)).Length
                    Case "string.tobase"
                        ' Parameter 1 is the base. Convert.ToInt32 accepts only bases 2, 8, 10 and
                        ' 16 and throws on other bases or bad digits, which gives 0 here: "ff" in
                        ' base 16 gives 255.
                        Dim s As String = evalstr(c, b.bParam(0))
                        Try
                            c.result = Convert.ToInt32(s, eval(c, b.bParam(1)))
                        Catch
                            c.result = 0
                        End Try

                    Case "math.random"
                        ' Gives 0 to n-1 for a positive n; n = 0 throws and is reported by the
                        ' catch below.
                        c.result = rnd.Next() Mod eval(c, b.bParam(0))
                    Case "math.abs"
                        c.result = Math.Abs(eval(c, b.bParam(0)))
                    Case "math.acos"
                        ' Inverse trig takes the raw integer and returns whole degrees, so only
                        ' -1, 0 and 1 are in range: acos of 0 gives 90.
                        c.result = rad2deg(Math.Acos(CDbl(eval(c, b.bParam(0)))))
                    Case "math.asin"
                        c.result = rad2deg(Math.Asin(CDbl(eval(c, b.bParam(0)))))
                    Case "math.cos"
                        ' Sine and cosine take whole degrees and return the value times 100,
                        ' rounded: cos of 60 gives 50.
                        c.result = mul100(Math.Cos(deg2rad(eval(c, b.bParam(0)))))
                    Case "math.sin"
                        c.result = mul100(Math.Sin(deg2rad(eval(c, b.bParam(0)))))
                    Case "math.sqrt"
                        ' The square root is rounded to an integer: 10 gives 3.
                        c.result = CInt(Math.Sqrt(CDbl(eval(c, b.bParam(0)))))
                    Case "math.sign"
                        c.result = Math.Sign(eval(c, b.bParam(0)))
                    Case "math.pi"
                        c.result = 3
                    Case "ui.arm"
                        b.vp.emulate()
                    Case Else
                        ' User function call. Arguments are evaluated to text first. The name is
                        ' resolved through importL; a function in another file is found via its
                        ' import, and that file is loaded into a tab only while dostep is set. The
                        ' call goes ahead only when the argument count equals the function's
                        ' funcargs.
                        If b.iscaller Then
                            Dim p As New List(Of String)
                            Dim f As blockC = Nothing
                            For Each cv As param In b.bParam
                                p.Add(eval(c, cv).ToString())
                            Next
                            Dim ct As tabC = curTab
                            Dim imr As importedC.resolveC = importL.resolve(b.nameArg)
                            If Not imr.b Is Nothing Then
                                f = imr.b
                            ElseIf Not imr.imp Is Nothing Then
                                If imr.imp.file <> curTab.file And dostep = True Then
                                    mf.Invoke(New load12(AddressOf load121), New Object() {imr.imp.file, Nothing})
                                    mytab = curTab
                                End If
                                f = sheet.findF(b.nameArg)
                            End If
                            If (Not f Is Nothing) AndAlso (p.Count = f.funInfo.funcargs) Then
                                ' The function runs in a new local frame built from its info and
                                ' the arguments; each name in the comma list in parameter 2 is
                                ' then declared there with value "0", and blank names are skipped.
                                c.push(New blockC.localC(f.funInfo, p))
                                If f.collapsed Then
                                    f.expand()
                                    mf.Invoke(New redd(AddressOf redraw))
                                End If
                                Dim vars As blockC.localC = c.locals()
                                For Each s As String In f.bParam(2).value.Split(",")
                                    If s.Trim() = "" Then Continue For
                                    c.locals().setV(s, "0", True)
                                Next
                                vars = Nothing
                                dobl(f, 0, c)
                                ' If the call changed the current tab, the caller's tab is
                                ' switched back and mytab follows it.
                                If Not ct Is curTab Then
                                    mf.Invoke(New load12(AddressOf load121), New Object() {Nothing, ct})
                                    mytab = ct
                                End If
                                c.pop()
                                ' The return state is consumed here so it stops at the call
                                ' site; c.result keeps the returned value. A stop goes on up,
                                ' as from a called task.
                                If c.state = ctxC.breakE.stopE Then Exit Sub
                                c.state = ctxC.breakE.noneE
                            ElseIf b.l.clas.StartsWith("functions::") Then
                                Select Case b.nameArg
                                    Case "cos($)" : c.result = mul100(Math.Cos(deg2rad(vali(p(0)))))
                                    Case "sin($)" : c.result = mul100(Math.Sin(deg2rad(vali(p(0)))))
                                    Case Else : bot_problem(b, "Sorry, can't find function:" & b.nameArg)
                                End Select
                            End If
                        End If
                End Select
            End If
            ' Every block that does not leave early ends here by running its slot 0, the next
            ' block in the chain.
            dobl(b, 0, c)
        Catch ex As Exception
            ' Errors are reported only during a live run; a disconnected bot gets a message asking
            ' for a connection in place of the exception text.
            If run Then
                If bot Is Nothing OrElse (Not bot.isconnected()) Then
                    bot_problem(b, "Can't continue to debug while device is not connected.  Please connect your device.")
                Else
                    bot_problem(b, "Problem debugging block:" & ex.Message)
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Converts radians to degrees, rounded to an integer.
    ''' </summary>
    Private Function rad2deg(ByVal rad As Double) As Integer
        Return CInt(rad * 180 / Math.PI)
    End Function
    Private Function deg2rad(ByVal deg As Integer) As Double
        Return deg * Math.PI / 180
    End Function
    ''' <summary>
    ''' Scales a value by 100 and rounds it, so fractions such as sine results keep two decimals as
    ''' an integer.
    ''' </summary>
    Private Function mul100(ByVal d As Double) As Integer
        Return CInt(d * 100)
    End Function
    Public Delegate Sub load12(ByVal x As String, ByVal t As tabC)
    ''' <summary>
    ''' With a file path it loads that file through load12b; with Nothing it switches to tab t and
    ''' refreshes the sheet.
    ''' </summary>
    Public Sub load121(ByVal x As String, ByVal t As tabC)
        If Not x Is Nothing Then
            load12b(False, False, x, IO.Path.GetDirectoryName(x), False, False, True)
        Else
            tabC.switchto(t)
            sheet.doUrefresh("load12b")
        End If
    End Sub
    Public Delegate Sub redd()
    Public Sub redraw()
        sheet.doUrefresh("load12b")
    End Sub
    ''' <summary>
    ''' Builds a uiScore score and plays it with playt; only the SCORE mode parses the text given,
    ''' and every other mode parses the fixed text "cde".
    ''' </summary>
    Private Sub sound(ByVal md As String, ByVal s As String)
        Dim sc As New uiScore.scoreC
        Select Case md
            Case "SCORE"
                sc.parse(s)
            Case Else
                sc.parse("cde")
        End Select
        sc.playt()
    End Sub
    Private Sub dbg(ByVal s As String)
    End Sub
    ''' <summary>
    ''' Callback for terminal input: each call waits about 100 ms and returns True once run is
    ''' cleared.
    ''' </summary>
    Public Function endpause() As Boolean
        wait(100)
        Return Not run
    End Function
    ''' <summary>
    ''' A value wrapped in double quotes, at least one character inside, is a literal and is
    ''' returned without the quotes: "a" in quotes gives a. Anything else is taken as a variable
    ''' name and looked up in c.
    ''' </summary>
    Private Function evalstr(ByVal c As ctxC, ByVal p As param) As String
        Dim s As String = p.value.Trim
        If s.Length > 2 AndAlso s(0) = """" AndAlso s(s.Length - 1) = """" Then
            Return s.Substring(1, s.Length - 2)
        End If
        Return c(s)
    End Function
    ''' <summary>
    ''' Turns a parameter into an integer. A mapped parameter is unmapped and parsed. A parameter
    ''' with inline blocks runs each block in c and joins the text pieces ival(0), result 1,
    ''' ival(1), result 2 and so on; with pieces "" and "+1" and a block leaving "4", the text "4+1"
    ''' goes to the string eval. Otherwise the raw value is evaluated.
    ''' </summary>
    Private Function eval(ByVal c As ctxC, ByVal p As param) As Integer
        Try
            If (p.mapped) Then
                Return vali(p.unmap())
            ElseIf (Not p.iblock Is Nothing) Then
                Dim local As List(Of String) = New List(Of String)
                Dim i As Integer = 0
                local.Add(p.ival(0))
                ' resstr is reset once before the inline blocks run, so a block that leaves it
                ' unset repeats the previous block's result.
                c.resstr = "0"
                For Each b As blockC In p.iblock
                    dob(p.iblock(i), c)
                    local.Add(c.resstr)
                    i = i + 1
                    local.Add(p.ival(i))
                Next
                Return eval(c, joinc(local, ""))
            Else
                Return eval(c, p.value)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Private Function eval(ByVal c As ctxC, ByVal s As String) As Integer
        Dim e As New eval(c, s)
        Return e.val()
    End Function
    ''' <summary>
    ''' Sleeps in 50 ms slices so a cleared run is noticed within one slice. The loop runs x \ 50 +
    ''' 1 times before the remainder: x = 120 gives three slices and then 20 ms, about 170 ms.
    ''' </summary>
    Private Sub wait(ByVal x As Integer)
        For i As Integer = 0 To x \ 50
            Thread.Sleep(50)
            If Not run Then
                Exit Sub
            End If
        Next
        Thread.Sleep(x Mod 50)
    End Sub
    ''' <summary>
    ''' State blocks numbered in the order assign is called: stateI maps each index to its block and
    ''' stateN holds the names in the same order, so a name's position in stateN is its index.
    ''' </summary>
    Protected Class stateC
        Public stateI As New Dictionary(Of Integer, blockC)
        Public stateN As New List(Of String)
        Public Sub init()
            stateI.Clear()
            stateN.Clear()
        End Sub
        Public Sub assign(ByVal name As String, ByVal b As blockC)
            stateI(stateN.Count) = b
            stateN.Add(name)
        End Sub
    End Class
    ''' <summary>
    ''' An event block together with its condition parameter, which runevents evaluates on every
    ''' pass.
    ''' </summary>
    Protected Class eventC
        Public cond As param
        Public b As blockC
        Public Sub New(ByVal p As param, ByVal _b As blockC)
            cond = p : b = _b
        End Sub
    End Class
End Class
