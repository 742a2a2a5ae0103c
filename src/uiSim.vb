' Dialog for editing the simulator obstacle list. On load it shows the form's `Name` with each ";"
' turned into a line break. OK joins the lines back with ";", passes the text to the `gpSim`
' stored in `Tag` via `newvalue`, then closes and raises `hclose`.
Imports vpwidget

Public Class uiSim
    Implements hform
    Event hclose() Implements hform.hclose
    Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()

    End Sub
    Sub load() Implements hform.load
        uiMenu_Load(Nothing, Nothing)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' CRLF is replaced before LF, so a Windows line break becomes one ";" instead of two.
        CType(Me.Tag, gpSim).newvalue(TextBox1.Text.Replace(vbCrLf, ";").Replace(vbLf, ";"))
        Me.close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.close()
    End Sub

    Private Sub uiMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBox1.Text = Me.Name.Replace(";", vbCrLf)
    End Sub

    Sub focus() Implements hform.focus

    End Sub
End Class
