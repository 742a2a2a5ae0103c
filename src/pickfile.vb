''' <summary>
''' Lets the user choose a file name of the type given as t for a param. typ supplies the extension
''' and filter for browse and the label passed to handleParam on errors. OK stores the text through
''' updatecode, and close raises hclose after closing the form.
''' </summary>
Public Class pickfile
    Implements vpwidget.hform
    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub
    Public Sub load() Implements vpwidget.hform.load
    End Sub
    Public Event hclose() Implements vpwidget.hform.hclose
    Dim mp As param
    Dim typ As String
    Public Sub New(ByVal c As param, ByVal t As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mp = c
        typ = t
        Me.fileN.Text = mp.value
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            mp.updatecode(fileN.Text, False)

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.close()
        Catch ex As Exception
            ' Close sits inside the Try, so a failed update leaves the dialog open for the user to
            ' correct.
            handleParam(ex, typ)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.close()
    End Sub

    Private Sub browseB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles browseB.Click
        Dim s As String
        s = vplib.Globals.getFile("", pcmb(mediadir, fileN.Text) & "." & typ, typ & " File (*." & typ & ")|*." & typ & "|All Files(*.*)|*.*", True)
        If (s = "") Then
            Return
        End If
        ' Only the last extension is removed: with typ "wav", "intro.wav" gives "intro".
        fileN.Text = IO.Path.GetFileNameWithoutExtension(s)
    End Sub

    Public Sub focus() Implements vpwidget.hform.focus

    End Sub
End Class
