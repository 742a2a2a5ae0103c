''' <summary>
''' Turns the top-level blocks into a tutorial: blocks named "$" give instruction text for ls, every
''' other block becomes a tAction in show with its parent and slot, and a trailing Nothing ends ls.
''' Each tAction draws its block alone into a 200x200 bitmap for the panel.
''' </summary>
Public Class tutorC
    Public ls As List(Of String) = New List(Of String)
    Public show As List(Of tAction) = New List(Of tAction)

    Public name, file As String
    Public Sub parseblocks()
        For Each b As blockC In gettop()
            Me.addtutor(b, Nothing, 0)
        Next
        ls.Add(Nothing)
    End Sub
    Private Sub addtutor(ByVal b As blockC, ByVal par As blockC, ByVal tattach As Integer)
        With b
            ' A "$" block passes its parent and slot on to the block in its first slot; a normal
            ' block's children are recorded as its own, then cut off.
            If (.nameArg = "$") Then
                ls.Add(.bParam(0).value)
                If (.nB(0) IsNot Nothing) Then Me.addtutor(.nB(0), par, tattach)
            Else
                show.Add(New tAction(b, par, tattach, b.loc))
                For xX As Integer = 0 To .nkids
                    If (.nB(xX) IsNot Nothing) Then Me.addtutor(.nB(xX), b, xX) : .nB(xX) = Nothing

                Next
            End If
        End With
    End Sub



    Public Sub New(ByVal f As String)
        file = f

        name = IO.Path.GetFileNameWithoutExtension(f)


    End Sub

End Class
Public Class tAction
    Public addb, newattachb As blockC
    Public newAttachP As Integer
    Public startpos, endpos As Point
    Public img As Image
    Public Sub New(ByVal _m As blockC, ByVal _p As blockC, ByVal _a As Integer, ByVal _pp As Point)
        Me.addb = _m
        Me.newattachb = _p
        Me.newAttachP = _a
        Me.endpos = _pp

        img = New Bitmap(200, 200)

        Me.addb.bx = 0
        Me.addb.by = 11


        ' An empty child array is swapped in while drawing so the bitmap shows this block alone,
        ' and the real children are put back afterwards.
        Dim x2 As blockC() = New blockC(4) {}
        Dim x3 As blockC() = Me.addb.nB
        Me.addb.nB = x2
        Using g As Drawing.Graphics = Drawing.Graphics.FromImage(img)
            Me.addb.draw(g, 0, 0, Nothing)
        End Using
        Me.addb.nB = x3
    End Sub
End Class
