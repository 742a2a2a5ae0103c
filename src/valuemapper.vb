' Dialog for editing a value mapping as lines of "x,y" points. The serialized value travels in the
' form's Name: load decodes it into the text box, and each text change re-decodes, stores the
' sorted space-joined form back in Name and pushes it to the owner held in Tag. The shared decode
' and draw also serve gpMapper's inline preview.
Imports vpwidget

Public Class valuemapper
    Implements hform
    Public Event hclose() Implements hform.hclose
    Dim ready As Boolean
    Const title As String = "function"

    Public Structure valS
        ''' <summary>
        ''' lx/ux and ly/uy bound the points, rx/ry are their spans, sx/sy the drawing size and
        ''' px/py the drawing origin.
        ''' </summary>
        Dim lx, ly, ux, uy, sx, sy, px, py, rx, ry As Integer '...limits and view window corrdinates
        Dim cx As List(Of Point)
    End Structure
    Dim vv As valS

    Public Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements hform.load
        ' Name holds space-separated pairs on entry, shown here one per line; the size is set
        ' afterwards because decode leaves it unchanged.
        ptsT.Text = joinc(decode(split(Me.Name, " "), vv), vbCrLf)
        vv.sx = mapP.Width
        vv.sy = mapP.Height
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        close()
    End Sub

    Public Shared Sub draw(ByVal g As Drawing.Graphics, ByVal vv As valS)
        'draw values
        If vv.cx.Count < 2 Then Exit Sub
        ' Zero spans would divide by zero below, so flat data is not drawn.
        If vv.rx = 0 Or vv.ry = 0 Then Exit Sub
        Dim xm As Double = vv.sx / vv.rx
        Dim ym As Double = vv.sy / vv.ry
        Dim l As Boolean
        Dim p As Point
        For Each pt As Point In vv.cx
            ' Y is flipped so larger values sit higher; e.g. sx 40 over x from 0 to 100 gives xm
            ' 0.4, so x 50 lands 20 pixels right of px.
            Dim cpt As New Point(vv.px + CInt((pt.X - vv.lx) * xm), vv.py + vv.sy - CInt((pt.Y - vv.ly) * ym))
            If l Then g.DrawLine(Pens.Black, p, cpt)
            l = True
            p = cpt
        Next
    End Sub

    Private Sub ptsT_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ptsT.TextChanged
        ' The text box keeps the typed order while Name and the owner get the sorted form; Tag
        ' holds the owner, a gpMapper or a gpController. Lines may end in a plain line feed (Mono).
        Me.Name = joinc(decode(split(ptsT.Text.Replace(vbCrLf, vbLf), vbLf), vv), " ")
        mapP.Refresh()
        CType(Me.Tag, visualParam).newvalue(Me.Name)
    End Sub
    Public Shared Function decode(ByVal s() As String, ByRef vv As valS) As List(Of String)
        'also returns the s with control pts sorted
        Dim values As New List(Of String)
        Dim toks() As String
        Dim z As Point

        vv.cx = New List(Of Point)
        ' Y bounds start at the extremes so the first point replaces both.
        vv.ly = Int32.MaxValue
        vv.uy = Int32.MinValue

        For Each si As String In s
            toks = split(si, ",")
            ' Entries that do not split into exactly two fields are skipped.
            If toks.Length = 2 Then
                Dim x As Int32 = vali(toks(0))
                Dim y As Int32 = vali(toks(1))
                vv.uy = Math.Max(vv.uy, y)
                vv.ly = Math.Min(vv.ly, y)
                vv.cx.Add(New Point(x, y))
            End If
        Next

        Dim pcdt = New ptcomp
        ' With fewer than two points nothing is returned and the x bounds and spans keep their
        ' earlier values, so a lone point is dropped from the serialized form.
        If vv.cx.Count > 1 Then
            vv.cx.Sort(pcdt)
            vv.lx = vv.cx(0).X
            vv.ux = vv.cx(vv.cx.Count - 1).X
            For Each z In vv.cx
                values.Add(String.Format("{0},{1}", z.X, z.Y))
            Next
            vv.rx = vv.ux - vv.lx
            vv.ry = vv.uy - vv.ly
        End If
        Return values

    End Function

    Private Class ptcomp
        Implements IComparer(Of Point)
        Public Function Compare(ByVal x As System.Drawing.Point, ByVal y As System.Drawing.Point) As Integer Implements System.Collections.Generic.IComparer(Of System.Drawing.Point).Compare
            ' Orders by X only, so points sharing an X may end up in either order.
            Return x.X - y.X
        End Function
    End Class

    Private Sub mapP_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mapP.MouseDown
        If vv.cx.Count > 1 Then
            ' Inverse of the draw mapping with integer division; on a 200-pixel-wide panel
            ' spanning x 0..100, a click at 50 gives x 25. Appending fires TextChanged, which
            ' re-sorts and saves.
            ptsT.Text &= vbCrLf & String.Format("{0},{1}", vv.lx + (e.X * vv.rx \ mapP.Width), vv.ly + ((mapP.Height - e.Y) * vv.ry \ mapP.Height))
        End If
    End Sub

    Private Sub mapP_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mapP.Paint
        draw(e.Graphics, vv)
    End Sub

    Public Sub focus() Implements hform.focus
    End Sub
End Class
