Imports System.Drawing

Public Class bgndGUI : Inherits GUIBase.gui

    Public Sub New()
        sprites.init(1)
    End Sub

    Public Overrides Function updateDynamic() As Boolean
        Return 0
    End Function

    Public Overrides Sub drawStatic(ByVal g As Graphics)
        Dim i As Integer = 0, b As blockC
        sprites.fillRectangle(g, 0, rect)
        With CType(myblock, blockC)
            For Each b In .nB
                If b IsNot Nothing Then b.draw(g, rect.X + .childw(i), rect.Y + .childy(i), 1, Nothing, Nothing)
                i += 1
            Next
        End With
    End Sub
End Class
