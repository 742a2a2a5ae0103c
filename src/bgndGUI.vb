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
        ' without a picture the panel shows its frame, as program info's does
        If sprites.fileS(0) <= "" Then g.DrawRectangle(Pens.Black, rect)
        With CType(myblock, blockC)
            For Each b In .nB
                ' a kid keeps its place on the sheet when the background moves, as a block's kids do
                If b IsNot Nothing Then b.loc = New Point(.bx + .childw(i), .by + .childy(i))
                If b IsNot Nothing Then b.draw(g, rect.X + .childw(i), rect.Y + .childy(i), 1, Nothing, Nothing)
                i += 1
            Next
        End With
    End Sub
End Class
