' Shows a vector parameter as a yellow 30-pixel tile with the shape drawn at 0.3 scale about its
' centre; setvalue drops the _type suffix and any @, then loads that .vector file into v.
Imports Microsoft.VisualBasic

Public Class gpVector
    Inherits gpPick
    Dim v As pickVec.vecI
    Public Overrides Function createMyForm() As vpwidget.hform
        Return New pickVec()
    End Function
    Public Overrides Sub setvalue(ByVal nvalue As String)
        value = nvalue.Replace("_" & (type), "").Replace("@", "")
        pickVec.didread(value, v)
    End Sub
    Overrides Sub draw(ByVal g As Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)

        g.FillRectangle(Brushes.Yellow, x, y, 30, 30)
        pickVec.dopaint(g, v, x + 15, y + 15, True)

        g.DrawRectangle(Pens.Black, x, y, size.Width, size.Height)

    End Sub
End Class
