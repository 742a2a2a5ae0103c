' Editor form and shared renderer for a swarm variable mapping. Every text change is pushed at
' once into the `gpSwarm` in `Tag`, so OK and Cancel both just close. The shared `draw` puts a box
' for this device, titled with its nick, at the left. Each entry of `devToVar` then gets its own
' column further right. Rows pair a local and a peer variable, joined by a red arrow when `upd` >
' 0 and a blue one otherwise.
Imports vpwidget

Public Class uiSwarm
    Implements hform
    Event hclose() Implements hform.hclose
    Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()

    End Sub
    Sub load() Implements hform.load
        uiSwarm_Load(Nothing, Nothing)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.close()
    End Sub

    Public Structure swcfg
        Dim x, y, dist, ht As Integer
    End Structure
    Shared Sub draw(g As Graphics, s As swcfg, m As compilerC.mapc)
        Dim x, y As Integer
        x = s.x
        y = s.y
        ' Box height allows one header row plus one row per mapped variable.
        g.DrawRectangle(Pens.Black, x, y, s.dist - 5, (m.varl.Count + 1) * s.ht)
        g.DrawString(vpwidget.globals.d.nick, vplib.Globals.bbfont, Brushes.Black, s.x, s.y)
        x += 10
        Dim penb, penr As Pen
        penb = New Pen(Color.Blue, 3)
        penr = New Pen(Color.Red, 3)
        penb.StartCap = Drawing2D.LineCap.ArrowAnchor
        penr.StartCap = Drawing2D.LineCap.ArrowAnchor
        ' Set only after this device's box and nick are drawn, so those two are not clipped.
        g.SetClip(globals.drw.wsheetclip)
        ' `y` is not reset per device, so each column's name and box start at the row where the
        ' previous device's rows ended.
        For Each d2 In m.devToVar
            x += s.dist
            g.DrawString(d2.Key, vplib.Globals.bbfont, Brushes.Black, x, y)
            g.DrawRectangle(Pens.Black, x, y, s.dist - 5, (d2.Value.Count + 1) * s.ht)
            For Each v In d2.Value
                y += s.ht
                g.DrawString(v.myv, vplib.Globals.bfont, Brushes.Black, s.x + 5, y)
                g.DrawString(v.thv, vplib.Globals.bfont, Brushes.Black, x + 5, y)
                ' The line runs from the right edge of the local box to the peer column, and the
                ' arrowhead sits at the start, on the local side.
                g.DrawLine(If(v.upd > 0, penr, penb), s.x + s.dist - 5, y + 10, x, y + 10)
            Next
        Next
        ' The pens are created on every call, so they are released here.
        penb.Dispose()
        penr.Dispose()

    End Sub
    Private Sub uiSwarm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        scoreT.Text = Me.Name

    End Sub

    Private Sub scoreT_TextChanged(sender As Object, e As EventArgs) Handles scoreT.TextChanged
        ' Fires on every keystroke, so the parameter value follows the text box even if the form
        ' is cancelled.
        CType(Me.Tag, gpSwarm).newvalue(scoreT.Text)
    End Sub

    Sub focus() Implements hform.focus

    End Sub
End Class
