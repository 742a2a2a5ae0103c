Namespace vplib
    ' Helpers kept in extd.obj; each is told the phases of starting a run: 1 before the new
    ' connection, 2 after it is made, 3 after the cfg has been processed.

    ''' <summary>
    ''' The signal generator helper; it has nothing to do in the phases yet.
    ''' </summary>
    Public Class generator
        Inherits vpwidget.Extdata.doer
        Public Overrides Sub dothis(ByVal i As Integer, ByVal o As Object)
        End Sub
    End Class

    ''' <summary>
    ''' Keeps overview: the indexes in d.dat.ch of the variables that the values view shows, from
    ''' the "overview:view=[a,b]" cfg entry.
    ''' </summary>
    Public Class extra
        Inherits vpwidget.Extdata.doer
        Public overview As New List(Of Integer)

        Public Overrides Sub dothis(ByVal i As Integer, ByVal o As Object)
            Select Case i
                Case 1
                    overview.Clear()
                Case 3
                    overview.Clear()
                    Dim d = vpwidget.globals.d
                    If d.cfg.hasEntry("overview") Then
                        Dim e = d.cfg.getEntry("overview")
                        If Not e.ContainsKey("view") Then Return
                        For Each n As String In e("view").Trim("["c, "]"c).Split(","c)
                            Dim idx As Integer = d.dat.ch.FindIndex(Function(c) c.name = n.Trim)
                            If idx > -1 Then overview.Add(idx)
                        Next
                    Else
                        For idx As Integer = 0 To d.dat.ch.Count - 1
                            overview.Add(idx)
                        Next
                    End If
            End Select
        End Sub
    End Class
End Namespace
