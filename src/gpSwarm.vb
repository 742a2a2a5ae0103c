' Holds a string of the form name=…,map[…] and draws it through uiSwarm. Each time the string
' changes, measure makes the named device the global current one and ties it to the current tab.
' It then hands the map part and this parameter to that device's map, and sizes the box from the
' map's counts. draw and drawdynamic paint from the position kept in s and that device's map, so
' measure has to run first.
Imports vpwidget

Public Class gpSwarm
    Inherits visualParam
    Dim s As uiSwarm.swcfg
    Dim oldv As String
    Public Overrides Function createMyForm() As hform
        Return New uiSwarm
    End Function

    Public Overrides Function setvalue(_value As String, _throwex As Boolean) As String
        value = _value
        Return value
    End Function

    Public Overrides Sub drawdynamic(g As Graphics)
        uiSwarm.draw(g, s, vpwidget.globals.d.map)
    End Sub

    Public Overrides Sub draw(g As Graphics, x As Integer, y As Integer)
        g.FillRectangle(Brushes.Yellow, x, y, size.Width, size.Height)
        s.x = x
        s.y = y
        If mblock.islib Then Exit Sub

        uiSwarm.draw(g, s, vpwidget.globals.d.map)
    End Sub

    Public Overrides Sub measure()
        ' Runs only on a changed value, so the device switching below happens once per edit rather
        ' than on every layout pass.
        If oldv = value Then Exit Sub
        oldv = value
        Dim mc As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(value, "name=(.+),map\[(.*)\]")
        Dim vals As String = mc.Groups(2).Value
        Dim name As String = mc.Groups(1).Value
        ' A tab with no device yet takes the current one. A device nicked Default is first removed
        ' from the list; a device with another nick is switched away. A tab that already has a
        ' device reuses it when the nick matches, and otherwise switches and rebinds.
        If globals.curTab.myd Is Nothing Then
            If vpwidget.globals.d.nick = "Default" Then
                vpwidget.globals.extd.devices.Remove(vpwidget.globals.d.nick)
                vpwidget.globals.extd.switchdevice(vpwidget.globals.d.name, name)
            Else
                If vpwidget.globals.d.nick <> name Then
                    vpwidget.globals.extd.switchdevice(vpwidget.globals.d.name, name)
                End If
            End If
            globals.curTab.myd = vpwidget.globals.d
        Else
            If (globals.curTab.myd.nick = name) Then
                vpwidget.globals.d = globals.curTab.myd
            Else
                vpwidget.globals.extd.switchdevice(vpwidget.globals.d.name, name)
                globals.curTab.myd = vpwidget.globals.d
            End If
        End If


        vpwidget.globals.d.map.mapstr = vals
        vpwidget.globals.d.map.param = Me
        s.dist = 50
        s.ht = vplib.Globals.bfont.Height
        ' With three devToVar entries the width is 50*(3+1)+6 = 206.
        size.Width = s.dist * (vpwidget.globals.d.map.devToVar.Count + 1) + 6
        size.Height = (vpwidget.globals.d.map.varl.Count + 1) * s.ht + 1
    End Sub

End Class
