' Block parameters that edit a piecewise value mapping in the valuemapper dialog: gpMapper keeps
' the decoded points to draw a preview and to emit a case statement, while gpController opens the
' same dialog but emits a fixed placeholder.
Imports vpwidget

Public Class gpMapper
    Inherits visualParam
    Dim vv As valuemapper.valS
    Public Sub New()
    End Sub

    Public Overrides Sub draw(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        g.FillRectangle(Drawing.Brushes.Yellow, x, y, size.Width, size.Height)
        vv.px = x
        vv.py = y
        valuemapper.draw(g, vv)
    End Sub

    Public Overrides Sub setvalue(ByVal newvalue As String)
        ' Decoding refreshes the points and ranges the preview draws, and the stored value becomes
        ' the sorted pairs rejoined with spaces.
        value = joinc(valuemapper.decode(newvalue.Split(" ".ToCharArray), vv), " ")
    End Sub

    Public Overrides Function createMyForm() As hform
        Return New valuemapper
    End Function

    Public Overrides Sub measure()
        size.Width = 40
        size.Height = 40
        ' The mapping's view size follows the measured size so the preview fills it.
        vv.sx = 40
        vv.sy = 40
    End Sub

    Public Overrides Function getcode(ByRef ll() As String) As String()
        'build a case statement
        Dim s As String = mblock.bParam(1).value
        Dim g As New List(Of String)
        g.Add("case " & s)
        ' Each point becomes one case arm; points "0,10 5,20" with target a give " 0:a:=10" and "
        ' 5:a:=20".
        For i As Integer = 0 To vv.cx.Count - 1
            g.Add(String.Format(" {0}:{1}:={2}", vv.cx(i).X, s, vv.cx(i).Y))
        Next
        Return g.ToArray
    End Function

End Class

Public Class gpController
    Inherits visualParam
    Public Overrides Function createMyForm() As hform
        Return New valuemapper
    End Function
    Public Overrides Function getcode(ByRef ll() As String) As String()
        Return "choose!".Split
    End Function
End Class
