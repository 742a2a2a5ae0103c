' Lets the user manage the entries in vpwidget.globals.extd.devices. The list handler rebuilds the
' ListBox text together with a parallel List(Of compilerC) kept in ListBox1.Tag. The add, remove
' and make-active handlers change shared globals and then call that handler again to refresh the
' list.
Imports vpwidget

Public Class Dialog1

    ' OK 
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ' Cancel Button
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listB.Click
        ListBox1.Items.Clear()

        ' Built in the same order as the ListBox items, so item i and li(i) always refer to the
        ' same device.
        Dim li As New List(Of compilerC)

        For Each ends As compilerC In vpwidget.globals.extd.devices.Values
            ListBox1.Items.Add(ends.tostr())
            li.Add(ends)
        Next

        ' Later handlers use this list to map SelectedIndex back to the device object.
        ListBox1.Tag = li

    End Sub

    Private Sub addB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addB.Click

        vpwidget.globals.extd.switchdevice("", "Default")
        vpwidget.globals.d.nick = newNick.Text
        ' The Nothing arguments are fine because the handler uses neither sender nor e.
        Button1_Click(Nothing, Nothing)

    End Sub

    Private Sub linkB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles linkB.Click
        ' Until the list is filled and a device picked, SelectedIndex is -1.
        If ListBox1.SelectedIndex < 0 Then Return
        MsgBox("Linked" & DirectCast(ListBox1.Tag, List(Of compilerC))(ListBox1.SelectedIndex).nick)
    End Sub

    Private Sub removeB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles removeB.Click
        If ListBox1.SelectedIndex < 0 Then Return
        ' The selected entry's nick is used as the key to remove.
        vpwidget.globals.extd.devices.Remove(DirectCast(ListBox1.Tag, List(Of compilerC))(ListBox1.SelectedIndex).nick)
        Button1_Click(Nothing, Nothing)
    End Sub
    Private Sub makeactiveB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles makeactiveB.Click
        If ListBox1.SelectedIndex < 0 Then Return
        ' The selected object itself becomes globals.d.
        vpwidget.globals.d = DirectCast(ListBox1.Tag, List(Of compilerC))(ListBox1.SelectedIndex)
        Button1_Click(Nothing, Nothing)
    End Sub

    Private Sub zerob_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles zerob.Click
        compilerC.mapc.domaps()
    End Sub
End Class
