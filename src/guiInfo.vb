''' <summary>
''' Dialog that edits pifo's hardware, tags and description in three text boxes. Loading copies the
''' fields into the boxes, OK copies them back before closing, and Cancel closes without saving.
''' close raises hclose after closing the form, and load runs the Load handler directly.
''' </summary>
Public Class guiInfo

    Public Event hclose() Implements vpwidget.hform.hclose


    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements vpwidget.hform.load
        guiInfo_Load(Nothing, Nothing)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        pifo.hardware = TextBox1.Text
        pifo.tags = TextBox2.Text
        pifo.description = TextBox3.Text
        close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        close()
    End Sub

    Private Sub guiInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = pifo.hardware
        TextBox2.Text = pifo.tags
        TextBox3.Text = pifo.description
    End Sub

    Public Sub focus() Implements vpwidget.hform.focus
    End Sub
End Class
