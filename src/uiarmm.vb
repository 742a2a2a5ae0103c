' Keeps a timeline of arm poses and plays it back, either on screen or as servo values. Keyframes
' (statec) hold a time and five joint angles. timec sorts them and runs each joint's keyframes
' through a Catmull-Rom spline in updtext; nxt or getall then sample those curves to pose an armC,
' whose getints turns angles into servo values using the ranges set by servos. The module holds
' the shared views, timeline and arm; armC's constructor reads view(0), which timec's constructor
' creates. Any change to states needs a following updtext, because playback reads only the spline
' arrays it builds.
Imports System.Text.RegularExpressions
Imports vpwidget.globals

Module uiarmm
    ''' <summary>
    ''' Indexed by timec.viewe: 0 is the side view of the arm and 1 is the timeline, so viewn + 1 =
    ''' 2 entries.
    ''' </summary>
    Public view(viewn + 1) As viewc
    ''' <summary>
    ''' 10 is the timeline length in seconds, spread by the constructor over the 800-pixel time
    ''' view.
    ''' </summary>
    Public timel As timec = New timec(10)
    Public armmod As New armC
    Public Const viewn = 1
    Public uu As UI3D
    Public Const r2deg = 180 / Math.PI
    ''' <summary>
    ''' Used as an inclusive bound in getall (five joints) and as an exclusive one in armC.draw
    ''' (four segments).
    ''' </summary>
    Public Const numseg = 4
End Module

Public Class timec
    Enum viewe
        side
        time
    End Enum

    ''' <summary>
    ''' Kept in ascending time by sort.
    ''' </summary>
    Public states As New List(Of statec)
    Private duration As Double
    ''' <summary>
    ''' The selected keyframe, or emptys when none; code tests it by reference against timel.emptys.
    ''' </summary>
    Public act As statec
    ''' <summary>
    ''' x2t is seconds per pixel (10 / 800 = 0.0125); rad2y is pixels per radian (200 / π / 3 ≈
    ''' 21.2), so ±π spans about ±67 px around the view's centre line.
    ''' </summary>
    Public x2t, rad2y As Double
    Public curt, tt As Double
    ''' <summary>
    ''' Set while updtext writes the text box; parse returns at once while it is set.
    ''' </summary>
    Dim ign As Boolean
    Public idle As Boolean
    Public frmfile As String
    Public filedate As Date
    Public mfont As Font
    ''' <summary>
    ''' Sentinel with t = -1; remove, activate and the constructor act only on states whose t is
    ''' above -1.
    ''' </summary>
    Public emptys As New statec(-1)
    ''' <summary>
    ''' splineDraw holds timeline pixels; splineServo holds x = seconds × 100 and y = degrees.
    ''' updtext fills indices 0 to 4.
    ''' </summary>
    Dim splineDraw(5)(), splineServo(5)() As Point

    Public Sub New(_t As Double)
        Dim cload = 200, ysc = 200
        view(viewe.side) = New viewc("side", New Rectangle(0, 0, ysc, cload))
        view(viewe.time) = New viewc("time", New Rectangle(0, 0, ysc * 4, cload))
        tt = _t
        With view(viewe.time)
            x2t = _t / .r.Width
            rad2y = .r.Height / Math.PI / 3
        End With
        act = emptys
    End Sub

    ''' <summary>
    ''' Loads a saved setting string into this timeline and a local arm, then emits one sweep call
    ''' per servo-spline sample after the first. Each call carries five servo values and the
    ''' milliseconds since the previous sample.
    ''' </summary>
    Public Function getall(s As String) As String()
        Dim res As New List(Of String)
        ' an arm of its own: an open Arm Controller edits the shared one while the autosave makes this code
        Dim m As Match = Regex.Match(s, "frame=(.*) length=(.+) name=_(.+)_ servo=(.+)"), armmod As New armC
        ' A ';' in the stored fields stands for a line break; parse rebuilds the states and
        ' splines.
        parse(m.Groups(1).Value.Replace(";", vbCr & vblf), Nothing)
        armmod.length(m.Groups(2).Value.Replace(";", vbCr & vblf), Nothing)
        armmod.servos(m.Groups(4).Value.Replace(";", vbCr & vblf))
        updtext(Nothing)
        Dim i, j, v As Integer, tprev, t As Integer
        Dim ints(5) As Integer
        For i = 1 To splineServo(0).Length - 1
            For j = 0 To numseg
                ' Angles are clamped to (-π + 0.01, π].
                armmod.segments(j).trn = Math.Max(Math.Min(splineServo(j)(i).Y / r2deg, Math.PI), -Math.PI + 0.01)
            Next
            ints = armmod.getints

            ' On the non-Propeller path getints puts a leading 1 at index 0 and the joints at 1 to
            ' 5; shifting them down makes the five sweep arguments joints 0 to 4. The Propeller
            ' path has them at 0 to 4 already.
            If d.name <> "Propeller" Then
                For v = 0 To 4
                    ints(v) = ints(v + 1)
                Next
            End If
            ' X is seconds × 100, so × 10 gives milliseconds. A sample at 1.25 s has X 125 and t
            ' 1250; with the previous at 1150 the delay is 100. tprev starts at 0, so the first
            ' delay counts from time 0.
            t = splineServo(0)(i).X * 10
            If d.name = "Propeller" Then
                res.Add(String.Format("_arm_sweep({0},{1},{2},{3},{4},{5})", ints(0), ints(1), ints(2), ints(3), ints(4), t - tprev))
            Else
                Dim ss = String.Format("_arm.sweep({0},{1},{2},{3},{4},{5});", ints(0), ints(1), ints(2), ints(3), ints(4), t - tprev)

                res.Add(ss)
            End If
            tprev = t
        Next
        Return res.ToArray
    End Function

    ''' <summary>
    ''' Loads the setting string into the shared timeline and arm, then calls nxt without a UI every
    ''' 20 ms, matching its 0.02 s step so playback runs near real time.
    ''' </summary>
    Sub doall(s As String)
        Dim m As Match = Regex.Match(s, "frame=(.*) length=(.+) name=_(.+)_ servo=(.+)")
        timel.parse(m.Groups(1).Value.Replace(";", vbCr & vblf), Nothing)
        armmod.length(m.Groups(2).Value.Replace(";", vbCr & vblf), Nothing)
        armmod.servos(m.Groups(4).Value.Replace(";", vbCr & vblf))
        updtext(Nothing)
        curt = 0
        While nxt(Nothing)
            Threading.Thread.Sleep(20)
            While extd.paused > 0
                Threading.Thread.Sleep(20)
            End While
        End While
    End Sub

    ''' <summary>
    ''' Poses the arm at curt by linear interpolation between splineServo samples, then sends servo
    ''' values or refreshes the UI, and advances curt.
    ''' </summary>
    Function nxt(ui As UIarm, Optional tstep As Boolean = True) As Boolean
        If ui IsNot Nothing AndAlso ui.atend Then Return False
        act = emptys
        If states.Count = 0 Then Return False
        Dim ran3 As Boolean
        For t = 1 To splineServo(0).Length - 1
            ' Finds the first sample at or after curt. For samples at 0.50 and 0.60 s with curt
            ' 0.52, fnext is 0.2 and flast 0.8.
            Dim nxt_t = splineServo(0)(t).X / 100
            If nxt_t < curt Then Continue For
            Dim last_t = t - 1
            Dim tlast = splineServo(0)(last_t).X / 100
            Dim tspan = nxt_t - tlast
            Dim tcurr = curt - tlast
            Dim fnext = tcurr / tspan
            Dim flast = 1 - fnext
            For v = 0 To 4
                Dim last_val = splineServo(v)(last_t).Y / r2deg
                Dim curr_val = splineServo(v)(t).Y / r2deg
                armmod.segments(v).trn = Math.Max(Math.Min(flast * last_val + fnext * curr_val, Math.PI), -Math.PI + 0.01)
            Next
            armmod.upd()
            If ui Is Nothing Then
                emu.bot.sendInts(armmod.getints())
            Else
                ui.refr()
            End If

            ' With tstep False the pose is redrawn without advancing time.
            If tstep Then curt += 0.02
            Return True
        Next
        ' Reached when curt is past the last sample.
        If ui Is Nothing Then
            Dim iiii(4) As Integer
            ' iiii is five zeros, sent only in idle mode.
            If idle Then emu.bot.sendInts(iiii)
            Return False
        Else
            ' When looping, rewinds to time 0 for the next call.
            If ui.loopc Then
                curt = 0
                ui.atend = False
                Return False
            Else
                ui.atend = True
                Return ran3
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds a keyframe at pixel x holding the arm's current pose; x 400 gives 5 s.
    ''' </summary>
    Sub add(ui As UIarm, x As Integer)
        act = New statec(x * x2t)
        states.Add(act)
        sort()
        updtext(ui)
    End Sub

    Sub sort()
        ' List.Sort is unstable, so keyframes with equal times have no fixed order.
        states.Sort(Function(x As statec, y As statec) x.t.CompareTo(y.t))
    End Sub

    Sub draw(ui As UIarm, g As Graphics)
        With view(viewe.time)
            g.DrawRectangle(Pens.Black, .r)
            g.DrawString(.s, mfont, Brushes.Black, .p.X - 10, .r.Bottom - 20)
        End With
        If states.Count = 0 Then Exit Sub
        Dim lastState As statec = states.Item(states.Count - 1)
        Dim valuec = 0
        ' Outside animation and mode-2 dragging, the cursor snaps to the selected keyframe.
        If Not ui.animatec And Not ui.drag.mode = 2 And Not act Is timel.emptys Then
            curt = act.t
        End If
        If ui.animatec Or ui.drag.mode = 2 Or Not act Is timel.emptys Then
            g.DrawLine(Pens.Gray, CInt(curt / x2t), view(viewe.time).r.Top, CInt(curt / x2t), view(viewe.time).r.Bottom)
        End If
        For Each s As statec In states
            g.FillEllipse(If(s Is act, Brushes.Red, Brushes.Blue), CInt(s.t / x2t) - 5, view(viewe.time).r.Y + 5, 10, 10)
        Next
        For i = 0 To 5
            ' Index 5 is never filled by updtext, so the Nothing test skips it.
            If splineDraw(i) IsNot Nothing Then g.DrawLines(armmod.mpens(i), splineDraw(i))
        Next

    End Sub

    ''' <summary>
    ''' Builds each joint's waypoints and the keyframe text. The first waypoint is at time 0 with
    ''' the last keyframe's pose, so the curve starts from the pose the sequence ends on; n
    ''' keyframes give n + 1 waypoints.
    ''' </summary>
    Sub updtext(ui As UIarm)
        Dim s As String = ""
        Dim w(5), wd(5) As List(Of Point)
        Dim yorg = view(viewe.time).p.Y
        Dim S1 As statec = If(states.Count = 0, timel.emptys, states.Item(states.Count - 1))
        For v = 0 To 4
            w(v) = New List(Of Point)
            wd(v) = New List(Of Point)
            Dim rad1 = S1.trnn(v)
            w(v).Add(New Point(0, rad1 * rad2y + yorg))
            wd(v).Add(New Point(0, rad1 * r2deg))
        Next
        For Each S1 In states
            s += S1.str
            For v = 0 To 4
                Dim rad1 = S1.trnn(v)
                w(v).Add(New Point(S1.t / x2t, rad1 * rad2y + yorg))
                ' Time is scaled by 100 to keep hundredths in an integer Point; 1.234 s becomes
                ' 123.
                wd(v).Add(New Point(S1.t * 100, rad1 * r2deg))
            Next
        Next
        If idle Then s += "idle"
        For v = 0 To 4
            splineDraw(v) = getspline(w(v))
            splineServo(v) = getspline(wd(v))
        Next

        If ui Is Nothing Then Exit Sub
        ign = True
        If Not ui.uptxt And frmfile Is Nothing Then ui.framesT.Text = s
        ign = False
    End Sub

    Sub parse(s As String, ui As UIarm)
        If ign Then Exit Sub
        idle = False
        Dim m As Match, fname As String = Nothing
        ' The regex runs on the whole text each pass, so fname comes from the first "file="
        ' anywhere in it.
        For Each line In split(s, vbCrLF)
            m = Regex.Match(s, "file=(.+)")
            If m.Success Then
                fname = m.Groups(1).Value.Trim
            End If
        Next
        states.Clear()
        Dim lines() As String
        If fname IsNot Nothing Then
            Try
                lines = IO.File.ReadAllLines(fname)
                filedate = New IO.FileInfo(fname).LastWriteTime
                frmfile = fname
            Catch
                frmfile = Nothing
                ' Yields one empty line, which statec.parse rejects, so states stay empty.
                lines = "".Split(New Char() {"a"c})
            End Try
        Else
            frmfile = Nothing
            lines = split(s, vbCrLF)
        End If

        For Each line In lines
            If line = "idle" Then
                idle = True
                Continue For
            End If
            Dim s2 As New statec
            ' statec.parse returns True for lines to skip.
            If Not s2.parse(line) Then
                states.Add(s2)
            End If
        Next
        sort()
        ' Reselects the keyframe whose time equals the previous selection's and poses the arm from
        ' it.
        Dim sd = act
        act = timel.emptys
        For Each st In states
            If sd.t = st.t Then act = st
        Next
        If Not act Is timel.emptys Then act.activate()
        updtext(ui)
        If ui IsNot Nothing Then ui.refr()
    End Sub

    ''' <summary>
    ''' Hits a keyframe within 0.1 s (8 px). The current arm pose is saved into the old selection
    ''' first, so edits made while it was selected are kept. On a miss act is unchanged and emptys
    ''' returned.
    ''' </summary>
    Function gets(x As Integer) As statec
        Dim t As Double = x * x2t
        If Not act Is timel.emptys Then act.save()
        For Each S As statec In states
            If Math.Abs(S.t - t) < 0.1 Then
                act = S
                Return S
            End If
        Next
        Return timel.emptys
    End Function

    ''' <summary>
    ''' Catmull-Rom sampling, 10 points per span plus the final waypoint: n waypoints give 10(n - 1)
    ''' + 1 points, so 3 give 21. Each span starts exactly on its waypoint. An end span repeats its
    ''' endpoint as the missing neighbour. Fewer than 3 waypoints come back unchanged.
    ''' </summary>
    Function getspline(waypt As List(Of Point)) As Point()
        If waypt.Count < 3 Then Return waypt.ToArray
        Dim prev, curr, next_, tonext As Point
        Dim res As New List(Of Point)
        For i = 0 To waypt.Count - 2
            Select Case i
                Case 0
                    prev = waypt(0)
                    curr = waypt(0)
                    next_ = waypt(1)
                    tonext = waypt(2)
                Case waypt.Count - 2
                    prev = waypt(i - 1)
                    curr = waypt(i)
                    next_ = waypt(i + 1)
                    tonext = waypt(i + 1)
                Case Else
                    prev = waypt(i - 1)
                    curr = waypt(i)
                    next_ = waypt(i + 1)
                    tonext = waypt(i + 2)
            End Select


            ' The Double step reaches 0.9 and then passes it, giving 10 samples.
            For t = 0 To 0.9 Step 0.1
                Dim tt = t * t
                Dim ttt = tt * t
                Dim x = 0.5 * ((2 * curr.x) _
                    + (-prev.x + next_.x) * t _
                    + (2 * prev.x - 5 * curr.x + 4 * next_.x - tonext.x) * tt _
                    + (-prev.x + 3 * curr.x - 3 * next_.x + tonext.x) * ttt)

                Dim y = 0.5 * ((2 * curr.y) _
                    + (-prev.y + next_.y) * t _
                    + (2 * prev.y - 5 * curr.y + 4 * next_.y - tonext.y) * tt _
                    + (-prev.y + 3 * curr.y - 3 * next_.y + tonext.y) * ttt)

                res.Add(New Point(x, y))
            Next
        Next
        res.Add(New Point(tonext.X, tonext.Y))
        Return res.ToArray
    End Function
End Class

Public Class statec
    Public t As Double
    Public trn(5) As Double
    Public idle As Boolean

    Public Sub New()
    End Sub
    Function trnn(i As Integer) As Double
        Dim r = trn(i)
        ' Maps angles in (π, 2π) to negatives: 3π/2 becomes -π/2.
        Return If(r <= Math.PI, r, r - 2 * Math.PI)
    End Function

    Private Function trns(D As Integer) As String
        Return (trn(D) * r2deg).ToString("N0")
    End Function

    ''' <summary>
    ''' Reads "time d0 d1 d2 d3 d4", angles in degrees. Returns True for a line to skip: blank,
    ''' fewer than six fields (the exception), or time plus angles summing to zero.
    ''' </summary>
    Function parse(value As String) As Boolean
        Try
            If value.Trim > "" Then
                Dim ss As String() = split(value, " ")
                t = val(ss(0))
                Dim sum = t
                For i = 1 To 5
                    trn(i - 1) = val(ss(i)) / r2deg
                    sum += trn(i - 1)
                Next
                Return sum = 0
            End If
        Catch
        End Try
        Return True
    End Function

    Function str() As String
        ' Time has two decimals, angles whole degrees, ending in a line break so concatenated
        ' keyframes form one per line in parse's layout.
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "{0:F2} {1} {2} {3} {4} {5} {6}", t, trns(0), trns(1), trns(2), trns(3), trns(4), vbCrLf)
    End Function

    Sub remove()
        If t > -1 Then
            ' The splines keep the removed keyframe until updtext runs.
            timel.states.Remove(Me)
            timel.act = timel.emptys
            timel.sort()
        End If
    End Sub

    Sub activate()
        If t > -1 Then
            For i = 0 To 4
                armmod.segments(i).trn = trn(i)
            Next
            armmod.upd()
        End If
    End Sub

    Sub save()
        For i = 0 To 4
            ' 100π is 50 full turns, keeping the operand positive for angles above -100π, so Mod
            ' lands in [0, 2π): -π/2 becomes 3π/2.
            trn(i) = (armmod.segments(i).trn + 100 * Math.PI) Mod (2 * Math.PI)
        Next
    End Sub

    Public Sub New(_t As Double)
        If _t > -1 Then save()
        t = _t
    End Sub
End Class

Public Class armC
    Public segments As List(Of segmentC)
    Public baseLoc As xyzC
    Public initialAng As Point
    ''' <summary>
    ''' srvmin and srvmax hold degrees as read; srvmn and srvmx hold the radian clamp range; srvrv
    ''' marks a range given high-to-low.
    ''' </summary>
    Public srvmin(4), srvmax(4) As Integer
    Public srvmn(4), srvmx(4) As Single
    Public srvrv(4) As Boolean
    Public grip As Integer
    Const numseg = 4

    Public lens() As Single
    Public cols() As Color
    Public mpens() As Pen

    Public Const namel = "base humerus ulna hand grip"
    ''' <summary>
    ''' The grip length is not included.
    ''' </summary>
    Function len() As Single
        Return lens(0) + lens(1) + lens(2) + lens(3)
    End Function

    ''' <summary>
    ''' Pixels per length unit, derived from the side view's width.
    ''' </summary>
    Public arm2x As Double

    ''' <summary>
    ''' The five segments named by namel with the default lengths "3 4.75 4.75 5.75 1.0", each
    ''' with its colour, a pen for each joint curve, and the base at the origin.
    ''' </summary>
    Public Sub New()
        Dim names = namel.Split(" "c)
        lens = New Single() {3, 4.75, 4.75, 5.75, 1.0}
        cols = New Color() {Color.Red, Color.Green, Color.Blue, Color.DarkOrange, Color.Purple, Color.Gray}
        ReDim mpens(5)
        For i = 0 To 5
            mpens(i) = New Pen(cols(i))
        Next
        baseLoc = New xyzC(0, 0, 0, 0)
        initialAng = New Point(0, 0)
        ' Runs before the segments are built because their lengths are scaled by arm2x.
        updlength()
        segments = New List(Of segmentC)
        For i = 0 To 4
            segments.Add(New segmentC(i, 0, cols(i), names(i), lens(i) * arm2x))
        Next
        upd()
    End Sub

    ''' <summary>
    ''' Reads five lines "name min max" in degrees; the regex is greedy, so the last two tokens are
    ''' min and max.
    ''' </summary>
    Public Sub servos(ss As String)
        Dim ssa = split(ss, vbCrLF)
        Dim mn, mx As Single
        For i = 0 To 4
            Dim m = Regex.Match(ssa(i), "(.+) (.+) (.+)")
            srvmin(i) = vali(m.Groups(2).Value)
            srvmax(i) = vali(m.Groups(3).Value)


            mn = srvmin(i) / r2deg
            mx = srvmax(i) / r2deg
            mn = If(mn > Math.PI, mn - Math.PI * 2, mn)
            mx = If(mx > Math.PI, mx - Math.PI * 2, mx)
            ' For min 180 and max 0: mn = π stays, mx = 0, so the range is reversed, stored as 0
            ' to π and flipped in getints.
            srvrv(i) = mn > mx
            If srvrv(i) Then
                srvmn(i) = mx
                srvmx(i) = mn
            Else
                srvmn(i) = mn
                srvmx(i) = mx
            End If
        Next
    End Sub

    Sub updlength()
        ' With defaults, (200 - 10) / 18.25 / 2 ≈ 5.2, so the stretched arm spans just under half
        ' the side view.
        arm2x = (view(0).r.Width - 10) / len / 2
    End Sub

    Sub length(ss As String, ui As UIarm)
        Dim ll = ss.Split
        ' Anything but five whitespace-separated values is ignored.
        If ll.Length <> 5 Then Exit Sub
        For i = 0 To 4
            lens(i) = val(ll(i))
        Next

        updlength()
        For i = 0 To 4
            segments(i).len = lens(i) * arm2x
        Next
        armmod.upd()
        If ui IsNot Nothing Then ui.refr()
    End Sub

    ''' <summary>
    ''' Each joint is clamped into its range, normalised to 0..1 and flipped if reversed. Propeller
    ''' gives 900 + v·1200 at indices 0 to 4, overwriting the leading 1. Otherwise 50 + v·100 goes
    ''' at indices 1 to 5. So v = 0.5 gives 1500 or 100.
    ''' </summary>
    Function getints() As Integer()
        Dim r(5) As Integer
        r(0) = 1
        For i = 0 To 4
            Dim v As Double = segments(i).trnn()
            v = Math.Min(Math.Max(v, srvmn(i)), srvmx(i))
            v = (v - srvmn(i)) / (srvmx(i) - srvmn(i))
            If srvrv(i) Then v = 1 - v
            If d.name = "Propeller" Then
                If v >= 0 And v <= 1 Then r(i) = 900 + v * 1200
            Else
                If v >= 0 And v <= 1 Then r(i + 1) = 50 + v * 100
            End If
        Next
        Return r
    End Function

    Function tostr() As String
        Dim res As New List(Of String)
        For Each i In getints()
            res.Add(i)
        Next
        Return joinc(res, ",")
    End Function

    Sub reset()
        For i = 0 To 4
            segments(i).trn = 0.1
        Next
    End Sub

    ''' <summary>
    ''' Moves from the current joints to newv in getj units over msec, one step every 50 ms. With
    ''' msec 200, alpha goes 0, 0.25, 0.5, 0.75, 1, eased by the power 1.3. msec 0 makes one step at
    ''' alpha 1. Stops early when emulator.run turns False.
    ''' </summary>
    Sub sweep(msec As Integer, ParamArray newv() As Integer)
        Dim oldv = getj

        Dim v(5) As Integer
        Dim alpha As Double, beta As Double
        For i As Integer = 0 To msec \ 50
            alpha = If(msec = 0, 1, i / (msec / 50))
            Select Case alpha
                Case Is < 0.5
                    alpha = alpha ^ 1.3
                Case Else
                    alpha = (1 - alpha) ^ 1.3
                    alpha = 1 - alpha
            End Select
            beta = 1 - alpha
            Threading.Thread.Sleep(50)
            If Not emulator.run Then Exit Sub
            For k As Integer = 0 To 4
                v(k) = alpha * newv(k) + beta * oldv(k)
            Next
            setj(v)
        Next
        setj(newv)
    End Sub

    Public Function getj() As Integer()
        Dim v(4) As Integer, i As Integer

        For i = 0 To 4
            v(i) = armmod.segments(i).deg
        Next
        ' Grip degrees -179..181 become 0..100; degree 1 gives 50.
        v(4) = (v(4) + 179) / 3.6
        Return v
    End Function

    Public Sub setj(ParamArray v() As Integer)
        ' Inverse of getj's grip scale; it rewrites v(4) in the caller's array.
        v(4) = If(v(4) >= 100, 179, v(4) * 3.6 - 179)
        For i = 0 To 4
            armmod.segments(i).deg = v(i)
        Next
    End Sub

    Public Sub upd()
        ' Chains the segments: each starts at the previous segment's loc with the angle its upd
        ' returned.
        Dim fromloc = baseLoc, fromAng As PointF = initialAng
        For Each s In segments
            fromAng = s.upd(fromloc, fromAng)
            fromloc = s.loc
        Next
    End Sub

    Public Sub draw(g As Graphics)
        ' viewn 1 limits this to the side view; only the first four segments are drawn.
        For c = 0 To viewn - 1
            Dim orgpt = CType(view(c).p, PointF)
            For i = 0 To numseg - 1
                armmod.segments(i).draw(g, orgpt, c)
            Next
            g.DrawRectangle(Pens.Black, view(c).r)
            g.DrawString(view(c).s, timel.mfont, Brushes.Black, view(c).p.X - 10, view(c).r.Bottom - 20)
        Next
    End Sub
End Class

Public Class viewc
    Sub New(_s As String, _r As Rectangle)
        s = _s
        r = _r
        upd()
    End Sub
    Sub upd()
        p.X = r.X + r.Width / 2
        p.Y = r.Y + r.Height / 2
    End Sub
    Public r As Rectangle
    Public p As Point
    Public s As String
End Class

Public Class xyzC
    Public Sub New(_x As Single, _y As Single, _z As Single, _s As Single)
        x = _x : y = _y : z = _z : s = _s
    End Sub
    Public x, y, z, s As Single
End Class
