''' <summary>
''' Edits the ui_cont number and ui_pm flag in globals, applying each change as soon as it is made
''' and asking globals.sheet to refresh with "p". The load method and the form's Load event both
''' copy the current globals into the controls. Because changes are already applied, OK and Cancel
''' both just close.
''' </summary>
Public Class preferences2
    Implements vpwidget.hform

    Public Event hclose() Implements vpwidget.hform.hclose
    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub
    Public Sub load() Implements vpwidget.hform.load
        preferences2_Load(Nothing, Nothing)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' Runs on every keystroke, so the value goes through vali each time.
        globals.ui_cont = vpwidget.globals.vali(TextBox1.Text)
        globals.sheet.doUrefresh("p")
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        globals.ui_pm = CheckBox1.Checked
        globals.sheet.doUrefresh("p")
    End Sub

    Private Sub preferences2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting these controls can raise their change handlers, which write the same values back
        ' and refresh the sheet.
        TextBox1.Text = globals.ui_cont.ToString
        CheckBox1.Checked = globals.ui_pm
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Does not undo edits, which were already written to globals.
        close()
    End Sub

    Sub focus() Implements vpwidget.hform.focus

    End Sub
End Class
