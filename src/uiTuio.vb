' Editor form for a gpTuio widget. On load the text box shows Name, and each edit goes at once to
' the widget held in Tag through newvalue, so OK and Cancel both only close the form and raise
' hclose.
Imports vpwidget

Public Class uiTuio
    Implements hform


    Public Event hclose() Implements hform.hclose
    Dim bus As Boolean

    Public Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub
    Public Sub load() Implements hform.load
        uiColor_Load(Nothing, Nothing)

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.close()
    End Sub


    Private Sub uiColor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        colorT.Text = Name
    End Sub

    Private Sub scoreT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles colorT.TextChanged
        ' Tag must hold a gpTuio, or the cast throws.
        CType(Tag, gpTuio).newvalue(colorT.Text)
    End Sub

    Public Sub focus() Implements vpwidget.hform.focus
    End Sub

End Class
