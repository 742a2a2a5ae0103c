' Three pieces work together here: a dialog for picking which numbered bits (0 to 31) a graph
' shows, with their names and a timescale; a graph widget that draws from a config string; and a
' widget that lists variable values and lets a clicked row be edited. logicGUI.docl creates
' guiLSA, sets its Tag to itself and calls setV with the current or default config. Every edit in
' the dialog rebuilds the string and pushes it through mg.upd, so the graph previews changes live.
' Cancel restores the values captured by load, and OK writes them back as parameters.
Imports vpwidget
Imports GUIBase
Imports vplib
Partial Public Class guiLSA
    Implements hform
    Public Event hclose() Implements hform.hclose
    ''' <summary>
    ''' oc and ot keep the config and title captured by load, so Cancel can restore them after live
    ''' edits have already reached the owner.
    ''' </summary>
    Private oc, ot As String
    Private mg As logicGUI
    ''' <summary>
    ''' ready stops the change handlers from firing while setV and redraw fill the controls, since
    ''' refilling pinL and selecting in timeC raise events that would push half-built configs.
    ''' </summary>
    Private ready As Boolean

    Private Const maxpin As Integer = 31
    ''' <summary>
    ''' checked and pname are indexed by bit number 0..maxpin, which is 32 entries, and gets and
    ''' redraw walk them in that order.
    ''' </summary>
    Private checked(maxpin) As Boolean
    Private pname(maxpin) As String

    Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Sub load() Implements hform.load
        With CType(Me.Tag, logicGUI)
            oc = .cfgs
            ot = .title
        End With
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        close()

        With CType(Me.Tag, logicGUI)

            ' cfgs already holds the live-edited config from upd. A value equal to the default is
            ' stored as empty, matching the empty-means-default fallback in cfg and docl.
            If .cfgs = d.cfg.defaultcfg("lsa") Then .cfgs = ""

            .setparam("cfg", .cfgs)
            .setparam("title", .title)
        End With
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        close()
        With CType(Me.Tag, logicGUI)
            .cfgs = oc
            .title = ot
            ' cfg re-applies the restored string to the graph, undoing the live preview.
            .cfg()

        End With
    End Sub

    Sub setV(ByVal c As String, ByVal t As String, ByVal m As logicGUI)
        mg = m

        titleT.Text = t
        Dim s As String
        Dim mystr As String = ""
        Dim alist As New List(Of String)
        Dim i As Integer
        ' All bits are reset so entries missing from this config don't carry over from an earlier
        ' setV.
        For i = 0 To maxpin
            checked(i) = False
            pname(i) = Nothing
        Next

        With d.cfg.parsedetail(c)
            If .ContainsKey("view") Then
                Dim ioc As Dictionary(Of String, String)
                ' Each bracketed view item is parsed into a name, returned through mystr, and
                ' details. Items with no name or no bits key are skipped, and mystr is then reused
                ' as the loop variable.
                For Each s In d.cfg.splitparens(.Item("view"))
                    ioc = d.cfg.parsenamedetail(s, mystr)


                    If mystr = "" Or Not ioc.ContainsKey("bits") Then Continue For

                    For Each mystr In d.cfg.unparens(ioc.Item("bits"))
                        Dim mt As System.Text.RegularExpressions.Match
                        ' A bit entry is leading digits followed by an optional name, so "3clk"
                        ' sets checked(3) and pname(3)="clk". Entries with no leading digit, or
                        ' with a number outside 0..31, are ignored.
                        mt = System.Text.RegularExpressions.Regex.Match(mystr, "(\d+)(.*)")
                        If Not mt.Success Then Continue For
                        i = vali(mt.Groups(1).Value)
                        If i < 0 Or i > maxpin Then Continue For
                        checked(i) = True
                        pname(i) = mt.Groups(2).Value

                    Next
                Next
            End If

            timeC.Items.AddRange(extd.getTimes)
            Dim j As Integer

            ' The timescale defaults to "1ms" when the key is absent, and to the first list entry
            ' when the value isn't in extd.getTimes.
            j = Array.IndexOf(extd.getTimes, If(.ContainsKey("timescale"), .Item("timescale"), "1ms"))
            timeC.SelectedIndex = If(j > -1, j, 0)

        End With
        ready = True
        redraw()
    End Sub
    Private Sub redraw()
        ' The current selection is kept across the rebuild, falling back to row 0 when nothing is
        ' selected.
        Dim p As Integer = pinL.SelectedIndex
        p = If(p = -1, 0, p)
        ready = False

        pinL.SuspendLayout()
        pinL.Items.Clear()

        Dim i As Integer


        For i = 0 To maxpin
            pinL.Items.Add(String.Format("{0} {1}", i, pname(i)), checked(i))
        Next
        pinL.SelectedIndex = p
        pinL.ResumeLayout()
        ready = True
    End Sub

    Private Function gets() As String
        Dim alist As New List(Of String)
        Dim i As Integer
        For i = 0 To maxpin
            If checked(i) Then
                alist.Add(String.Format("{0}{1}", i, pname(i)))
            End If
        Next

        ' This produces the same shape setV parses, e.g. bits 0 and 3 named clk give
        ' "view=io(bits=[0,3clk]),timescale=" followed by timeC.Text. Only checked bits are
        ' written, so the names of unchecked bits are dropped.
        Return String.Format("view=io(bits=[{0}]),timescale={1}", joinc(alist, ","), timeC.Text)
    End Function

    ''' <summary>
    ''' This handler is shared by the title and timescale controls and is also called directly by
    ''' the pin handlers.
    ''' </summary>
    Private Sub titleT_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles titleT.TextChanged, timeC.SelectedIndexChanged
        If Not ready Then Exit Sub
        mg.upd(titleT.Text, gets())
    End Sub

    Private Sub pinL_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles pinL.ItemCheck
        ' ItemCheck fires before the list updates its own state, so the new state comes from
        ' e.NewValue.
        checked(e.Index) = e.NewValue
        titleT_TextChanged(Nothing, Nothing)
    End Sub

    Private Sub pinL_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pinL.SelectedIndexChanged
        pinN.Text = pname(pinL.SelectedIndex)
    End Sub

    Private Sub chPin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chPin.Click
        ' redraw runs after the push so the list label shows the new name, and the selection is
        ' kept.
        pname(pinL.SelectedIndex) = pinN.Text
        titleT_TextChanged(Nothing, Nothing)
        redraw()
    End Sub

    Sub focus() Implements hform.focus

    End Sub
End Class

Public Class logicGUI
    Inherits vpGUI

    ''' <summary>
    ''' srct is the strip to the left of the plot area; drawStatic sizes it and drawDynamic passes
    ''' it to legendLSA.
    ''' </summary>
    Private srct As New Rectangle()
    Private lgnd As New Rectangle()
    Public cfgs As String

    Public Overrides Sub activate()
        MyBase.activate()
        ' The widget's plot is added to its graph only when the graph has no plots yet.
        If vp.mygraph.plots.Count = 0 Then vp.mygraph.plots.Add(vp)

        vp.mygraph.timescale = 0.1
        cfg()

    End Sub


    Public Sub New()

        sprites.init(2)
        ReDim setpoints(4)
        ' Clicking the title runs docl, which opens the editing dialog.
        titleParam.f = AddressOf docl
        xoff = 25
    End Sub

    Private Sub docl(ByVal p As Point, ByVal m As Integer)

        Using f As New guiLSA()

            f.Tag = Me
            f.setV(If(cfgs = "", d.cfg.defaultcfg("lsa"), cfgs), title, Me)

            mm.showdialog2(f)
        End Using

    End Sub

    Sub upd(ByVal t As String, ByVal c As String)
        title = t
        cfgs = c
        cfg()
    End Sub

    Public Overrides Sub cfg()
        Try
            ' Parse or apply exceptions are swallowed, so a bad config string doesn't raise from
            ' here.
            vp.mygraph._frcfg(d.cfg.parsedetail(If(cfgs = "", d.cfg.defaultcfg("lsa"), cfgs)))
        Catch
        End Try
    End Sub

    Public Overrides Sub updateParameter(ByVal item As String, ByVal value As Object)
        Select Case item
            Case "cfg"
                cfgs = d.cfg.unesc(value)
                cfg()
            Case Else
                MyBase.updateParameter(item, value)
        End Select
    End Sub

    Public Overrides Function drawDynamic(ByVal g As System.Drawing.Graphics) As Boolean
        vp.mygraph.myd = d

        vp.mygraph.initLoop()
        vp._PaintImgF(g)
        vp.mygraph.tr.legendLSA(g, vp.fontP, srct, vp.mygraph.selch)
    End Function

    Public Overrides Sub drawStatic(ByVal g As System.Drawing.Graphics)
        With vp

            MyBase.drawStatic(g)
            ' The strip is xoff wide and ends at rct's left edge. Its height leaves two font lines
            ' free at the bottom.
            srct.X = rct.X - xoff
            srct.Y = rct.Y
            srct.Width = xoff
            srct.Height = rct.Height - vp.fontP.Height * 2

        End With
    End Sub
End Class


Public Class valuesGUI
    Inherits wizardgui
    ''' <summary>
    ''' x1 is the left edge of the value column and mxy the bottom of the last row. drawDynamic sets
    ''' both, and onMove uses them for hit-testing.
    ''' </summary>
    Private x1, mxy As Integer

    Sub New()
        MyBase.New()

        mySheet = globals.sheet
        sprites.init(2)
    End Sub
    Public Overrides Sub activate()
        yoff = myFont.Height + 5
    End Sub

    Public Overrides Function onMove(ByVal p As System.Drawing.Point) As moveres
        If p.X > x1 And p.X < rct.Right - 5 And p.Y < mxy And p.Y > rct.Y Then
            ' The row number is 1-based: an offset of 0 up to Height-1 below rct.Y gives row 1.
            ' OnClick treats mode 1..999 as such a row.
            Return New moveres(Cursors.IBeam, 1 + (p.Y - rct.Y) \ myFont.Height)
        Else
            Return MyBase.onMove(p)
        End If
    End Function
    Public Overrides Sub OnClick(ByVal p As System.Drawing.Point)
        If mode > 0 And mode < 1000 Then
            ' overview maps the row to a channel index in d.dat.ch. The text box opens at that
            ' row's y, prefilled with the formatted value and keyed by the channel name.
            Dim idx As Integer = CType(CType(extd.obj, Dictionary(Of String, Object))("extra"), extra).overview(mode - 1)
            showTextBox(AddressOf newvalue, x1, (mode - 1) * myFont.Height + rct.Y, d.dat.ch(idx).tostr(d.dat.ch(idx).getdbl), d.dat.ch(idx).name)
        Else
            MyBase.OnClick(p)
        End If
    End Sub

    Public Sub newvalue(ByVal name As String, ByVal s As String)
        globals.sheet.send12(name, s)

    End Sub

    Public Overrides Function updateDynamic() As Boolean
        Return True
    End Function

    Public Overrides Sub updateParameter(ByVal name As String, ByVal value As Object)

        Select Case name
            Case "title"
                title = d.cfg.unesc(value)
            Case Else
                MyBase.updateParameter(name, value)

        End Select
    End Sub

    Public Overrides Function drawDynamic(ByVal g As System.Drawing.Graphics) As Boolean

        Dim b As Brush = Brushes.Black

        ' Without live values, a prompt is drawn and False is returned.
        If Not d.livevalues Then
            g.DrawString(d.whenshown, myFont, b, rct.X, rct.Y)
            g.DrawString("to display variable values", myFont, b, rct.X, rct.Y + 20)
            Return False
        ElseIf CType(extd.obj, Dictionary(Of String, Object))("extra") Is Nothing Then
            Return False
        End If


        Dim h, c, nw, maxwid, x0, y0, mheight As Integer
        Dim vlib As extra = CType(CType(extd.obj, Dictionary(Of String, Object))("extra"), extra)

        x0 = rct.X

        y0 = rct.Y

        If d.dat.ch.Count = 0 Then
            g.DrawString("No variables", myFont, b, x0, y0)
        Else

            maxwid = 0
            For Each h In vlib.overview
                ' The name column is as wide as the longest listed name, and the values start 10
                ' pixels beyond it.
                maxwid = Math.Max(maxwid, g.MeasureString(d.dat.ch(h).name, myFont, 1000).Width)

            Next

            x1 = x0 + maxwid + 10
            nw = maxwid + 40
            mheight = (vlib.overview.Count() + 1) * myFont.Height + 10
            ' The widget's rect only ever grows to fit; each growth triggers a view refresh.
            If nw > rect.Width Then
                rect.Width = nw

                globals.sheet.doUrefresh("view")
            End If

            If mheight > rect.Height Then
                rect.Height = mheight

                globals.sheet.doUrefresh("view")

            End If


            ' The yellow band covers the value column, one font line per listed channel.
            g.FillRectangle(Brushes.Yellow, x1, y0, rct.Right - x1 - 1, vlib.overview.Count() * myFont.Height)

            Dim ch As extch
            For Each c In vlib.overview


                ch = d.dat.ch(c)
                g.DrawString(ch.name, myFont, b, x0, y0)

                g.DrawString("= " & ch.tostr(d.dat.ch(c).getdbl), myFont, b, x1 - 10, y0)
                y0 += myFont.Height

            Next

            mxy = y0


        End If

    End Function
End Class
