''' <summary>
''' Settings dialog that shows the connected cogMc's sensor labels and edits simaddr through
''' TextBox1.
''' </summary>
Public Class cogmation
    ''' <summary>
    ''' Stays True until Load has filled TextBox1, so that assignment does not write back into
    ''' simaddr.
    ''' </summary>
    Private ign As Boolean = True
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        If CType(Me.Tag, Boolean) Then
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cogmation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Needs emu.bot to be a cogMc whose comm already exists.
        With CType(emu.bot, cogMc)
            .comm.getsensors()
            deviceL.Text = .getdev
            TextBox1.Text = simaddr
        End With

        ign = False
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If ign Then Exit Sub
        ' Each edit is stored at once, before OK or Cancel is pressed.
        simaddr = TextBox1.Text
    End Sub
End Class
