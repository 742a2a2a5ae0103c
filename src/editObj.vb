''' <summary>
''' Dialog that edits one list item whose Tag holds an objC: loadf copies the record and the item
''' text into the text boxes, OK writes them back, and Cancel changes nothing. Call loadf before
''' showing the dialog, or OK overwrites the record with the boxes' initial contents.
''' </summary>
Public Class editObj
    Public obj As ListViewItem

    Public Sub New(ByVal o As ListViewItem, ByVal t As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = t
        obj = o
    End Sub
    Public Sub loadf()
        ' Throws if the item's Tag is not an objC.
        With CType(obj.Tag, objC)
            mainT.Text = .main
            pubT.Text = .pubinit
            reqT.Text = .must
            catT.Text = .categ
            fileT.Text = .file
        End With
        namet.Text = obj.Text
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        With CType(obj.Tag, objC)
            .main = mainT.Text
            .pubinit = pubT.Text
            .must = reqT.Text
            .categ = catT.Text
            .file = fileT.Text
            .name = namet.Text
        End With
        ' Keeps the list's visible label in step with the record's new name.
        obj.Text = namet.Text
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
