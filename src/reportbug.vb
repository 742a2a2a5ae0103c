' Collects a bug description and author name in a dialog, sends them with a trace to
' vplib.Globals.upload on OK, and then closes; Cancel only closes. Both buttons call close, which
' closes the form and then raises hclose.
Imports vpwidget

Public Class reportbug
    Implements hform
    Public Event hclose() Implements hform.hclose

    Public Sub close() Implements hform.close
        MyBase.Close()
        ' Raised after MyBase.Close, so handlers see the form already closed.
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements hform.load

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Label2.Visible = True
        ' Refresh paints Label2 now, before the upload runs on this same thread.
        Label2.Refresh()
        Dim arr As New Dictionary(Of String, String)
        Dim url As String = "http://bugreports.example/download/mail.php"
        arr("bug") = descT.Text
        arr("author") = authorT.Text
        arr("trace") = vplib.Globals.getTrace()
        arr("magic421") = ""
        vplib.Globals.upload(arr, url)
        ' Calls this class's close rather than MyBase.Close, so hclose is still raised.
        Me.close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.close()
    End Sub
    Public Sub focus() Implements hform.focus

    End Sub
End Class
