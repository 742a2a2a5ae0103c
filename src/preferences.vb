''' <summary>
''' Dialog for three stored settings: two yes/no flags shown as combo box choices, and a scale
''' picked from a fixed list. Values are read into the controls when the form loads, whether through
''' the form's Load event or the hform load method. They are written back only when OK is pressed;
''' Cancel closes without saving.
''' </summary>
Public Class preferences
    Implements vpwidget.hform

    Public Event hclose() Implements vpwidget.hform.hclose
    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        ' Raised after the base close, so hclose listeners see the window already closed.
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements vpwidget.hform.load
        settings_Load(Nothing, Nothing)
    End Sub

    Private Sub settings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The two flags map in opposite directions: tv true selects index 0, while noconduit true
        ' selects index 1.
        ComboBox1.SelectedIndex = If(vplib.Globals.getflag("tv"), 0, 1)
        ComboBox2.SelectedIndex = If(vplib.Globals.getflag("noconduit"), 1, 0)
        Dim s As String = vplib.Globals.getstr("scale")
        ' A stored scale that is not in the list falls back to the first item.
        scal.SelectedIndex = If(scal.Items.Contains(s), scal.Items.IndexOf(s), 0)
    End Sub

    Private Sub save()
        vplib.Globals.setflag("tv", ComboBox1.SelectedIndex = 0)
        vplib.Globals.setflag("noconduit", ComboBox2.SelectedIndex = 1)
        vplib.Globals.savemy("scale", scal.Items(scal.SelectedIndex).ToString)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        save()
        Me.close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.close()
    End Sub

    Sub focus() Implements vpwidget.hform.focus

    End Sub

End Class
