' Implements a dialog that edits a dsoGUI's title, its viewed variables (at most two), a timescale
' and per-variable min/max or autoscale limits. load saves the original config and title from the
' form's Tag, and setV parses a config string into the controls and the chL table. Each edit
' rebuilds a config string in gets and pushes it with mg.upd. OK stores the parameters, and Cancel
' restores the saved pair. The ready flag mutes the handlers while code changes controls, so setV
' must run before edits take effect.
Imports vpwidget

Public Class dsoUI : Implements hform
    ''' <summary>
    ''' Scale settings for one variable; when auto is True, min and max are left out of the
    ''' generated string.
    ''' </summary>
    Private Structure chI
        Dim auto As Boolean, min, max As Double
    End Structure
    Public Event hclose() Implements hform.hclose
    ''' <summary>
    ''' The config and title captured by load, so that Cancel can put them back.
    ''' </summary>
    Dim oc, ot As String
    Dim mg As dsoGUI
    Dim ready As Boolean
    ''' <summary>
    ''' Keyed by variable name; entries stay after a variable is unchecked, but gets only reads the
    ''' checked ones.
    ''' </summary>
    Dim chL As New Dictionary(Of String, chI)

    Public Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()

    End Sub
    Public Sub load() Implements hform.load
        With CType(Me.Tag, dsoGUI)
            oc = .cfgs
            ot = .title
        End With

    End Sub


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        close()
        With CType(Me.Tag, dsoGUI)
            ' A config equal to the "dso" default is stored as an empty string instead.
            If .cfgs > "" Then
                If .cfgs = d.cfg.defaultcfg("dso") Then .cfgs = ""
            End If
            .setparam("cfg", .cfgs)
            .setparam("title", .title)
        End With

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        close()
        With CType(Me.Tag, dsoGUI)
            .cfgs = oc
            .title = ot
            ' Reapplies the restored config and title to the graph.
            .cfg()
        End With

    End Sub
    Public Sub setV(ByVal c As String, ByVal t As String, ByVal m As dsoGUI)
        mg = m
        titleT.Text = t

        Dim x, v As String, dc As String = ""
        Dim vL As New List(Of String)
        Dim nd As Integer
        Dim info As chI
        Dim dd As Dictionary(Of String, String)
        With d.cfg.parsedetail(c)
            If .ContainsKey("view") Then
                For Each x In d.cfg.splitparens(d.cfg.stripBracket(.Item("view")))

                    dd = d.cfg.parsenamedetail(x, dc)
                    ' Entries that yield an empty name are skipped entirely.
                    If dc = "" Then Continue For
                    vL.Add(dc)
                    ' An entry with no details gets no chL entry, so getauto and the scale tab
                    ' treat it as autoscale.
                    If dd Is Nothing Then Continue For
                    info = New chI
                    info.auto = True
                    ' Either key turns autoscale off, and a missing bound stays 0; "(min=5)" gives
                    ' min 5, max 0.
                    If dd.ContainsKey("min") Then info.auto = False : info.min = val(dd.Item("min"))
                    If dd.ContainsKey("max") Then info.auto = False : info.max = val(dd.Item("max"))
                    chL.Item(dc) = info

                Next
            End If
            For Each v In UIcodeGen.varsAll
                varL.Items.Add(v, vL.Contains(v))
            Next
            timeC.Items.AddRange(extd.getTimes)
            ' Falls back to "1s" when no timescale is given, and to the first entry when that
            ' value is not in the list.
            nd = Array.IndexOf(extd.getTimes, If(.ContainsKey("timescale"), .Item("timescale"), "1s"))
            timeC.SelectedIndex = If(nd > -1, nd, 0)
        End With
        ' Set only at the end so that control events fired while filling are ignored.
        ready = True
    End Sub
    Private Function getauto(ByVal s As String) As String
        Dim info As chI
        If Not chL.ContainsKey(s) Then Return ""
        info = chL.Item(s)
        If info.auto Then Return ""
        ' For example min=0, max=12.345 gives "(min=0,max=12.345)"; autoscale adds nothing.
        Return String.Format("(min={0},max={1})", info.min, info.max)
    End Function
    ''' <summary>
    ''' Each checked name gets its getauto suffix, for example A with limits 0 and 10 becomes
    ''' "A(min=0,max=10)".
    ''' </summary>
    Private Function gets() As String
        Dim y As New List(Of String)

        For Each d As String In varL.CheckedItems
            y.Add(d + getauto(d))
        Next
        Return String.Format("view=[{0}],timescale={1}", joinc(y, ","), timeC.Text)
    End Function

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mtab.SelectedIndexChanged
        ' Index 1 is the scale tab; it is rebuilt from the currently checked variables on every
        ' visit.
        If mtab.SelectedIndex <> 1 Then Exit Sub
        ready = False
        varC.Items.Clear()
        minT.Text = ""
        maxT.Text = ""
        If varL.CheckedItems.Count = 0 Then
            warn.Visible = True
            ready = True
            Exit Sub
        End If
        warn.Visible = False
        For Each d As String In varL.CheckedItems
            varC.Items.Add(d)
        Next
        varC.SelectedIndex = 0
        ready = True
        ' Called directly because the handler returned early while ready was False during the
        ' SelectedIndex assignment.
        varC_SelectedIndexChanged(Nothing, Nothing)


    End Sub

    Private Sub varC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles varC.SelectedIndexChanged
        If Not ready Then Exit Sub
        Dim S As String = varC.SelectedItem.ToString
        ' Stops scaleChanged from writing the loaded values back as a user edit.
        ready = False
        If Not chL.ContainsKey(S) Then
            autoC.Checked = True
            minT.Text = ""
            maxT.Text = ""
        Else
            With chL.Item(S)
                autoC.Checked = .auto
                minT.Text = .min.ToString
                maxT.Text = .max.ToString
            End With
        End If
        ready = True
    End Sub

    Private Sub scaleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles maxT.TextChanged, minT.TextChanged, autoC.CheckedChanged
        If Not ready Then Exit Sub
        If varC.SelectedItem Is Nothing Then Exit Sub
        Dim info As chI
        ' Typing a bound turns autoscale off; val reads non-numeric text as 0.
        If sender IsNot autoC Then autoC.Checked = False
        info.auto = autoC.Checked
        info.min = val(minT.Text)
        info.max = val(maxT.Text)
        chL.Item(varC.SelectedItem.ToString) = info
        titleT_TextChanged(Nothing, Nothing)
    End Sub

    Private Sub titleT_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles titleT.TextChanged, timeC.SelectedIndexChanged
        If Not ready Then Exit Sub
        mg.upd(titleT.Text, gets())
    End Sub

    Private Sub varL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles varL.SelectedIndexChanged
        If Not ready Then Exit Sub
        ' A third check is undone right away, using SelectedIndex as the item that was just
        ' clicked.
        If varL.CheckedItems.Count < 3 Then
            mg.upd(titleT.Text, gets())
        Else
            ready = False
            extd.msg("You can only graph 2 items in a single graph. You can add additional graphs if you need them.", "Error")
            varL.SetItemChecked(varL.SelectedIndex, False)
            ready = True
        End If

    End Sub

    Public Sub focus() Implements hform.focus

    End Sub
End Class
