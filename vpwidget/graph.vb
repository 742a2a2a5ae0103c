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

        Public Sub New()
            tr.g = Me
        End Sub

        ''' <summary>
        ''' Takes the view and the time scale from a parsed config.
        ''' </summary>
        Public Sub _frcfg(ByVal cfg As Dictionary(Of String, String))
            If cfg Is Nothing Then Return
            Dim c As New U_cfg
            If cfg.ContainsKey("view") Then
                view.Clear() : mins.Clear() : maxs.Clear() : fixedscale.Clear()
                For Each x As String In c.splitparens(c.stripBracket(cfg("view")))
                    Dim n As String = ""
                    Dim dd = c.parsenamedetail(x, n)
                    If n = "" Then Continue For
                    view.Add(n)
                    If dd.ContainsKey("min") Then mins(n) = pval(dd("min"))
                    If dd.ContainsKey("max") Then maxs(n) = pval(dd("max"))
                    If dd.ContainsKey("min") Or dd.ContainsKey("max") Then fixedscale.Add(n)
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
            For Each kv In hist
                Dim l = kv.Value
                If l.Count < 2 Then i += 1 : Continue For
                Dim mn As Double = If(mins.ContainsKey(kv.Key), mins(kv.Key), l.Min)
                Dim mx As Double = If(maxs.ContainsKey(kv.Key), maxs(kv.Key), l.Max)
                If mx <= mn Then mx = mn + 1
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
    End Class

    ''' <summary>
    ''' The legend of a graph's channels.
    ''' </summary>
    Public Class U_graphTrace
        Friend g As graphV

        Public Sub legendLSA(ByVal gr As Graphics, ByVal f As Font, ByVal r As Rectangle, ByVal selch As Integer)
            If g Is Nothing Then Return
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
        ''' Draws the graph with its frame.
        ''' </summary>
        Public Sub _PaintF(ByVal g As Graphics)
            g.DrawRectangle(Pens.Black, bounds)
            _PaintImgF(g)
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
