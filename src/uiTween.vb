' Edits a set of tween curves, where each curve is a list of waypoints with X as time and Y as a
' value, smoothed into sampled spline points. tweenC holds one curve, its text form and its
' conversions between curve units and pixels, and tweenLC holds the curves for a list of variables
' plus a duration ms and turns them into comma lists of times and values through prep. The form
' edits mtl with the mouse: getmt picks the curve and band under the pointer, the mouse handlers
' add, drag and remove waypoints, and Paint reparses and redraws the curves. mtl must hold at
' least one curve before load runs. With indepC checked each variable gets its own 100-pixel band;
' unchecked, one curve's X and Y drive two variables, and toggling the box splits or merges the
' curves.
Imports System.Text.RegularExpressions
Imports vpwidget

Public Class uiTween

    Implements vpwidget.hform
    ''' <summary>
    ''' One curve: waypt are the editable control points, splpt the points parse derives from them,
    ''' and mx is the value shown at the top of the drawing band.
    ''' </summary>
    Public Class tweenC
        Public waypt As List(Of Point) = New List(Of Point)
        ''' <summary>
        ''' Stays Nothing until parse runs with three or more waypoints; draw, getall and prep all
        ''' read it.
        ''' </summary>
        Public splpt As Point()
        Public mn As Int32 = 0
        Public mx As Int32 = 100
        ''' <summary>
        ''' Divisor of both Y conversions; it is recomputed only in the waytxt setter, from mx - mn
        ''' through inrange.
        ''' </summary>
        Private rang As Int32 = 100
        ''' <summary>
        ''' Text form "mn..mx x,y x,y ...", for example "0..100 0,10 500,80" gives mn 0, mx 100 and
        ''' two waypoints.
        ''' </summary>
        Public Property waytxt As String
            Get
                Dim tx As List(Of String) = New List(Of String)
                tx.Add(String.Format("{0}..{1}", mn, mx))
                For Each p In waypt
                    tx.Add(String.Format("{0},{1}", p.X, p.Y))
                Next
                Return joinc(tx, " ")
            End Get
            Set(value As String)
                waypt.Clear()
                Dim mch As Match = Nothing
                For Each c As String In value.Split(" "c)
                    ' mch is set on the first token, so only that token is tried as a range; if it
                    ' is not one, it is read as a point like the rest.
                    If mch Is Nothing Then
                        mch = Regex.Match(c, "(.+)\.\.(.+)")
                        If mch.Success Then
                            Me.mn = vali(mch.Groups(1).Value)
                            Me.mx = vali(mch.Groups(2).Value)
                            Continue For
                        End If
                    End If
                    ' Each point token must contain a comma, or ElementAt(1) throws.
                    With c.Split(","c)
                        Dim x As Int32 = vali(.ElementAt(0))
                        Dim y As Int32 = vali(.ElementAt(1))
                        Me.waypt.Add(New Point(x, y))
                    End With
                Next
                rang = inrange(1, mx - mn, 100000)
            End Set
        End Property

        Private p As Point
        Public Sub parse(ms As Int32)
            ' With fewer than three waypoints splpt keeps its previous value.
            If waypt.Count < 3 Then Return
            Dim spl As List(Of Point) = New List(Of Point)
            Dim p0 As Point
            Dim p1 As Point
            Dim p2 As Point
            Dim p3 As Point
            ' One Catmull-Rom segment runs from p1 to p2 for each pair of neighbouring waypoints,
            ' with p0 and p3 as outer control points.
            For a As Int32 = 0 To waypt.Count - 2
                ' Case 0 is tested first, so with three waypoints segment 0 takes the first branch
                ' and segment 1 the last. The end segments repeat their endpoint as the missing
                ' outer control point.
                Select Case a
                    Case 0
                        p0 = waypt(0)
                        p1 = waypt(0)
                        p2 = waypt(1)
                        p3 = waypt(2)
                    Case waypt.Count - 2
                        p0 = waypt(a - 1)
                        p1 = waypt(a)
                        p2 = waypt(a + 1)
                        p3 = waypt(a + 1)
                    Case Else
                        p0 = waypt(a - 1)
                        p1 = waypt(a)
                        p2 = waypt(a + 1)
                        p3 = waypt(a + 2)
                End Select

                Dim t As Double = 0
                ' t advances by 0.2 until it exceeds 0.8, so t = 1 is never sampled; each
                ' segment's end arrives as the next segment's t = 0 sample, and the final end is
                ' appended after the loop.
                Do
                    Dim t2 As Double = t * t
                    Dim t3 As Double = t2 * t
                    Dim x = 0.5 * ((2 * p1.X) + (-p0.X + p2.X) * t + (2 * p0.X - 5 * p1.X + 4 * p2.X - p3.X) * t2 + (-p0.X + 3 * p1.X - 3 * p2.X + p3.X) * t3)
                    Dim y = 0.5 * ((2 * p1.Y) + (-p0.Y + p2.Y) * t + (2 * p0.Y - 5 * p1.Y + 4 * p2.Y - p3.Y) * t2 + (-p0.Y + 3 * p1.Y - 3 * p2.Y + p3.Y) * t3)
                    spl.Add(New Point(CInt(x), CInt(y)))
                    t += 0.2
                Loop Until t > 0.8
                ' Drops each interior point lying within 1 unit of the straight line through its
                ' neighbours: (0,0),(5,5),(10,10) gives h = 0.5 and f = 5, so (5,5) is removed.
                ' The scan restarts at 1 on every segment and covers all points gathered so far.
                Dim b As Int32 = 1
                Do While b + 1 < spl.Count
                    ' Dividing two integers with "/" gives a Double, so equal X values yield NaN
                    ' or infinity here rather than an exception.
                    Dim h As Double = (spl(b).X - spl(b - 1).X) / (spl(b + 1).X - spl(b - 1).X)
                    Dim f As Double = (spl(b + 1).Y - spl(b - 1).Y)
                    f = (spl(b - 1).Y + h * f)
                    If Math.Abs(f - spl(b).Y) < 1 Or spl(b).X = spl(b + 1).X Then
                        spl.RemoveAt(b)
                    Else
                        b += 1
                    End If
                Loop
            Next
            ' p3 now holds the last waypoint, closing the curve exactly on it.
            spl.Add(New Point(p3.X, p3.Y))
            splpt = spl.ToArray
        End Sub

        ''' <summary>
        ''' Pixel to time: x = 200, wid = 400, rangx = 1000 gives 500, and xtoScreen maps 500 back
        ''' to 200. Integer division truncates.
        ''' </summary>
        Public Function screenTox(x As Int32, bs As Int32, wid As Int32, rangx As Int32) As Int32
            Return (x - bs) * rangx \ wid
        End Function
        Public Function xtoScreen(x As Int32, bs As Int32, wd As Int32, rangx As Int32) As Int32
            Return x * wd \ rangx + bs
        End Function
        ''' <summary>
        ''' Pixel to value, measured down from mx: mx = 100, rang = 100, hgt = 100 and y = 25 above
        ''' bs give 75. YtoScreen inverts it.
        ''' </summary>
        Public Function screenToY(y As Int32, bs As Int32, hgt As Int32) As Int32
            Return mx - ((y - bs) * rang \ hgt)
        End Function
        Public Function YtoScreen(y As Int32, bs As Int32, wd As Int32) As Int32
            Return ((mx - y) * wd \ rang) + bs
        End Function

        ''' <summary>
        ''' smal draws a 40 by 20 thumbnail through the raw waypoints. Otherwise each waypoint gets
        ''' a 5-pixel square at its top-left corner and the spline is drawn, so parse must have
        ''' filled splpt first.
        ''' </summary>
        Public Sub draw(g As Graphics, x As Int32, y As Int32, smal As Boolean, col As Pen, wid As Int32, hgt As Int32, rangx As Int32)
            With g
                If smal Then
                    Dim str(0 To Me.waypt.Count - 1) As Point
                    Dim a As Int32
                    For Each pt As Point In Me.waypt
                        str(a).X = xtoScreen(pt.X, x, 40, rangx)
                        str(a).Y = YtoScreen(pt.Y, y, 20)
                        a += 1
                    Next
                    .DrawLines(col, str)
                Else
                    For Each pt As Point In Me.waypt
                        .FillRectangle(Brushes.Black, xtoScreen(pt.X, x, wid, rangx), YtoScreen(pt.Y, y, hgt), 5, 5)
                    Next

                    Dim sc(0 To Me.splpt.Length - 1) As Point
                    Dim a As Int32
                    For Each p In Me.splpt
                        sc(a).X = xtoScreen(p.X, x, wid, rangx)
                        sc(a).Y = YtoScreen(p.Y, y, hgt)
                        a += 1
                    Next
                    .DrawLines(col, sc)
                End If
            End With
        End Sub
        ''' <summary>
        ''' One "x,y" line per spline point, shown in TextBox2.
        ''' </summary>
        Public Function getall() As String
            Dim ss(0 To Me.splpt.Length - 1) As String
            For a As Int32 = 0 To Me.splpt.Length - 1
                ss(a) = splpt(a).X & "," & splpt(a).Y
            Next
            Return joind(ss, vpwidget.globals.vbCrLF)
        End Function

        ''' <summary>
        ''' Hit test by Manhattan pixel distance under 10. X is measured from a base of 0, Y from
        ''' the band top y.
        ''' </summary>
        Public Function touch(p1 As Point, pL As Point, wid As Int32, hgt As Int32, y As Int32, rangx As Int32) As Boolean
            Return Math.Abs(xtoScreen(p1.X, 0, wid, rangx) - pL.X) + Math.Abs(YtoScreen(p1.Y, y, hgt) - pL.Y) < 10
        End Function
    End Class

    ''' <summary>
    ''' The curves for one set of variables, where vars(n) names curve i(n), plus the duration ms
    ''' and dep, which is the "!" flag of the text form.
    ''' </summary>
    Public Class tweenLC
        Shared idn As Int32
        Public Shared col() As Pen = {Pens.Blue, Pens.Red, Pens.Green, Pens.Purple}
        Public i As List(Of tweenC) = New List(Of tweenC)
        Public vars As String()
        Public dep As Boolean
        ''' <summary>
        ''' Field initializers run before the constructor body, so the first instance gets id 0 and
        ''' idn then becomes 1.
        ''' </summary>
        Public id As Int32 = idn
        Public ms As Int32 = 1000

        Sub New()
            idn += 1
        End Sub

        ''' <summary>
        ''' Merges the sample times of all curves into one sorted, de-duplicated "_time" list. Each
        ''' entry of vars then gets one value per time. vars(n) pairs with i(n), and vars must not
        ''' be longer than i (when dependent, two vars share i(0)). Returns the number of time steps
        ''' minus one, or 0 on any failure. If it fails after the Clear, k is left partly filled.
        ''' </summary>
        Public Function prep(ByRef k As Dictionary(Of String, String)) As Int32
            Try
                Dim tl As List(Of Int32) = New List(Of Int32)
                Dim stat As String = "getting list of all times"
                For Each t As tweenC In i
                    t.parse(Me.ms)
                    For Each p As Point In t.splpt
                        tl.Add(p.X)
                    Next
                Next
                tl.Sort()
                stat = "remove duplicate times"
                Dim sl As List(Of String) = New List(Of String)
                Dim g As Int32 = 0
                ' tl is sorted, so duplicates sit next to each other and comparing with the last
                ' kept value removes them: 0,0,250,500,500 keeps 0,250,500.
                Dim lv As Int32 = -1
                Do While g < tl.Count
                    If tl(g) = lv Then
                        tl.RemoveAt(g)
                    Else
                        lv = tl(g)
                        g += 1
                        ' The 80000L factor makes the product a Long, so large times do not
                        ' overflow Int32. Only the "_time" entry is scaled; tl keeps the raw
                        ' times.
                        sl.Add(CStr(lv * 80000L))
                    End If
                Loop
                k.Clear()
                k.Add("_time", joinc(sl, ","))
                Dim gp As Int32 = 0
                ' Dependent ("!"): the one x/y path serves both variables; the first takes its X
                ' (the time axis), the second its Y.
                Dim tw As List(Of tweenC) = i
                If dep Then
                    Dim tx As New tweenC
                    tx.splpt = i(0).splpt.Select(Function(q) New Point(q.X, q.X)).ToArray
                    tw = New List(Of tweenC) From {tx, i(0)}
                End If
                ' Walks cursor a along the curve's spline points in step with the sorted times,
                ' producing one value per time.
                For Each c As String In vars
                    Dim t As tweenC = tw(gp)
                    sl.Clear()
                    Dim a As Int32 = 0
                    Dim lp As Int32
                    stat = "adding for " & c
                    ' mn here is the curve's last time, not its value minimum.
                    Dim mn As Int32 = t.splpt(t.splpt.Length - 1).X
                    For lp = 0 To tl.Count - 1
                        If t.splpt(a).X = tl(lp) Then
                            sl.Add(CStr(t.splpt(a).Y))
                            If a + 1 < t.splpt.Length Then
                                a += 1
                            End If
                        Else
                            ' Past the curve's end, the last value is held.
                            If tl(lp) >= mn Then
                                sl.Add(CStr(t.splpt(t.splpt.Length - 1).Y))
                            Else
                                Try
                                    ' Moves a back or forward until splpt(a).X <= time < splpt(a +
                                    ' 1).X, as far as the array allows.
                                    Do While tl(lp) < t.splpt(a).X And a > 0
                                        a -= 1
                                    Loop
                                    Do While tl(lp) > t.splpt(a + 1).X And a + 2 < t.splpt.Length
                                        a += 1
                                    Loop

                                    ' Linear interpolation: between (100,20) and (200,60), time
                                    ' 150 gives p = 0.5 and the value 40.
                                    Dim dx As Int32 = t.splpt(a + 1).X - t.splpt(a).X
                                    Dim dy As Int32 = t.splpt(a + 1).Y - t.splpt(a).Y
                                    Dim p As Double = (tl(lp) - t.splpt(a).X) / dx
                                    sl.Add(CStr(CInt(t.splpt(a).Y + p * dy)))
                                Catch ex As Exception
                                    ex = ex
                                    sl.Add(CStr(t.splpt(a).Y))
                                End Try
                            End If
                        End If
                    Next
                    k(c) = joinc(sl, ",")
                    gp += 1
                    t = Nothing
                Next

                ' The count of distinct times minus one: three times give 2.
                Return tl.Count - 1

            Catch ex As Exception
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Index of the last spline point of the first curve. parse must have run.
        ''' </summary>
        Public Function getstate() As Int32
            Return i(0).splpt.Length - 1
        End Function

        ''' <summary>
        ''' Raw spline times of the first curve, without the 80000 scaling that prep applies.
        ''' </summary>
        Public Function gettimes() As String
            Dim sl As List(Of String) = New List(Of String)
            For Each p As Point In i(0).splpt
                sl.Add(CStr(p.X))
            Next
            Return joinc(sl, ",")
        End Function

        ''' <summary>
        ''' s must be one of vars; otherwise IndexOf gives -1 and Item throws.
        ''' </summary>
        Public Function getcon(ByVal s As String) As String
            Dim v As Int32 = Array.IndexOf(vars, s)
            Dim sl As List(Of String) = New List(Of String)
            For Each p As Point In i.Item(v).splpt
                sl.Add(CStr(p.Y))
            Next
            Return joinc(sl, ",")
        End Function

        ''' <summary>
        ''' Text form "[!]+ms;curve;curve", for example "!+1000;0..100 0,0 500,50".
        ''' </summary>
        Public Property waytxt As String

            Get
                Dim u As List(Of String) = New List(Of String)
                u.Add(String.Format("+{0}", ms))
                For Each t As tweenC In i
                    u.Add(t.waytxt)
                Next
                Return If(dep, "!", "") & joinc(u, ";")
            End Get
            Set(value As String)
                i.Clear()
                dep = value.StartsWith("!")
                If dep Then value = value.Substring(1)
                Dim t As tweenC
                For Each p As String In value.Split(";"c)
                    ' A "+" segment sets ms wherever it appears; every other segment becomes the
                    ' next curve in order.
                    If p.StartsWith("+") Then
                        Me.ms = vali(p.Substring(1))
                    Else
                        t = New tweenC
                        t.waytxt = p
                        i.Add(t)
                    End If
                Next
            End Set
        End Property
    End Class

    ''' <summary>
    ''' mt is the curve under edit; yf and mht are the top and height in pixels of its band; dragp
    ''' is the index of the waypoint being dragged, or -1.
    ''' </summary>
    Public mt As tweenC
    Public mtl As tweenLC
    Dim p As Point
    Dim n As Int32
    Dim yf As Int32
    Dim mht As Int32
    Dim dragp As Int32 = -1
    Dim scl As Int32 = 100

    Public Event hclose() Implements vpwidget.hform.hclose

    ''' <summary>
    ''' Raises hclose after the base Close, so listeners see the form already closed.
    ''' </summary>
    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    ''' <summary>
    ''' Selects the first curve as the editing target before any mouse input.
    ''' </summary>
    Public Sub load() Implements vpwidget.hform.load
        getmt(0)
    End Sub

    ''' <summary>
    ''' Removes the waypoint under the pointer, but only while at least four remain, so parse still
    ''' has three.
    ''' </summary>
    Private Sub pic_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles pic.MouseDoubleClick
        If getmt(e.Y) Then Return
        If mt.waypt.Count < 4 Then Return
        For n = 0 To mt.waypt.Count - 1
            If mt.touch(mt.waypt(n), e.Location, pic.Width, mht, yf, mtl.ms) Then
                mt.waypt.RemoveAt(n)
                pic.Refresh()
                Return
            End If
        Next
    End Sub
    ''' <summary>
    ''' Pressing on a waypoint starts a drag of it. Elsewhere, a new waypoint is inserted at the
    ''' pointer and dragged.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles pic.MouseDown
        If getmt(e.Y) Then Return
        For n = 0 To mt.waypt.Count - 1
            If mt.touch(mt.waypt(n), e.Location, pic.Width, mht, yf, mtl.ms) Then
                dragp = n
                Return
            End If
        Next
        Dim xv As Int32 = mt.screenTox(e.X, 0, pic.Width, mtl.ms)
        Dim yv As Int32 = mt.screenToY(e.Y, yf, mht)
        ' Finds the first waypoint later than the click; if none is later, the For loop leaves n
        ' at Count and the point is appended. With times 0, 500, 1000, a click at 700 gives n = 2.
        For n = 0 To mt.waypt.Count - 1
            If xv < mt.waypt(n).X Then Exit For
        Next
        mt.waypt.Insert(n, New Point(xv, yv))
        dragp = n
        pic.Refresh()

    End Sub
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles pic.MouseUp
        dragp = -1
        pic.Refresh()
    End Sub
    Private Sub PictureBox1_MouseLeave(sender As Object, e As EventArgs) Handles pic.MouseLeave
        dragp = -1
        pic.Refresh()
    End Sub
    ''' <summary>
    ''' Returns True when the pointer is below the last band, and the handlers then ignore it. In
    ''' band mode, y = 250 selects curve 2 with yf = 200.
    ''' </summary>
    Private Function getmt(y As Int32) As Boolean
        If indepC.Checked = False Then
            mt = mtl.i(0)
            yf = 0
            mht = Me.pic.Height
            Return False
        End If
        Dim f As Int32 = y \ 100
        mht = 100
        If f >= mtl.i.Count Then Return True
        yf = f * 100
        mt = mtl.i(f)
        Return False
    End Function

    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles pic.MouseMove
        If dragp = -1 Then Return
        ' The pointer is clamped to the picture width and the current band. The waypoint keeps its
        ' index in the list.
        mt.waypt(dragp) = New Point(mt.screenTox(inrange(e.X, 0, pic.Width - 5), 0, pic.Width, mtl.ms), mt.screenToY(inrange(e.Y, yf, yf + mht), yf, mht))
        pic.Refresh()
    End Sub

    ''' <summary>
    ''' Every paint reparses the curves, so edits show at once. In band mode, mht comes from the
    ''' last getmt call.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles pic.Paint
        Dim g As Graphics = e.Graphics
        Dim t As tweenC
        Dim ht As Int32
        If indepC.Checked Then
            For y As Int32 = 1 To 3
                g.DrawLine(Pens.Gray, 0, y * 100, pic.Width, y * 100)
            Next
            Dim f As Int32 = 0
            For Each t In mtl.i
                g.DrawString(mtl.vars(f), vplib.Globals.bfont, Brushes.Black, 0, ht)
                t.parse(mtl.ms)
                t.draw(g, 0, ht, False, tweenLC.col(f), pic.Width, mht, mtl.ms)
                f += 1
                ht += 100
            Next
        Else
            t = mtl.i(0)
            t.parse(mtl.ms)
            t.draw(g, 0, ht, False, Pens.Black, pic.Width, pic.Height, mtl.ms)
        End If
        ' Shows the spline points of mt, the current curve.
        TextBox2.Text = mt.getall()
    End Sub


    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Tag must hold a gpTween, and the cast throws otherwise. The "!" comes from the check box
        ' alone, so waytxt must not add its own.
        mtl.dep = False
        CType(Me.Tag, gpTween).newvalue(If(indepC.Checked, "", "!") & mtl.waytxt)
        close()
    End Sub
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        close()
    End Sub

    ''' <summary>
    ''' Text form "name:mn..mx", separated by spaces. Names pair with curves by position in vars,
    ''' and unknown names are ignored.
    ''' </summary>
    Public Property range As String
        Get
            Dim tl As List(Of String) = New List(Of String)
            Dim lp As Int32 = 0
            For Each t As tweenC In mtl.i
                tl.Add(String.Format("{0}:{1}..{2}", mtl.vars(lp), t.mn, t.mx))
                lp += 1
            Next
            Return joinc(tl, " ")
        End Get
        Set(value As String)
            For Each itm As String In value.Split(CChar(" "))
                Dim mch As Match = Regex.Match(itm, "(.+):(.+)\.\.(.+)")
                If mch.Success Then
                    Dim lp As Int32 = 0
                    For Each t As tweenC In mtl.i
                        If mtl.vars(lp) = mch.Groups(1).Value Then
                            t.mn = vali(mch.Groups(2).Value)
                            t.mx = vali(mch.Groups(3).Value)
                            ' Writing the text back makes the scale follow the new range.
                            t.waytxt = t.waytxt
                        End If
                        lp += 1
                    Next
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Checking splits the single curve into two time curves, and unchecking merges two back into
    ''' one.
    ''' </summary>
    Private Sub indepC_CheckedChanged(sender As Object, e As EventArgs) Handles indepC.CheckedChanged
        If indepC.Tag Is Nothing Then Return
        Dim pl As List(Of Point) = New List(Of Point)
        If indepC.Checked Then
            Dim wp As List(Of Point) = mtl.i(0).waypt
            pl.AddRange(wp)
            wp.Clear()
            Dim t As New tweenC
            mtl.i.Add(t)
            Dim twp As List(Of Point) = t.waypt
            Dim tt As Int32 = 0
            Dim p As Point
            ' Waypoints are spaced 5 time units apart: (10,40),(30,20) become (0,10),(5,30) in
            ' curve 0 and (0,40),(5,20) in curve 1. wp is curve 0's own list, so it is refilled in
            ' place.
            For Each p In pl
                wp.Add(New Point(tt, p.X))
                twp.Add(New Point(tt, p.Y))
                tt += 5
            Next
        Else
            Dim j As Int32 = 0
            Dim k As Int32 = 0
            Dim w1 As List(Of Point) = mtl.i(0).waypt
            Dim w2 As List(Of Point) = mtl.i(1).waypt
            ' Merge walk by time: the side with the earlier waypoint advances, or both on equal
            ' times, and each step yields the point (curve 0 value, curve 1 value). It stops once
            ' either list runs out, so any remaining waypoints of the other list are left out.
            Do
                Dim p1 As Int32 = w1(j).X
                Dim p2 As Int32 = w2(k).X
                If p1 = p2 Then
                    pl.Add(New Point(w1(j).Y, w2(k).Y))
                    j += 1
                    k += 1
                ElseIf p1 < p2 Then
                    pl.Add(New Point(w1(j).Y, w2(k).Y))
                    j += 1
                ElseIf p1 > p2 Then
                    pl.Add(New Point(w1(j).Y, w2(k).Y))
                    k += 1
                End If
                If j >= w1.Count Or k >= w2.Count Then Exit Do
            Loop
            mtl.i.RemoveAt(1)
            mtl.i(0).waypt = pl
        End If
        getmt(0)
        pic.Refresh()
    End Sub
    Private Sub rngT_TextChanged(sender As Object, e As EventArgs) Handles rngT.TextChanged
        Me.range = rngT.Text
    End Sub
    Private Sub mst_TextChanged(sender As Object, e As EventArgs) Handles mst.TextChanged
        ' Passes the typed duration through inrange with bounds 1 and 50000.
        mtl.ms = inrange(vali(mst.Text), 1, 50000)
    End Sub
    ''' <summary>
    ''' Required by hform; the form does nothing on focus.
    ''' </summary>
    Public Sub focus() Implements vpwidget.hform.focus

    End Sub
End Class
