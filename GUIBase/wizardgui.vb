Namespace GUIBase
    ''' <summary>
    ''' A gui block with a title bar and clickable parameter fields. Field id takes its place from
    ''' setpoints(id..id+3): x, y, width and height as parts of rect; without setpoints the fields
    ''' are one row each below the title. Clicking the title or a field calls its f.
    ''' </summary>
    Public Class wizardgui
        Inherits gui

        ''' <summary>
        ''' One clickable area of the block: placeparams sets r, and f gets the click point and id;
        ''' id also picks the four setpoints values that place the field.
        ''' </summary>
        Public Class paramI
            Public id As Integer
            Public label As String = ""
            Public value As String = ""
            Public r As Rectangle
            Public f As paramClickD

            Public Sub New(ByVal id As Integer, ByVal label As String, ByVal f As paramClickD)
                Me.id = id
                Me.label = label
                Me.f = f
            End Sub
        End Class

        ''' <summary>
        ''' Fields are kept in the order they were added, which decides how unplaced fields stack
        ''' and which field gets a click where two overlap.
        ''' </summary>
        Private params As New List(Of paramI)

        Public Sub New()
            ' The title starts with an empty rectangle and no f, so it cannot be clicked and shows
            ' no hand cursor until f is set and placeparams runs.
            titleParam = New paramI(0, "", Nothing)
        End Sub

        Public Sub clearParams()
            params.Clear()
        End Sub

        ''' <summary>
        ''' The new field has an empty r, so it cannot be clicked until the next updateParameter or
        ''' drawStatic places it.
        ''' </summary>
        Public Function createParam(ByVal id As Integer, ByVal label As String, ByVal f As paramClickD) As paramI
            Dim p As New paramI(id, label, f)
            params.Add(p)
            Return p
        End Function

        Private Function hasplace(ByVal id As Integer) As Boolean
            ' Needs four values starting at id, with a positive width and height; with setpoints
            ' of length 4, only id 0 qualifies.
            Return setpoints IsNot Nothing AndAlso setpoints.Length > id + 3 AndAlso setpoints(id + 2) > 0 AndAlso setpoints(id + 3) > 0
        End Function

        ''' <summary>
        ''' places the title bar and the fields, and the content area below them.
        ''' </summary>
        Private Sub placeparams()
            Dim h As Integer = myFont.Height
            titleParam.r = New Rectangle(rect.X, rect.Y, rect.Width, h + 2)
            Dim y As Integer = rect.Y + h + 4
            For Each p In params
                If hasplace(p.id) Then
                    ' Example: rect at (10,20) sized 200x100 with setpoints {0, 0.5, 0.5, 0.25}
                    ' gives a field at (10,70) sized 100x25.
                    p.r = New Rectangle(rect.X + CInt(rect.Width * setpoints(p.id)), rect.Y + CInt(rect.Height * setpoints(p.id + 1)), CInt(rect.Width * setpoints(p.id + 2)), CInt(rect.Height * setpoints(p.id + 3)))
                Else
                    ' Each unplaced field takes one font-height row, starting two pixels below the
                    ' title bar.
                    p.r = New Rectangle(rect.X + 2, y, rect.Width - 4, h)
                    y += h
                End If
            Next
            layout()
        End Sub

        Public Overrides Sub updateParameter(ByVal item As String, ByVal value As Object)
            MyBase.updateParameter(item, value)
            ' Position, size, font and setpoints can each move the fields, so the fields are
            ' placed again after every parameter change.
            placeparams()
        End Sub

        ''' <summary>
        ''' draws the frame, the title and the fields.
        ''' </summary>
        Public Overrides Sub drawStatic(ByVal g As Graphics)
            ' This takes the place of the base call, because placeparams ends in layout and layout
            ' is all the base does; the areas are updated even when there is no Graphics.
            placeparams()
            If g Is Nothing Then Return
            g.DrawRectangle(Pens.Black, rect)
            If title > "" Then g.DrawString(title, myFont, myBrush, titleParam.r.X + 2, titleParam.r.Y + 1)
            For Each p In params
                Dim lw As Single = 0
                If p.label > "" Then
                    g.DrawString(p.label, myFont, myBrush, p.r.X, p.r.Y)
                    ' The value starts after the label plus one space and is clipped to the rest
                    ' of the field.
                    lw = g.MeasureString(p.label & " ", myFont).Width
                End If
                g.DrawString(p.value, myFont, Brushes.Blue, New RectangleF(p.r.X + lw, p.r.Y, Math.Max(0, p.r.Width - lw), p.r.Height))
            Next
        End Sub

        Public Overrides Function onMove(ByVal p As Point) As moveres
            ' Only areas with a handler show the hand cursor; elsewhere the base result, which
            ' moves the block, is used.
            If titleParam.f IsNot Nothing AndAlso titleParam.r.Contains(p) Then Return New moveres(Cursors.Hand, 0)
            For Each pa In params
                If pa.f IsNot Nothing AndAlso pa.r.Contains(p) Then Return New moveres(Cursors.Hand, 0)
            Next
            Return MyBase.onMove(p)
        End Function

        Public Overrides Sub OnClick(ByVal p As Point)
            ' The title is tested before the fields, and the search stops at the first match, so
            ' one click calls at most one handler.
            If titleParam.f IsNot Nothing AndAlso titleParam.r.Contains(p) Then
                titleParam.f(p, titleParam.id)
                Return
            End If
            For Each pa In params
                If pa.f IsNot Nothing AndAlso pa.r.Contains(p) Then
                    pa.f(p, pa.id)
                    Return
                End If
            Next
        End Sub
    End Class
End Namespace
