' Implements the hform contract with an empty load and focus. OK and Cancel both call close, which
' closes the form and raises hclose so the owner can react.
Imports vpwidget
Public Class hardware_editall : Implements hform
    Public Event hclose() Implements hform.hclose

    Public Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements hform.load
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        close()
    End Sub

    Public Sub focus() Implements hform.focus

    End Sub
End Class
