Imports vplib.Globals

Partial Public Class blockC
    ''' <summary>The shape numbers of a block (see shapee.vb).</summary>
    Public Enum shapeE
        none = 0
        [end] = 1
        rect = 2
        start = 3
        [function] = 4
        rrect = 5
        ui = 6
        import = 7
    End Enum

    ' the label shown on the row before kid k of an "if $ else" / "switch $" block
    Private Function rowlabel(k As Integer, ByRef p As param) As String
        p = Nothing
        If nameArg = "if $ else" Then
            If k = nkids Then Return "else"
            If k < bParam.Count Then p = bParam(k) : Return "elseif"
        ElseIf nameArg = "switch $" Then
            If k + 1 < bParam.Count Then p = bParam(k + 1) : Return "case"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Draws the block at screen point x,y with its parameters, kids and followers, lays out
    ''' their positions (childy are screen rows) and sets the hit polygon pts. nd is left out.
    ''' </summary>
    Public Sub draw(g As Graphics, x As Integer, y As Integer, sel As Boolean, ep As param, nd As blockC)
        If Not shown OrElse Me Is nd Then Return
        Dim gx As Integer = x - bx, gy As Integer = y - by
        If shape = 6 AndAlso cgui IsNot Nothing AndAlso Not islib Then
            measure(g, x + 5)
            cgui.rect = New Rectangle(x, y, bWidth, bLength)
            ' guis that place their text by the block's position (xmlrpc, ros, skype) learn it here
            cgui.updateParameter("position", x & "," & y)
            setpts(New Point() {New Point(x, y), New Point(x + bWidth, y), New Point(x + bWidth, y + bLength), New Point(x, y + bLength)})
            ' the gui draws its still part (a background block its kids too); the live part is drawn by drawC.paint
            cgui.drawStatic(g)
            Return
        End If
        measure(g, x + 5)
        Dim col As Color = If(l IsNot Nothing, l.bcolor, Color.Red)
        If commented Then col = Color.LightGray
        Dim br As New SolidBrush(col)
        Dim tbr As Brush = If(l IsNot Nothing AndAlso l.parambrush IsNot Nothing, l.parambrush, Brushes.White)
        Dim w As Integer = bWidth, top As Integer = bTopHeight
        Dim poly As New List(Of Point)
        poly.Add(New Point(x, y)) : poly.Add(New Point(x + w, y)) : poly.Add(New Point(x + w, y + top))
        Dim cy As Integer = y + top
        Dim haskids As Boolean = nkids > 0 AndAlso Not islib
        If haskids AndAlso Not collapsed Then
            For k As Integer = 1 To nkids
                Dim p As param = Nothing
                Dim lab As String = If(k > 1, rowlabel(k, p), "")
                If k > 1 AndAlso lab > "" Then
                    ' a separator row with its label and parameter
                    Dim rh As Integer = If(p IsNot Nothing, Math.Max(20, p.height + 8), 20)
                    poly.Add(New Point(x + w, cy)) : poly.Add(New Point(x + w, cy + rh))
                    g.FillRectangle(br, x, cy, w, rh)
                    g.DrawString(lab, bfont, tbr, x + 12, cy + 2)
                    If p IsNot Nothing Then p.draw(g, p.xv, cy + rh \ 2, ep)
                    cy += rh
                    poly.Add(New Point(x + 10, cy))
                Else
                    poly.Add(New Point(x + 10, cy))
                End If
                childy(k) = cy
                Dim kh As Integer = 20
                Dim kb As blockC = nB(k)
                If kb IsNot Nothing Then
                    kb.bx = bx + 10 : kb.by = cy - gy
                    kb.draw(g, x + 10, cy, False, ep, nd)
                    Dim t As blockC = kb.tail
                    kh = Math.Max(20, t.by + t.bLength - kb.by)
                End If
                g.FillRectangle(br, x, cy, 10, kh)
                cy += kh
                poly.Add(New Point(x + 10, cy))
            Next
            childy(nkids + 1) = cy
            poly.Add(New Point(x + w, cy)) : poly.Add(New Point(x + w, cy + 12))
            g.FillRectangle(br, x, cy, w, 12)
            cy += 12
        ElseIf collapsed Then
            cy += 4
            poly.Add(New Point(x + w, cy))
        End If
        poly.Add(New Point(x, cy))
        bLength = cy - y
        ' the top row
        If shape = shapeE.function Or shape = shapeE.rrect Then
            g.FillEllipse(br, x, y, top, top)
            g.FillEllipse(br, x + w - top, y, top, top)
            g.FillRectangle(br, x + top \ 2, y, w - top, top)
        Else
            g.FillRectangle(br, x, y, w, top)
        End If
        If shape = shapeE.start Then g.FillRectangle(br, x, y - 4, w \ 2, 4)
        Dim pen As Pen = If(sel OrElse selected IsNot Nothing AndAlso selected.Contains(Me), New Pen(Color.Blue, 2), New Pen(If(l IsNot Nothing, l.bcolor2, Color.DarkRed)))
        g.DrawPolygon(pen, poly.ToArray)
        pen.Dispose()
        If breakpoint Then g.FillEllipse(Brushes.Red, x - 6, y + 2, 8, 8)
        ' the text pieces and the parameters between them
        Dim ym As Integer = y + top \ 2
        If msg IsNot Nothing AndAlso msg.Length > 0 Then
            g.DrawString(msg(0), bfont, tbr, x + 5, ym - bfonth2)
            Dim n As Integer = If(nameArg = "if $ else", 1, If(nameArg = "switch $", 2, msg.Length - 1))
            For i As Integer = 0 To Math.Min(n, msg.Length - 1) - 1
                If i >= bParam.Count Then Exit For
                Dim p As param = bParam(i)
                If Not p.hide Then p.draw(g, p.xv, ym, ep)
                If i + 1 < msg.Length Then g.DrawString(msg(i + 1), bfont, tbr, p.xv + p.dx + 10, ym - bfonth2)
            Next
        End If
        setpts(poly.ToArray)
        ' the blocks that follow
        If nB(0) IsNot Nothing AndAlso Not collapsed Then
            nB(0).bx = bx : nB(0).by = by + bLength
            nB(0).draw(g, x, y + bLength, False, ep, nd)
        End If
    End Sub
    Private Sub setpts(p() As Point)
        pts = p
        npts = p.Length
    End Sub
End Class
