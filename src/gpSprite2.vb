''' <summary>
''' Shows a sprite as a pickSprite2.pxc sized 84 by 48 in lcd.draw.bgnd blocks and 32 by 32
''' elsewhere; setvalue parses only values over 100 characters, and measure stores v's own string
''' back when value is shorter.
''' </summary>
Public Class gpSprite2
    Inherits visualParam
    Public v As New pickSprite2.pxc
    Overrides Function createMyForm() As vpwidget.hform
        Return New pickSprite2()
    End Function
    Overrides Sub setvalue(ByVal nvalue As String)
        value = nvalue
        If nvalue.Length > 100 Then
            v.read(value, mblock.l.clas = "lcd.draw.bgnd")
        End If
    End Sub
    Overrides Sub measure()
        If mblock.l.clas = "lcd.draw.bgnd" Then
            size.Width = 84
            size.Height = 48
        Else
            size.Width = 32
            size.Height = 32
        End If
        If v.bmp.Width <> size.Width Then
            ' setbgnd gets True only for the 84-wide background size.
            v.setbgnd(size.Width = 84)
        End If
        If value.Length < 100 Then
            newvalue(v.str())
        End If
    End Sub
    Overrides Sub draw(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        If size.Width > 19 Then
            pickSprite2.dopaint(g, v, x, y)
        End If
        g.DrawRectangle(Pens.Yellow, x, y, size.Width, size.Height)
    End Sub
End Class
