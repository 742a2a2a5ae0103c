Imports vpwidget
Public Class gpSync
    Inherits visualParam
    Public Overrides Sub getcode(ByRef c2 As String, ByRef rval As String)
        rval = value
    End Sub
    Public Overrides Function createMyForm() As hform
        Return New uiSync(mblock)
    End Function
    Public Overrides Sub draw(g As Graphics, x As Integer, y As Integer)
        g.FillRectangle(Brushes.Yellow, x, y, 29, 19)
        g.DrawString(value, vplib.Globals.bfont, Brushes.Black, x, y)
    End Sub
    ''' <summary>
    ''' The value is the start time of the last timed_task in the chain or, with none yet (a file
    ''' being read), the seconds given.
    ''' </summary>
    Public Overrides Sub setvalue(newvalue As String)
        Dim t As Integer = CInt(vpwidget.globals.pval(newvalue) * 1000)
        Dim b = mblock.nB(0)
        Do While Not (b Is Nothing)
            If (b.l.clas = "block.timed_task") Then
                t = vpwidget.globals.vali(b.bParam(0).value)
            End If
            b = b.nB(0)
        Loop
        ' Same tenths truncation as the dialog, so 12345 becomes "12.3".
        value = String.Format("{0:f1}", (t \ 100) / 10)
    End Sub
    Public Overrides Sub measure()
        size.Width = 29
        size.Height = 19
    End Sub
End Class
