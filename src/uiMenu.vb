''' <summary>
''' Edits the menu value as a list of named choices, each a dictionary of details such as button,
''' code, and either options or min, max and step. Loading decodes the form's Name into the shared
''' chI and lists the choice names in choosev. The Tag on choosev tracks the choice on screen, so
''' switching choices or pressing OK first saves its fields back. OK then writes chI out as text and
''' passes it to the gpMenu held in the form's Tag.
''' </summary>
Public Class uiMenu
    Implements vpwidget.hform

    Structure chS
        Dim bt, min, max, stp As Integer
        Dim opt, code As String
        Dim cc As Dictionary(Of String, Dictionary(Of String, String))
    End Structure

    Private Shared chI As chS = Nothing

    Public Event hclose() Implements vpwidget.hform.hclose

    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements vpwidget.hform.load
        uiMenu_Load(Nothing, Nothing)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Save runs first so the fields on screen reach chI before tostr writes it out; with no
        ' entry shown there is nothing to save.
        If CStr(choosev.Tag) > "" Then save()
        tostr()
        Me.close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.close()
    End Sub
    ''' <summary>
    ''' Replaces cc.cc with a new dictionary, then parses each group from splitparens.
    ''' parsenamedetail returns the details and sets s to the name, so a repeated name keeps only
    ''' its last group.
    ''' </summary>
    Public Shared Sub decode(ByVal v As String, ByRef cc As chS)
        Dim s As String = ""
        cc.cc = New Dictionary(Of String, Dictionary(Of String, String))
        For Each x As String In vpwidget.globals.d.cfg.splitparens(v)
            Dim dd As Dictionary(Of String, String) = vpwidget.globals.d.cfg.parsenamedetail(x, s)
            cc.cc(s) = dd
        Next
    End Sub

    Private Sub uiMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        decode(Name, chI)
        For Each s As String In chI.cc.Keys
            choosev.Items.Add(s)
        Next
        ' This raises SelectedIndexChanged, which fills the fields. It is skipped if decode found no
        ' entries.
        If choosev.Items.Count > 0 Then choosev.SelectedIndex = 0
    End Sub

    Private Sub choosev_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles choosev.SelectedIndexChanged
        ' Tag is empty only before the first selection, when the fields hold nothing to save.
        If CStr(choosev.Tag) > "" Then save()
        Dim s As String = CStr(choosev.Items(choosev.SelectedIndex))
        choosev.Tag = s
        Dim cc As Dictionary(Of String, String) = chI.cc(s)

        button.Text = cc("button")
        ' An entry with options shows them and blanks the range. An entry without options must
        ' have min, max and step, or the indexer throws.
        If cc.ContainsKey("options") Then
            options.Text = cc("options")
            min.Text = ""
            max.Text = ""
            stept.Text = ""
        Else
            min.Text = cc("min")
            max.Text = cc("max")
            stept.Text = cc("step")
            options.Text = ""
        End If
        display.Text = cc("code")
    End Sub
    ' Adds the variable typed in newvar as a new choice (a 0..10 range) and selects it.
    Private Sub addv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addv.Click
        Dim s As String = newvar.Text.Trim
        If s = "" OrElse chI.cc.ContainsKey(s) Then Return
        Dim dd As New Dictionary(Of String, String)
        dd("button") = "" : dd("min") = "0" : dd("max") = "10" : dd("step") = "1" : dd("code") = ""
        chI.cc(s) = dd
        ' Add returns the new index. Selecting it saves the previous entry and shows this one.
        choosev.SelectedIndex = choosev.Items.Add(s)
    End Sub
    Private Sub save()
        Dim cc As Dictionary(Of String, String) = chI.cc(CStr(choosev.Tag))
        cc("button") = button.Text
        ' Blank options removes that key and stores the range. Otherwise any old range keys stay
        ' alongside the options.
        If options.Text.Trim > "" Then
            cc("options") = options.Text
        Else
            cc.Remove("options")
            cc("min") = min.Text
            cc("max") = max.Text
            cc("step") = stept.Text
        End If
        cc("code") = display.Text
    End Sub
    Private Sub tostr()
        Dim ss As New List(Of String)
        Dim ls As New List(Of String)
        For Each s As String In chI.cc.Keys
            ls.Clear()
            For Each kk As KeyValuePair(Of String, String) In chI.cc(s)
                ls.Add(String.Format("{0}={1}", kk.Key, kk.Value))
            Next
            ' For example, choice a with button=Go and code=x gives a(button=Go,code=x), and joinc
            ' then joins all the choices with commas.
            ss.Add(String.Format("{0}({1})", s, vpwidget.globals.joinc(ls, ",")))
        Next
        CType(Tag, gpMenu).newvalue(vpwidget.globals.joinc(ss, ","))

    End Sub

    Public Sub focus() Implements vpwidget.hform.focus

    End Sub
End Class
