' Shows a 200x200 simulator field with red obstacle lines, parsed from the value, and a short
' black heading line for the emulated robot `emu.bot`. `activate` starts a background thread.
' While both `active` and `extd.running` hold, it polls every 50 ms, converts the bot pose to
' pixels (`updatext`) and repaints only on change. `draw` sets the field centre `xm`/`ym` and half
' sizes `sx`/`sy`. `updater` copies the target pose into the cached drawn pose and the square `r`,
' so `drawdynamic` can paint the old square yellow before drawing again. These fields are written
' by both the monitor thread and the drawing calls.
Imports vpwidget

Public Class gpSim
    Inherits visualParam
    ' variable as cached
    Dim cc As uiMenu.chS
    Dim xr, yr, xt, yt As Integer
    Dim xm, ym, sx, sy As Integer
    Dim dt, dr As Single
    Dim active As Boolean
    Dim goodr As Boolean
    Dim ww As Threading.Thread
    Dim pen1 As New Pen(Color.Black, 2)

    Private Sub monitor()
        ' The loop exits at the next 50 ms tick after `deactivate` clears `active` or the run
        ' stops; each `activate` starts a new thread.
        While extd.running And active
            Threading.Thread.Sleep(50)
            updatext()
            ' Compares the freshly computed target pose with the last drawn pose, so an idle robot
            ' causes no repaints.
            If xt = xr And yt = yr And dt = dr Then
            Else
                drawme()
            End If
        End While
    End Sub
    Public Overrides Sub activate()
        active = True
        ww = New Threading.Thread(AddressOf monitor)
        ww.Start()
    End Sub
    Public Overrides Sub deactivate()
        active = False
    End Sub

    Private Sub updatext()
        ' we need to translate from mm to pixels
        xt = xm + Math.Min(Math.Max(CInt(emu.bot.x / 500), -sx), sx - 15)
        ' Positions are divided by 500 and clamped to [-sx, sx-15] so the 15-pixel square stays
        ' inside the field. With sx = 100, bot.x = 10000 gives +20, while 60000 would give 120 and
        ' is clamped to 85.
        yt = ym + Math.Min(Math.Max(CInt(emu.bot.y / 500), -sy), sy - 15)
        dt = emu.bot.dir
    End Sub

    Public Overrides Function createMyForm() As hform
        Return New uiSim
    End Function
    Public Overrides Sub draw(g As Graphics, x As Integer, y As Integer)
        g.FillRectangle(Brushes.Yellow, x, y, size.Width, size.Height)
        ' For the 200x200 size from `measure`, sx = sy = 100, so `xm`/`ym` is the field centre.
        sx = size.Width \ 2
        sy = size.Height \ 2
        xm = x + sx
        ym = y + sy
        updatext()
        updater()
        drawbot(g)
    End Sub
    Public Overrides Sub drawdynamic(g As System.Drawing.Graphics)
        ' No dynamic repaint while a drag is in progress.
        If drag.mode <> dragC.modeE.nada Then
            Exit Sub
        End If
        ' `goodr` stays False until `updater` has run once, so nothing is erased before a square
        ' was drawn.
        If (goodr) Then
            g.FillRectangle(Brushes.Yellow, r)
        End If
        updater()
        drawbot(g)

    End Sub

    Dim r As Rectangle
    Private Sub updater()
        xr = xt
        yr = yt
        r.X = xr
        r.Y = yr
        r.Width = 15
        r.Height = 15
        dr = dt
        goodr = True
    End Sub
    Dim diteml As New List(Of ditem)
    Private Class ditem
        ' geometrical object in simulator
        Public [type] As Integer
        Public x1, y1, x2, y2 As Integer
        ''' <summary>
        ''' Accepts only entries of the form "line x1,y1 x2,y2" with unsigned integers. Non-matching
        ''' entries are skipped silently. Coordinates are offsets from the field centre.
        ''' </summary>
        Public Shared Sub parse(ByVal diteml As List(Of ditem), ByVal v As String)
            Dim m As System.Text.RegularExpressions.Match
            m = System.Text.RegularExpressions.Regex.Match(v, "line (\d+),(\d+) (\d+),(\d+)")
            If m.Success Then
                Dim d As New ditem
                d.x1 = vali(m.Groups(1).Value)
                d.y1 = vali(m.Groups(2).Value)
                d.x2 = vali(m.Groups(3).Value)
                d.y2 = vali(m.Groups(4).Value)
                diteml.Add(d)
            End If
        End Sub
        Sub draw(g As Graphics, x As Integer, y As Integer)
            g.DrawLine(Pens.Red, x + Me.x1, y + Me.y1, x + Me.x2, y + Me.y2)
        End Sub
    End Class
    Private Sub drawbot(ByVal g As Graphics)
        Dim radius = 7
        ' draw lines
        For Each d2 In diteml
            d2.draw(g, xm, ym)
        Next
        ' The direction is used as radians. With dt = 0, xdel = 7 and ydel = 0, giving a
        ' horizontal 14-pixel line through the square's centre at r.X+7, r.Y+7.
        Dim xdel As Integer = Math.Cos(dt) * radius
        Dim ydel As Integer = Math.Sin(dt) * radius
        g.DrawLine(pen1, r.X + radius - xdel, r.Y + radius - ydel, r.X + radius + xdel, r.Y + radius + ydel)
    End Sub
    Public Overrides Sub measure()
        size.Width = 200
        size.Height = 200
    End Sub
    Public Overrides Sub setvalue(ByVal newvalue As String)
        Dim v As String
        ' Cleared first so obstacles from the previous value do not remain; each ";"-separated
        ' entry is parsed on its own.
        diteml.Clear()
        value = newvalue
        For Each v In value.Split(";")
            ditem.parse(diteml, v)
        Next

    End Sub
End Class
