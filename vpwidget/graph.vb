Namespace vpwidget
    ''' <summary>
    ''' A scope / logic-analyser graph of live channels. Its config: view (the channels, each
    ''' "name(min=..,max=..)"), timescale.
    ''' </summary>
    Public Class graphV
        Public plots As New List(Of wc)
        Public timescale As Double = 1.0
        Public myd As compilerC
        Public grmode As Integer
        Public nextAutoScale As Date
        Public tr As New U_graphTrace
        Public selch As Integer
        Friend view As New List(Of String)
        Friend mins As New Dictionary(Of String, Double)
        Friend maxs As New Dictionary(Of String, Double)
        Friend hist As New Dictionary(Of String, List(Of Double))
        Friend Const histlen As Integer = 200
        ' the pins shown of a channel of pin states, "io(bits=[0clk,3])": pin number and name
        Friend bits As New Dictionary(Of String, List(Of KeyValuePair(Of Integer, String)))

        Public Sub New()
            tr.g = Me
            extd.allgraphs.Add(Me)
        End Sub

        ''' <summary>
        ''' Takes the view and the time scale from a parsed config.
        ''' </summary>
        Public Sub _frcfg(ByVal cfg As Dictionary(Of String, String))
            If cfg Is Nothing Then Return
            Dim c As New U_cfg
            If cfg.ContainsKey("view") Then
                view.Clear() : mins.Clear() : maxs.Clear() : fixedscale.Clear() : bits.Clear() : autos.Clear()
                For Each x As String In c.splitparens(c.stripBracket(cfg("view")))
                    Dim n As String = ""
                    Dim dd = c.parsenamedetail(x, n)
                    If n = "" Then Continue For
                    view.Add(n)
                    If dd.ContainsKey("min") Then mins(n) = pval(dd("min"))
                    If dd.ContainsKey("max") Then maxs(n) = pval(dd("max"))
                    If dd.ContainsKey("min") Or dd.ContainsKey("max") Then fixedscale.Add(n)
                    If dd.ContainsKey("bits") Then
                        Dim bl As New List(Of KeyValuePair(Of Integer, String))
                        For Each b As String In c.unparens(dd("bits"))
                            Dim m = System.Text.RegularExpressions.Regex.Match(b, "(\d+)(.*)")
                            If m.Success Then bl.Add(New KeyValuePair(Of Integer, String)(vali(m.Groups(1).Value), m.Groups(2).Value))
                        Next
                        bits(n) = bl
                    End If
                Next
            End If
            If cfg.ContainsKey("timescale") Then timescale = timeof(cfg("timescale"))
        End Sub

        ''' <summary>
        ''' "10ms" etc. in seconds.
        ''' </summary>
        Private Shared Function timeof(ByVal s As String) As Double
            Dim m = System.Text.RegularExpressions.Regex.Match(s, "^([\d\.]+)\s*(us|ms|s|m)?$")
            If Not m.Success Then Return 1.0
            Dim v As Double = pval(m.Groups(1).Value)
            Select Case m.Groups(2).Value
                Case "us" : Return v / 1000000.0
                Case "ms" : Return v / 1000.0
                Case "m" : Return v * 60
                Case Else : Return v
            End Select
        End Function

        ''' <summary>
        ''' Adds the current value of every viewed channel of myd to its history.
        ''' </summary>
        Public Sub initLoop()
            If myd Is Nothing Then Return
            Dim names As List(Of String) = view
            If names.Count = 0 Then names = myd.dat.ch.Select(Function(c) c.name).ToList
            For Each n As String In names
                Dim c As extch = myd.dat.lookup(n, False)
                If c Is Nothing Then Continue For
                If Not hist.ContainsKey(n) Then hist(n) = New List(Of Double)
                Dim l = hist(n)
                l.Add(c.getdbl)
                If l.Count > histlen Then l.RemoveRange(0, l.Count - histlen)
            Next
        End Sub

        ''' <summary>
        ''' Autoscales the channels that have no fixed min/max from their history.
        ''' </summary>
        Public Sub doStats()
            For Each kv In hist
                If kv.Value.Count = 0 Then Continue For
                If fixedscale.Contains(kv.Key) Then Continue For
                autos(kv.Key) = New Double() {kv.Value.Min, kv.Value.Max}
            Next
        End Sub
        Friend fixedscale As New HashSet(Of String)
        Friend autos As New Dictionary(Of String, Double())

        ''' <summary>
        ''' Sets the next autoscale time; True when a scale changed.
        ''' </summary>
        Public Function doPrettify() As Boolean
            Dim ch As Boolean = False
            For Each kv In autos
                If Not mins.ContainsKey(kv.Key) OrElse Not maxs.ContainsKey(kv.Key) OrElse mins(kv.Key) <> kv.Value(0) OrElse maxs(kv.Key) <> kv.Value(1) Then
                    mins(kv.Key) = kv.Value(0) : maxs(kv.Key) = kv.Value(1) : ch = True
                End If
            Next
            nextAutoScale = Now.AddSeconds(Math.Max(1, extd.autoscaledelay))
            Return ch
        End Function

        ''' <summary>
        ''' Clears the histories at the start of a run.
        ''' </summary>
        Public Sub autoinit()
            hist.Clear()
            autos.Clear()
            nextAutoScale = Now
        End Sub

        ''' <summary>
        ''' Draws the histories in r.
        ''' </summary>
        Friend Sub paint(ByVal g As Graphics, ByVal r As Rectangle, ByVal f As Font)
            Dim pl As Pen() = {Pens.Blue, Pens.Red, Pens.Green, Pens.Magenta, Pens.Orange}
            Dim i As Integer = 0
            Dim ln As List(Of KeyValuePair(Of String, Integer)) = lanes()
            If ln.Count > 0 Then
                ' a logic analyser: one trace a pin, high at the top of its lane; the time scale
                ' below them
                Dim h As Single = Math.Max(1, r.Height - f.Height * 2) / ln.Count
                g.DrawString(String.Format("{0}s/div", timescale), f, Brushes.Gray, r.X, r.Bottom - f.Height * 2)
                For j As Integer = 0 To ln.Count - 1
                    Dim l = hist(ln(j).Key)
                    If l.Count < 2 Then Continue For
                    Dim pts As New List(Of PointF)
                    For k As Integer = 0 To l.Count - 1
                        Dim x As Single = r.X + CSng(r.Width * k / (histlen - 1))
                        Dim hi As Boolean = ((CLng(l(k)) >> ln(j).Value) And 1L) = 1L
                        Dim y As Single = r.Y + j * h + If(hi, 2, h - 2)
                        If pts.Count > 0 AndAlso pts(pts.Count - 1).Y <> y Then pts.Add(New PointF(x, pts(pts.Count - 1).Y))
                        pts.Add(New PointF(x, y))
                    Next
                    g.DrawLines(pl(j Mod pl.Length), pts.ToArray)
                Next
                Return
            End If
            For Each kv In hist
                Dim l = kv.Value
                If l.Count < 2 Then i += 1 : Continue For
                Dim mn As Double = If(mins.ContainsKey(kv.Key), mins(kv.Key), l.Min)
                Dim mx As Double = If(maxs.ContainsKey(kv.Key), maxs(kv.Key), l.Max)
                ' a constant is drawn half way up
                If mx <= mn Then mn -= 1 : mx += 1
                Dim pts As New List(Of PointF)
                For j As Integer = 0 To l.Count - 1
                    Dim x As Single = r.X + CSng(r.Width * j / (histlen - 1))
                    Dim y As Single = r.Bottom - CSng((Math.Max(mn, Math.Min(mx, l(j))) - mn) / (mx - mn) * r.Height)
                    pts.Add(New PointF(x, y))
                Next
                g.DrawLines(pl(i Mod pl.Length), pts.ToArray)
                i += 1
            Next
        End Sub

        ''' <summary>
        ''' The pins shown, each as its channel (with a history) and pin number.
        ''' </summary>
        Friend Function lanes() As List(Of KeyValuePair(Of String, Integer))
            Dim r As New List(Of KeyValuePair(Of String, Integer))
            For Each kv In bits
                If Not hist.ContainsKey(kv.Key) Then Continue For
                For Each b In kv.Value
                    r.Add(New KeyValuePair(Of String, Integer)(kv.Key, b.Key))
                Next
            Next
            Return r
        End Function

        ''' <summary>
        ''' The name of pin p of channel n: its given name, else its number.
        ''' </summary>
        Friend Function pinname(ByVal n As String, ByVal p As Integer) As String
            For Each b In bits(n)
                If b.Key = p AndAlso b.Value > "" Then Return b.Value
            Next
            Return p.ToString
        End Function
    End Class

    ''' <summary>
    ''' The legend of a graph's channels.
    ''' </summary>
    Public Class U_graphTrace
        Friend g As graphV

        Public Sub legendLSA(ByVal gr As Graphics, ByVal f As Font, ByVal r As Rectangle, ByVal selch As Integer)
            If g Is Nothing Then Return
            Dim ln = g.lanes()
            If ln.Count > 0 Then
                Dim hl As Single = r.Height / ln.Count
                For i As Integer = 0 To ln.Count - 1
                    gr.DrawString(g.pinname(ln(i).Key, ln(i).Value), f, If(i = selch, Brushes.Red, Brushes.Black), r.X, r.Y + i * hl)
                Next
                Return
            End If
            Dim names = g.hist.Keys.ToList
            If names.Count = 0 Then Return
            Dim h As Single = r.Height / names.Count
            For i As Integer = 0 To names.Count - 1
                gr.DrawString(names(i), f, If(i = selch, Brushes.Red, Brushes.Black), r.X, r.Y + i * h)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The widget that shows a graph.
    ''' </summary>
    Public Class wc
        Public mygraph As graphV
        Public fontP As Font = SystemFonts.DefaultFont
        Public br As Brush = Brushes.Black
        Public bounds As New Rectangle(0, 0, 200, 100)

        ''' <summary>
        ''' Draws the graph with its frame: the present state of the pins of its channels (a pin
        ''' is a box, filled when high).
        ''' </summary>
        Public Sub _PaintF(ByVal g As Graphics)
            g.DrawRectangle(Pens.Black, bounds)
            If mygraph Is Nothing Then Return
            Dim dv As compilerC = If(mygraph.myd, d)
            Dim x As Integer = bounds.X + 2, y As Integer = bounds.Y + 2
            Dim w As Integer = Math.Max(8, fontP.Height)
            For Each n As String In mygraph.view
                Dim c As extch = dv.dat.lookup(n, False)
                If c Is Nothing Then Continue For
                Dim v As Long = CLng(c.getdbl)
                Dim pins As New List(Of Integer)
                If mygraph.bits.ContainsKey(n) Then
                    pins.AddRange(mygraph.bits(n).Select(Function(b) b.Key))
                Else
                    pins.AddRange(Enumerable.Range(0, 32))
                End If
                For Each p As Integer In pins
                    If x + w > bounds.Right Then x = bounds.X + 2 : y += w + fontP.Height + 2
                    If ((v >> p) And 1L) = 1L Then g.FillRectangle(Brushes.LimeGreen, x, y, w - 2, w - 2)
                    g.DrawRectangle(Pens.Black, x, y, w - 2, w - 2)
                    g.DrawString(p.ToString, fontP, br, x - 2, y + w - 2)
                    x += w + 4
                Next
            Next
        End Sub

        ''' <summary>
        ''' Draws the graph's traces.
        ''' </summary>
        Public Sub _PaintImgF(ByVal g As Graphics)
            If mygraph Is Nothing Then Return
            mygraph.paint(g, bounds, fontP)
        End Sub
    End Class
End Namespace
