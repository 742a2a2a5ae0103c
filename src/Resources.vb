Namespace My.Resources
    ''' <summary>The pictures of the gcode jog buttons, drawn in code.</summary>
    Friend Module Resources
        ' The jog pads are as large as their boxes in uiGcode (249x244 and 59x244). The step of a
        ' click grows with its distance from the centre (uiGcode.adj): under 20 px nothing, then
        ' 1, 10, 100, and 1000 beyond 91 px; the bands show those distances.
        Friend ReadOnly Property control_z As Bitmap
            Get
                Dim b As New Bitmap(59, 244)
                Using g As Graphics = Graphics.FromImage(b)
                    g.Clear(Color.Gainsboro)
                    Dim c As Integer = 122
                    For Each d As Integer In {91, 66, 42, 20}
                        g.FillRectangle(If(d = 66 Or d = 20, Brushes.LightGray, Brushes.Silver), 0, c - d, 59, 2 * d)
                    Next
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(29, 4), New Point(17, 22), New Point(41, 22)})
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(29, 240), New Point(17, 222), New Point(41, 222)})
                    g.DrawString("Z", SystemFonts.DefaultFont, Brushes.Black, 24, c - 7)
                End Using
                Return b
            End Get
        End Property
        Friend ReadOnly Property control_xy As Bitmap
            Get
                Dim b As New Bitmap(249, 244)
                Using g As Graphics = Graphics.FromImage(b)
                    g.Clear(Color.Gainsboro)
                    Dim cx As Integer = 124, cy As Integer = 122
                    For Each d As Integer In {91, 66, 42, 20}
                        g.FillRectangle(If(d = 66 Or d = 20, Brushes.LightGray, Brushes.Silver), cx - d, cy - d, 2 * d, 2 * d)
                    Next
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(cx, 4), New Point(cx - 12, 22), New Point(cx + 12, 22)})
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(cx, 240), New Point(cx - 12, 222), New Point(cx + 12, 222)})
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(4, cy), New Point(22, cy - 12), New Point(22, cy + 12)})
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(245, cy), New Point(227, cy - 12), New Point(227, cy + 12)})
                    g.DrawString("XY", SystemFonts.DefaultFont, Brushes.Black, cx - 9, cy - 7)
                End Using
                Return b
            End Get
        End Property
    End Module
End Namespace
