' Provides a comment-editing dialog and the diagram parameter it edits. Loading the dialog creates
' one editcomment control and fills it from the gpComment held in Tag, or from the form's Name
' when Tag holds none. OK hands the edited text back through that Tag's newvalue, then closes.
' gpComment passes drawing, hovering and clicking to its commentD, which it reparses from the
' value on every setvalue and measure; its generated code is just the raw value.
Imports vpwidget
Imports vplib
Public Class uiComment
    Implements hform
    Public Event hclose() Implements hform.hclose

    Private bus As Boolean
    Private mtb As editcomment

    Public Sub close() Implements hform.close
        ' The form closes before hclose is raised, so listeners only react once the dialog is
        ' gone.
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements hform.load
        Call uiComment_Load(Nothing, Nothing)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'get text
        Dim s As String = mtb.gettxt()
        ' Tag must hold a gpComment by now; unlike the load path, there is no fallback here.
        CType(Tag, gpComment).newvalue(s)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.close()
    End Sub

    ' Puts the comment editor above the buttons and fills it with the parameter's text.
    Private Sub uiComment_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The editor is built only once, so calling load again re-fills the same control instead
        ' of stacking new ones.
        If mtb Is Nothing Then
            mtb = New editcomment
            mtb.Location = New Point(8, 8)
            ' This leaves an 8-pixel margin on each side: a 300-wide client area with the panel at
            ' 200 gives a 284 by 184 editor.
            mtb.Size = New Size(ClientSize.Width - 16, TableLayoutPanel1.Top - 16)
            mtb.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
            TableLayoutPanel1.Parent.Controls.Add(mtb)
        End If
        Dim gp As gpComment = TryCast(Tag, gpComment)
        mtb.init(If(gp IsNot Nothing, gp.value, Name), curTab.dir)
    End Sub

    Public Sub focus() Implements hform.focus
        ' Selecting everything first lets typing replace the old comment; load must already have
        ' created mtb.
        mtb.textb.SelectAll()
        mtb.textb.Focus()
    End Sub
End Class
Public Class gpComment
    Inherits visualParam
    Dim c As Color = Color.Black
    Public md As New commentD()

    Public Overrides Sub getcode(ByRef c2 As String, ByRef rval As String)
        rval = value
    End Sub

    Public Overrides Function createMyForm() As hform
        Dim u As New uiComment
        ' A "code" parameter gets the same dialog, only retitled.
        If type = "code" Then
            u.Text = "Code editor"
        End If
        Return u
    End Function

    Public Overrides Sub draw(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        md.draw(g, x, y)
    End Sub

    Public Overrides Function hover(ByVal x As Integer, ByVal y As Integer) As System.Windows.Forms.Cursor
        Return md.hover(x, y)
    End Function

    Public Overrides Function click(ByVal x As Integer, ByVal y As Integer) As [Boolean]
        Return md.click(x, y).click
    End Function

    Public Overrides Sub setvalue(ByVal newvalue As String)
        value = newvalue
        md.parse(value, type = "code", curTab.dir)
    End Sub

    Public Overrides Sub measure()
        ' Reparsing before reading dx and height keeps the size in step with the current value.
        md.parse(value, type = "code", curTab.dir)
        size.Width = md.dx
        size.Height = md.height
    End Sub
End Class
