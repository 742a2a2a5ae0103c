Imports System.Threading

Partial Public Class sheetC
    Sub doparam(ByVal p As param, ByVal v As String, ByVal idx As Integer, ByVal a As Boolean, ByVal b As Boolean)
        action.doparam(p, v, idx, a, b)
    End Sub
    Sub expand(ByVal b As blockC, ByVal v As Boolean, Optional ByVal anim As Boolean = False)
        action.expand(b, v, anim)
    End Sub
    Sub setmilestone()
        action.setmilestone()
    End Sub
    ' records the move of b for undo
    Shadows Sub move(ByVal b As blockC)
        action.move(b, False)
    End Sub

    ''' <summary>Moves each block of l from its loc1 to its loc2 in a few steps.</summary>
    Sub aNimate(ByVal l As List(Of blockC))
        If l Is Nothing OrElse l.Count = 0 Then Return
        Dim bl As New List(Of blockC)(l)
        animating = True
        Try
            For st As Integer = 1 To 8
                For Each b As blockC In bl
                    b.loc = New Point(b.loc1.X + (b.loc2.X - b.loc1.X) * st \ 8, b.loc1.Y + (b.loc2.Y - b.loc1.Y) * st \ 8)
                Next
                dorefresh("animate", True)
                Refresh()
                Thread.Sleep(15)
            Next
        Finally
            For Each b As blockC In bl
                b.loc = b.loc2
            Next
            animating = False
        End Try
    End Sub

    ''' <summary>"About" a block: opens its help when that is a link, else the block reference.</summary>
    Sub getURL()
        If selected.Count = 0 Then Return
        Dim h As String = selected(0).help
        If h IsNot Nothing AndAlso (h.StartsWith("http://") Or h.StartsWith("https://") Or h.StartsWith("file:")) Then
            extd.openDos(h)
        Else
            extd.openDos("file:///" & pcmb(extd.appdir, "help", "_blocks.html"))
        End If
    End Sub
End Class
