Namespace My.Resources
    ''' <summary>The pictures of the gcode jog buttons, drawn in code.</summary>
    Friend Module Resources
        Friend ReadOnly Property control_z As Bitmap
            Get
                Dim b As New Bitmap(32, 64)
                Using g As Graphics = Graphics.FromImage(b)
                    g.Clear(Color.LightGray)
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(16, 4), New Point(6, 20), New Point(26, 20)})
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(16, 60), New Point(6, 44), New Point(26, 44)})
                    g.DrawString("Z", SystemFonts.DefaultFont, Brushes.Black, 10, 26)
                End Using
                Return b
            End Get
        End Property
        Friend ReadOnly Property control_xy As Bitmap
            Get
                Dim b As New Bitmap(64, 64)
                Using g As Graphics = Graphics.FromImage(b)
                    g.Clear(Color.LightGray)
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(32, 2), New Point(24, 14), New Point(40, 14)})
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(32, 62), New Point(24, 50), New Point(40, 50)})
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(2, 32), New Point(14, 24), New Point(14, 40)})
                    g.FillPolygon(Brushes.DimGray, New Point() {New Point(62, 32), New Point(50, 24), New Point(50, 40)})
                    g.DrawString("XY", SystemFonts.DefaultFont, Brushes.Black, 22, 25)
                End Using
                Return b
            End Get
        End Property
    End Module
End Namespace
