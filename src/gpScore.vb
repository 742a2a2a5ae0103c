''' <summary>
''' Holds a musical score as its raw string value and turns it into program code for the current
''' target. `getcode` parses that string into a fresh `uiScore.scoreC` and returns its NXT, Arduino
''' or Aseba output, or Nothing for any other target. `measure` fixes a 120x45 widget and fills the
''' shared staff layout `s`. `draw` relies on that layout in the normal case. Library blocks
''' overwrite the layout with a 35-pixel-wide preview that always shows "CD".
''' </summary>
Public Class gpScore
    Inherits visualParam
    Dim s As uiScore.staffI
    Public Overrides Function createMyForm() As vpwidget.hform
        Return New uiScore()
    End Function

    ''' <summary>
    ''' Stores the text unchecked and ignores `_throwex`, so a malformed score only shows up later
    ''' when it is parsed or drawn.
    ''' </summary>
    Public Overrides Function setvalue(ByVal _value As String, ByVal _throwex As Boolean) As String
        value = _value
        Return value
    End Function

    Public Overrides Function getcode(ByRef ll() As String) As String()
        Select Case vpwidget.globals.d.name
            Case "NXT"
                ' This local `s` shadows the layout field, and the score is parsed anew on every
                ' call.
                Dim s As uiScore.scoreC
                s = New uiScore.scoreC
                s.parse(value)
                Return s.nxt
            Case "Arduino"
                Dim s As uiScore.scoreC
                s = New uiScore.scoreC
                s.parse(value)
                Return s.ard

            Case "Aseba"
                Dim s As uiScore.scoreC
                s = New uiScore.scoreC
                s.parse(value)
                Return s.aseb

        End Select
        Return Nothing
    End Function

    Public Overrides Sub draw(g As Graphics, x As Integer, y As Integer)
        s.x = x
        s.y = y
        If mblock.islib Then
            ' Library preview layout: h2 = 3 gives line spacing h = 6 and bn = 42.
            s.h2 = 3
            s.h = s.h2 * 2
            s.w = 35
            s.bn = 7 * s.h
            s.s0 = 1
            g.FillRectangle(Brushes.Yellow, x, y, s.w, size.Height)
            uiScore.draw(g, s, "CD")
            Exit Sub
        End If
        g.FillRectangle(Brushes.Yellow, x, y, size.Width, size.Height)
        uiScore.draw(g, s, value)
    End Sub

    Public Overrides Sub measure()
        size.Width = 120
        size.Height = 45


        ' Same spacing as the library preview (h = 6, bn = 42), but the staff spans the full
        ' 120-pixel width.
        s.h2 = 3
        s.h = s.h2 * 2
        s.w = size.Width
        s.bn = 7 * s.h
        s.s0 = 1

    End Sub
End Class
