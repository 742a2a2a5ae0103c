Imports vpwidget
''' <summary>
''' The wizard of a visual parameter that is one plain value (gpMove, gpOpenCV): a text box with OK
''' and Cancel. OK gives the text to the parameter in Tag.
''' </summary>
Public Class uiValue
    Inherits Form
    Implements hform
    Public Event hclose() Implements hform.hclose
    Public valueT As New TextBox
    Private OK_Button As New Button, Cancel_Button As New Button

    Public Sub New(title As String, label As String)
        Text = title
        ClientSize = New Size(300, 110)
        Dim l As New Label With {.Text = label, .Location = New Point(10, 10), .AutoSize = True}
        valueT.SetBounds(10, 30, 280, 20)
        OK_Button.Text = "OK" : OK_Button.SetBounds(130, 60, 75, 23)
        Cancel_Button.Text = "Cancel" : Cancel_Button.SetBounds(215, 60, 75, 23)
        AddHandler OK_Button.Click, AddressOf OK_Button_Click
        AddHandler Cancel_Button.Click, Sub() close()
        Controls.AddRange({l, valueT, OK_Button, Cancel_Button})
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
    End Sub

    Public Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements hform.load
        valueT.Text = Name
    End Sub

    Public Sub focus() Implements hform.focus
        valueT.SelectAll()
        valueT.Focus()
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs)
        CType(Tag, visualParam).newvalue(valueT.Text)
        close()
    End Sub
End Class
