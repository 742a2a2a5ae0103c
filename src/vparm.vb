' Models a jointed arm, with a drag-to-pose editor for it and a yellow name label for an arm
' parameter. Each segmentC stores a turn angle and, in upd, works out its end point from the start
' point and angles handed on by the previous segment. That chaining drives both the on-screen
' positions and the drag logic. Drags either nudge one segment's angle until its end point lines
' up with the mouse, or solve segments 1 to 3 together through doinv. Segments share state through
' armmod (lens, segments, srvmn/srvmx, arm2x, upd) and view. NonFlickerPanel takes the place of an
' existing panel with a double-buffered copy, and gpArm shows a name parsed from its value string.
Imports System.Text.RegularExpressions
Imports vpwidget

Imports vplib

Public Class segmentC
'a segment of an arm model
    Public pL(1) As PointF ' display locations of endpoints
    Public startP As xyzC = New xyzC(0, 0, 0, 0) ' x y z r position from centre of servo
    Public startAng As New PointF ' starting angles above and sideways
    Public loc As xyzC = New xyzC(0, 0, 0, 0) ' location of end point
    Public len As Double ' dimension from servo centre to other end
    Public trn As Double ' relative turn of next segment
    Public col As System.Drawing.Pen
    Public name As String
    Public idx As Integer
    ''' <summary>
    ''' Get converts trnn from radians to degrees and passes it through inrange with bounds -179 and
    ''' 180. Set adds 360 first so negative degrees stay positive; for example 10 becomes 370°, or
    ''' 6.458 rad, which is above 2π and so becomes 0.1745 rad.
    ''' </summary>
    Public Property deg() As Integer ' position of segment
        Get
            Return inrange(trnn() * (180 / Math.PI), -179, 180)
        End Get
        Set(ByVal a As Integer)
            trn = (a + 360) / (180 / Math.PI)
            If trn > (Math.PI * 2) Then trn = trn - (Math.PI * 2)
        End Set
    End Property
    Private pivot As New Point
    Public Function trnn() As Double ' position centred on a sensible value
        ' Adding 1000π, which is 500 full turns, keeps the Mod operand positive for trn above
        ' -1000π, because VB Mod takes the sign of the dividend. For example, trn=-1 gives 5.283,
        ' which folds back to -1.
        Dim _a As Double = (trn + (Math.PI * 1000)) Mod (Math.PI * 2)
        Return If(_a > Math.PI, _a - (Math.PI * 2), _a)
    End Function
    Public Sub trncheck()
        ' Keeps trn inside this servo's limits, indexed by idx.
        trn = Math.Max(armmod.srvmn(idx), Math.Min(armmod.srvmx(idx), trn))
    End Sub
    ''' <summary>
    ''' Finds the wrist point by stepping back lens(3) along pitch pp from the target and removing
    ''' base height lens(0). It then solves the two-link angles, using lens(1) as the length of both
    ''' links.
    ''' </summary>
    Private Function doinv(ByVal x As Double, ByVal z As Double, ByVal pp As Double) As Boolean
        Dim a, b, c, d, e As Double
        a = (x - armmod.lens(3) * Math.Cos(pp)) / (2 * armmod.lens(1))
        b = (z - armmod.lens(0) + armmod.lens(3) * Math.Sin(pp)) / (2 * armmod.lens(1))
        ' If the wrist point is out of reach, a²+b² exceeds 1 and Sqrt gives NaN. NaN fails the
        ' range test below, so the function returns False.
        d = Math.Sqrt(1 / (a ^ 2 + b ^ 2) - 1)
        e = Math.Atan2(a - d * b, b + d * a)
        'uses second solution for d from the two possible ones!!!
        c = Math.Atan2(a + d * b, b - d * a)
        ' Atan2 results lie within ±π, so in practice this test rejects only NaN results.
        If e > -5 And e < 5 Then
            armmod.segments(1).trn = e
            armmod.segments(2).trn = c - e
            ' Segment 3's relative turn is chosen so the three turns add up to pp+π/2. This is the
            ' inverse of how drag builds pangle.
            armmod.segments(3).trn = pp - c + (Math.PI / 2)
            Return True
        End If
        Return False
    End Function
    Private Function measure(ByVal cp As xyzC, ByVal p As Point, ByVal m As Integer) As Single
        Dim da As Double
        'temporarily applying current modification to determine quality
        pivot.X = view(0).p.X + cp.s
        pivot.Y = view(0).p.Y - cp.z
        da = Math.Atan2(pivot.Y - p.Y, pivot.X - p.X)
        da = da - Math.Atan2(pivot.Y - pL(m).Y, pivot.X - pL(m).X)
        If da < -Math.PI Then
            da = da + Math.PI * 2
        End If
        If da > Math.PI Then
            da = da - Math.PI * 2
        End If
        da = Math.Abs(da)
        Return da
    End Function
    Private Function measureInv(ByVal p As Point, ByVal m As Integer) As Single
        ' Manhattan pixel distance from the mouse to this segment's displayed endpoint.
        Return Math.Abs(p.Y - pL(m).Y) + Math.Abs(p.X - pL(m).X)
    End Function
    Private Sub getxz(ByRef x As Double, ByRef z As Double, ByVal p As PointF, ByVal m As Integer)
        ' Turns a screen point in view m into arm units, flipping Y so that z grows upward.
        x = (p.X - view(m).p.X) / armmod.arm2x
        z = (view(m).p.Y - p.Y) / armmod.arm2x
    End Sub
    Public Sub drag(ByVal d As drags)
        Dim m As Integer = d.mode
        Dim da, db As Double ' last measure
        Dim j As Integer
        Dim go_reverse As Boolean
        If d.inv Then
            ' inverse kinematics
            Dim _x, _z, pangleoffset, pangle As Double
            ' The hand follows the mouse directly, keeping its current pitch. If that target can't
            ' be reached, the pitch is widened by 0.001 rad per step on both sides, up to about
            ' 0.151 rad, until a solution exists.
            If name = "hand" Then
                getxz(_x, _z, d.now, m)
                pangleoffset = 0
                pangle = startAng.Y + trn - Math.PI / 2
                If Not doinv(_x, _z, pangle) Then
                    For j = 0 To 150
                        pangleoffset = pangleoffset + 0.001
                        If doinv(_x, _z, pangle + pangleoffset) OrElse doinv(_x, _z, pangle - pangleoffset) Then Exit For
                    Next j
                End If
            Else
                ' For other segments, segment 3's end stays at its current screen position. Its
                ' pitch is then stepped in 0.001 rad increments, keeping the change that brings
                ' this segment's endpoint closer to the mouse.
                Dim s As segmentC = armmod.segments(3) ' spoofing about the end part
                getxz(_x, _z, s.pL(m), m)
                pangle = s.startAng.Y + s.trn
                pangle = pangle - Math.PI * 0.5
                Dim rr As Double
                rr = measureInv(d.now, m)
                For j = 0 To 150
                    pangle = pangle + 0.001
                    If doinv(_x, _z, pangle) Then
                        armmod.upd()
                        da = measureInv(d.now, m)
                    Else
                        ' A failed solve counts as worse than the last distance, so it triggers
                        ' the step back.
                        da = rr + 1
                    End If
                    If da > rr Then
                        pangle = pangle - 0.002
                        If Not doinv(_x, _z, pangle) Then Exit For
                        armmod.upd()
                        da = measureInv(d.now, m)
                        go_reverse = True
                    Else
                        ' Once any step has been worse, the loop stops at the next step that is
                        ' not worse. Otherwise it ends after 151 steps.
                        If go_reverse = True Then Exit For
                    End If
                    rr = da
                Next j
            End If
        ElseIf name = "base" Then
            ' Each 10 pixels of horizontal drag turns the base by 1 radian from its angle at
            ' mouse-down. Servo limits are not applied here.
            trn = d.starttrn + ((d.now.X - d.down.X) / 10)
        Else
            ' forward kinematics
            db = measure(startP, d.now, m)
            ' Same search as above, but using this segment's own angle in 0.01 rad steps (16 at
            ' most) and the angular measure. upd must run before each measure so the endpoint
            ' reflects the trial angle.
            For j = 0 To 15
                trn = trn + 0.01
                upd(startP, startAng) ' pretend we are doing it
                da = measure(startP, d.now, m)
                If da > db Then
                    trn = trn - 0.02
                    upd(startP, startAng) ' pretend we are doing it
                    da = measure(startP, d.now, m)
                    go_reverse = True
                Else
                    If go_reverse = True Then Exit For
                End If
                db = da
            Next j
            ' Make sure
            trncheck()
            ' Re-run after clamping so the stored location matches the angle that was kept.
            upd(startP, startAng)
        End If
    End Sub
    Public Sub draw(ByVal g As Graphics, ByRef p As PointF, ByVal m As Integer)
        g.DrawLine(col, p, pL(m))
        g.DrawRectangle(Pens.Black, pL(m).X - 5, pL(m).Y - 5, 10, 10)
        ' Returned by reference so the caller can draw the next segment from this endpoint.
        p = pL(m)
    End Sub
    Public Sub New(ByVal _idx As Integer, ByVal _ang As Double, ByVal _col As Color, ByVal _nam As String, ByVal _len As Double)
        idx = _idx
        trn = _ang
        col = New Pen(_col)
        name = _nam
        len = _len
        Dim i As Integer
        For i = 0 To 1
            pL(i) = New Point(0, 0)
        Next
    End Sub
    ''' <summary>
    ''' The base sets the yaw (ca.X) outright, while every other segment adds its turn to the pitch
    ''' (ca.Y). The returned angles feed the next segment's call. For example, len 10 with ca.Y=π/2
    ''' and ca.X=0 adds 10 to s and x, and 0 to y and z.
    ''' </summary>
    Public Function upd(ByVal cp As xyzC, ByVal ca As PointF) As PointF
        ' updates orientation following last point information and stores current orientation
        startP = cp
        startAng = ca
        If name = "base" Then
            ca.X = trn
        Else
            ca.Y = ca.Y + trn
        End If
        loc.s = cp.s + len * Math.Sin(ca.Y)
        loc.x = cp.x + len * Math.Cos(ca.X) * Math.Sin(ca.Y)
        loc.y = cp.y + len * Math.Sin(ca.X) * Math.Sin(ca.Y)
        loc.z = cp.z + len * Math.Cos(ca.Y)
        ' following is never moved
        pL(0).X = view(0).p.X + loc.s
        pL(0).Y = view(0).p.Y - loc.z
        Return ca
    End Function
End Class

Friend Class ptC
    Public x, y, z, rr As Single
    Public sv As Integer
    ''' <summary>
    ''' Stores four coordinates, which t writes out separated by spaces.
    ''' </summary>
    Public Sub upd(ByVal _x As Single, ByVal _y As Single, ByVal _z As Single, ByVal _r As Single)
        x = _x
        y = _y
        z = _z
        rr = _r
    End Sub
    Public Function t() As String
        Return String.Format("{0} {1} {2} {3}", x, y, z, rr)
    End Function
End Class

Public Class NonFlickerPanel
    Inherits Panel

    Public Sub New()
        ' These styles route all painting through a double buffer in WM_PAINT, which avoids
        ' flicker.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                 ControlStyles.OptimizedDoubleBuffer Or _
                  ControlStyles.UserPaint, True)
    End Sub
    Public Sub New(ByVal p As Panel)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
        ControlStyles.OptimizedDoubleBuffer Or _
         ControlStyles.UserPaint, True)
        Me.Location = p.Location
        Me.Size = p.Size
        Me.Anchor = p.Anchor
        Me.AutoScroll = p.AutoScroll
        Me.Dock = p.Dock
        Dim c As Control
        'move the existing children of p to this panel
        Dim scs As New List(Of Control)
        For Each c In p.Controls
            scs.Add(c)
        Next
        For Each c In scs
            p.Controls.Remove(c)
            Me.Controls.Add(c)
        Next
        Me.BackgroundImageLayout = p.BackgroundImageLayout
        ' p must already have a parent; this panel takes p's place in that parent.
        p.Parent.Controls.Add(Me)
        p.Parent.Controls.Remove(p)
    End Sub
End Class

Public Class gpArm
    Inherits visualParam
    Private c As Color = Color.Black
    Private nm As String

    Sub New()
        MyBase.New()
    End Sub
    Public Overrides Sub emulate()
        timel.doall(value)
    End Sub
    Public Overrides Function getcode(ByRef ll() As String) As String()
        ' Builds a fresh timec from value.
        Return New timec(10).getall(value) ' not the timeline that an open Arm Controller edits
    End Function
    Public Overrides Sub getcode(ByRef c2 As String, ByRef rval As String)
        rval = value
    End Sub
    Public Overrides Function liveEdit() As Boolean
        Return False
    End Function
    Public Overrides Function createMyForm() As hform
        Return New UIarm
    End Function
    Public Overrides Sub draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        g.FillRectangle(Brushes.Yellow, x, y, Math.Max(37, size.Width), 19)
        g.DrawString(nm, vplib.Globals.bfont, System.Drawing.Brushes.Black, x, y)
    End Sub
    Public Overrides Sub setvalue(ByVal newvalue As String)
        ' Expects text such as "frame=… length=… name=_X_ servo=… " including the trailing space.
        ' If it doesn't match, group 3 is empty, so nm becomes empty.
        Dim ma As Match = Regex.Match(newvalue, "frame=(.*) length=(.+) name=_(.+)_ servo=(.+) ")
        nm = ma.Groups(3).Value
        value = newvalue
    End Sub
    Public Overrides Sub measure()
        ' Keeps the same minimum width of 37 that draw uses.
        size.Width = Math.Max(37, extd.MeasureString(nm, vplib.Globals.bfont).Width)
        size.Height = 19
    End Sub
End Class
