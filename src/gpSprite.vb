Public Class gpSprite
    Inherits gpPick
    Private v As pickSprite.px
    Public Overrides Function createMyForm() As vpwidget.hform
        Return New pickSprite
    End Function
    Public Overrides Sub setvalue(ByVal nvalue As String)
        ' Strips every "_" plus type and every "@" before storing, so value holds only the bare
        ' sprite text.
        Dim newv As String = nvalue.Replace("_" & type, "").Replace("@", "")
        value = newv
        ' A name with no file yet gives a blank 8x8 sprite, so draw has a size.
        If Not pickSprite.didread(value, v) Then pickSprite.updatesize(8, 8, v)
    End Sub
    Public Overrides Sub draw(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        pickSprite.dopaint(g, v, x, y, True)
        ' Drawn after the sprite so the frame stays on top.
        g.DrawRectangle(Pens.Yellow, x, y, Me.size.Width, Me.size.Height)
    End Sub
End Class
