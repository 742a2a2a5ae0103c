''' <summary>
''' Shows a menu parameter whose value lists named choices. setvalue stores the text and decodes it
''' through uiMenu.decode into cc, which draw reads, so draw needs setvalue to have run first;
''' createMyForm supplies the uiMenu editor.
''' </summary>
Public Class gpMenu
    Inherits visualParam

    Dim cc As uiMenu.chS = Nothing

    Public Overrides Function createMyForm() As vpwidget.hform
        Return New uiMenu
    End Function

    Public Overrides Sub draw(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        g.FillRectangle(Brushes.Yellow, x, y, size.Width, size.Height)
        For Each k As String In cc.cc.Keys
            ' Each row puts the button text at x and the choice name 10 pixels to the right, with
            ' rows 18 pixels apart.
            g.DrawString(cc.cc(k)("button"), vplib.Globals.bfont, Brushes.Red, x, y)
            g.DrawString(k, vplib.Globals.bfont, Brushes.Blue, x + 10, y)
            y += 18
        Next
    End Sub

    Public Overrides Sub measure()
        size.Width = 100
        size.Height = 60
    End Sub

    Public Overrides Sub setvalue(ByVal newvalue As String)
        value = newvalue
        uiMenu.decode(value, cc)

    End Sub

    Public Overrides Function getcode(ByRef ll() As String) As String()
        Return "choose!".Split
    End Function
End Class
