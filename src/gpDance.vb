' Edits and draws a dance, a string of move letters f, b, l and r. In the dialog, buttons append
' their Tag letter and Button5 clears the text. Every text change repaints the preview panel and
' pushes the text to the gpDance in Tag through newvalue. The shared draw renders each known
' letter as a coloured square tile with an arrow and skips all other characters. That one routine
' serves both the dialog preview, through moveP, and gpDance.draw over its yellow background.
Imports vpwidget
Public Class uiDance
    Implements hform
    Public Event hclose() Implements hform.hclose
    Public Structure danceS
        Dim w, h, px, py As Integer
    End Structure
    ''' <summary>
    ''' Shared by all dialogs; only w and h get set, so px and py stay zero and the preview starts
    ''' at the panel corner.
    ''' </summary>
    Public Shared moveP As danceS

    Public Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements hform.load
        Call uiLoad(Nothing, Nothing)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        close()
    End Sub
    Private Sub staff_Paint2(ByVal sender As Object, ByVal e As PaintEventArgs) Handles movesP.Paint
        draw(e.Graphics, moveP, danceT.Text)
    End Sub
    Public Shared Sub draw(ByVal g As Graphics, ByVal s As danceS, ByVal v As String)
        Dim cc As Char
        Dim f As Font
        Dim r As Rectangle = New Rectangle(s.px, s.py, s.h, s.h)
        ' Tiles are squares of side s.h: a height of 30 gives a 15-point font and arrows offset 6
        ' and 3 pixels into each tile.
        f = New Font("Arial", r.Height \ 2)
        Dim c As Integer
        Dim b As System.Drawing.Brush
        For Each ch As Char In v
            Select Case ch
                Case "f" 'forward
                    cc = "↑"
                    b = System.Drawing.Brushes.LightBlue
                Case "b" 'backward
                    cc = "↓"
                    b = System.Drawing.Brushes.LightGreen
                Case "l" 'left
                    cc = "←"
                    b = System.Drawing.Brushes.LightSalmon
                Case "r"
                    cc = "→"
                    b = System.Drawing.Brushes.LightYellow
                Case Else
                    ' Unknown characters are skipped without advancing, so they leave no gap
                    ' between tiles.
                    Continue For
            End Select
            g.FillRectangle(b, r)
            g.DrawString(CStr(cc), f, System.Drawing.Brushes.Black, r.X + r.Width \ 5, r.Y + r.Width \ 10)
            c += 1
            r.X += r.Width
        Next
        f.Dispose()
    End Sub

    Private Sub uiLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        moveP.w = movesP.Width
        moveP.h = movesP.Height
        ' Setting the text fires danceChanged, which casts Tag, so Tag must hold a gpDance before
        ' load runs.
        danceT.Text = Name
    End Sub

    Private Sub danceChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles danceT.TextChanged
        movesP.Refresh()
        CType(Tag, gpDance).newvalue(danceT.Text)
    End Sub
    Private Sub B_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click
        ' Each move button carries its letter in Tag, so one handler serves all four.
        danceT.Text &= CStr(CType(sender, Button).Tag)
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        danceT.Text = ""
    End Sub

    Public Sub focus() Implements hform.focus
    End Sub
End Class
Public Class gpDance
    Inherits visualParam
    Dim s As uiDance.danceS 'saves the size of the staff
    Public Overrides Function createMyForm() As hform
        Return New uiDance
    End Function
    Public Overrides Function setvalue(ByVal _value As String, ByVal _throwex As Boolean) As String
        ' The value is stored and returned unchanged; the throw flag has no effect here.
        value = _value
        Return value
    End Function

    Public Overrides Sub draw(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        g.FillRectangle(System.Drawing.Brushes.Yellow, x, y, size.Width, size.Height)
        ' Only the position changes per draw; the tile size comes from the last measure, which
        ' must run first.
        s.px = x
        s.py = y
        uiDance.draw(g, s, value)
    End Sub
    Public Overloads Overrides Sub measure()
        ' Thirty per character, e.g. "flr" gives 90 by 30, matching the tiles since s.h follows
        ' Height.
        ' An empty dance keeps one tile of room, so its wizard can still be clicked open.
        size.Width = Math.Max(1, value.Length) * 30
        size.Height = 30
        ' Saving the height as s.h makes each tile as tall as the box.
        s.h = size.Height
        s.w = size.Width
    End Sub
End Class
