' Turns the comma-separated variable list in the block's first parameter into a timed tween.
' createMyForm keeps one waypoint track per variable for the editor, draw previews those tracks,
' and getcode emits a procedure that steps through time states and blends every variable between
' neighbouring waypoints. Generated names carry the tween id so several tweens can coexist.
Imports vpwidget
Imports System.Windows.Forms

Public Class gpTween
    Inherits visualParam

    Dim mt As New uiTween.tweenLC

    Public Overrides Function createMyForm() As hform
        Dim u As New uiTween
        mt.vars = mblock.bParam(0).value.Split(",")
        u.mtl = mt
        ' At most four variables are kept; a longer list is cut back to its first four.
        If u.mtl.vars.Length > 4 Then ReDim Preserve u.mtl.vars(3)

        'set the var name list, change #waypoints
        u.indepC.Tag = Nothing
        Dim nv As Integer = u.mtl.vars.Length
        ' The old count is the number of tracks, plus one when dep is set; e.g. two tracks with
        ' dep set give 3, so three variables cause no resize.
        Dim ov As Integer = mt.i.Count + If(u.mtl.dep, 1, 0)
        If nv <> ov Then
            u.mtl.dep = False
            ov = mt.i.Count
            'resize
            If nv < ov Then
                ' Removing at index nv each pass drops the surplus from the end; e.g. four tracks
                ' and two variables removes index 2 twice.
                For i As Integer = 1 To ov - nv
                    mt.i.RemoveAt(nv)
                Next
            End If
            If nv > ov Then
                For i As Integer = 1 To nv - ov
                    Dim tc As New uiTween.tweenC
                    tc.waytxt = "0,0 50,50 100,100"
                    mt.i.Add(tc)
                Next
            End If
        End If


        u.indepC.Checked = Not u.mtl.dep
        u.indepC.Enabled = nv = 2
        u.indepC.Tag = True
        u.mst.Text = mt.ms.ToString
        u.rngT.Text = u.range
        u.mt = mt.i(0)

        Return u
    End Function
    Public Overrides Function getcode(ByRef ll() As String) As String()
        mt.vars = mblock.bParam(0).value.Split(",")
        Dim vv As String
        Dim p As New Dictionary(Of String, String)
        Dim s As New List(Of String)
        s.Add("var long _pos5,_state5,_start5 'var for tweening")
        s.Add("pri _inittween5  'init tween engine")
        s.Add("  _state5:=0 'tracks which points we're tweening")
        s.Add("  _start5:=cnt 'tracks when we started")
        Dim vv2 As New List(Of String)
        For Each vv In mt.vars
            vv2.Add("_" & vv & "ptr")
        Next
        s.Add(String.Format("pri _tween5({0})", joinc(vv2, ",")))
        s.Add("  repeat")
        ' _pos is the time elapsed in the current state scaled to 0..127, since the state's length
        ' is first divided by 128 (>>7); past 127 the next state begins.
        s.Add("    _pos5:=(cnt-_start5-_time5[_state5])/((_time5[_state5+1]-_time5[_state5])>>7)")
        s.Add("    if _pos5>127")
        s.Add("      _state5+=1")
        ' The last state is put in after the id, so its digits are not taken for the "5".
        Dim last As Integer = mt.prep(p) - 1
        s.Add("      if _state5>#")
        s.Add("        return false")
        s.Add("      next")
        ' Only the lines built so far get the placeholder swap, because the lines added after this
        ' embed variable names that could themselves contain "5" or "#".
        For i As Integer = 0 To s.Count - 1
            s(i) = s(i).Replace("5", mt.id.ToString).Replace("#", last.ToString)
        Next
        For Each vv In mt.vars
            ' Each variable mixes its values at the current and next state, weighted by _pos and
            ' shifted right 7; at _pos 64 with values 0 and 128 this gives (0*63+128*64)~>7 = 64.
            s.Add(String.Format("    long[_{0}ptr]:=(_val{1}{0}[_state{1}]*(127-_pos{1})+_val{1}{0}[_state{1}+1]*_pos{1})~>7", vv, mt.id))
        Next
        s.Add("    return true")
        s.Add("dat")
        s.Add(String.Format("_time{0} long {1}", mt.id, p("_time")))

        vv2.Clear()
        For Each vv In mt.vars
            s.Add(String.Format("_val{0}{1} long {2}", mt.id, vv, p(vv)))
            vv2.Add("@" & vv)
        Next
        ll = s.ToArray

        ' The caller gets two statements, split at the semicolon: the init call and a loop that
        ' runs while the tween procedure returns true.
        Dim res As String = String.Format("_inittween{0};repeat while _tween{0}({1})", mt.id, joinc(vv2, ","))
        Return res.Split(";".ToCharArray)
    End Function

    Public Overrides Sub getcode(ByRef c2 As String, ByRef rval As String)
        rval = "repeat"

    End Sub

    Public Overrides Sub draw(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        g.FillRectangle(Drawing.Brushes.Yellow, x, y, 39, 20)
        Dim i As Integer
        For Each tc As uiTween.tweenC In mt.i
            tc.draw(g, x, y, True, uiTween.tweenLC.col(i), 40, 20, mt.ms)
            i += 1
        Next
    End Sub

    Public Overrides Sub setvalue(ByVal newvalue As String)
        value = newvalue
        mt.waytxt = newvalue
    End Sub

    Public Overrides Sub measure()
        size.Width = 39
        size.Height = 19
    End Sub
End Class
