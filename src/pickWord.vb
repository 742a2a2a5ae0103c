''' <summary>
''' Lets the user choose a speech file name for a param. The constructor shows the param's current
''' value in fileN, browse replaces it with a picked file's name minus its .say.spin ending, and OK
''' passes the text to updatecode. Every exit goes through close, which closes the form and then
''' raises hclose.
''' </summary>
Public Class pickWord
    Implements vpwidget.hform
    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub
    Public Sub load() Implements vpwidget.hform.load
    End Sub
    Public Event hclose() Implements vpwidget.hform.hclose
    Dim mp As param
    Public Sub New(ByVal c As param)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mp = c
        Me.fileN.Text = mp.value
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            mp.updatecode(fileN.Text, False)
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception

            ' Errors go to handleParam and leave DialogResult unset, yet the form still closes
            ' below.
            handleParam(ex, "speech")
        End Try
        Me.close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.close()
    End Sub

    Private Sub browseB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles browseB.Click
        Dim s As String
        Dim filter As String
        s = vplib.Globals.getFile("", pcmb(mediadir, fileN.Text) & ".say.spin", "Speech File (*.say.spin)|*.say.spin|All Files(*.*)|*.*", True)
        If (s = "") Then
            Return
        End If
        filter = IO.Path.GetFileNameWithoutExtension(s)
        ' For "greet.say.spin", GetFileNameWithoutExtension gives "greet.say", and dropping four
        ' characters leaves "greet".
        If filter.EndsWith(".say") Then filter = filter.Substring(0, filter.Length - 4)
        fileN.Text = filter
    End Sub

    Public Sub focus() Implements vpwidget.hform.focus

    End Sub
End Class
