''' <summary>
''' Dialog for choosing the 3D widget's model and title, read from and written to the gp3d held in
''' Tag, so Tag must be set before load runs. OK stores both values and loads the model into the
''' view. Cancel only closes, and both buttons raise hclose through close.
''' </summary>
Public Class ui3dform
    Implements vpwidget.hform

    Public Event hclose() Implements vpwidget.hform.hclose

    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements vpwidget.hform.load
        Dim models As String = "Hexabot,Robot Arm,SCARA"
        For Each m As String In models.Split(",")
            modelC.Items.Add(m)
            If m = CType(Me.Tag, gp3d).cmodel Then
                modelC.SelectedItem = m
            End If
        Next m
        ' A model file name ending in .obj becomes a fourth entry at index 3.
        If CType(Me.Tag, gp3d).cmodel.EndsWith(".obj") Then
            modelC.Items.Add(CType(Me.Tag, gp3d).cmodel)
            modelC.SelectedIndex = 3
        End If
        titleT.Text = CType(Me.Tag, gp3d).ctitle

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        With CType(Me.Tag, gp3d)
            .ctitle = titleT.Text
            ' With nothing selected in the list, the typed text is used as the model.
            .cmodel = If(modelC.SelectedIndex = -1, modelC.Text, modelC.Items(modelC.SelectedIndex).ToString)
            uiarmm.uu.newmodel(.cmodel)
        End With
        Me.close()
    End Sub
    Public Sub focus() Implements vpwidget.hform.focus
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.close()
    End Sub


End Class
