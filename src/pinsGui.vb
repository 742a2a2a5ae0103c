Imports System.Windows.Forms
Imports GUIBase, vpwidget

Public Class pinsGui
    Inherits vpGUI

    Public Sub New()
        sprites.init(2)
    End Sub

    ''' <summary>
    ''' Sets the graph timescale to 1, and passes the config's lsa entry to the graph's _frcfg only
    ''' when that entry exists.
    ''' </summary>
    Public Overrides Sub cfg()
        Dim v = vp
        v.mygraph.timescale = 1.0
        If vpwidget.globals.d.cfg.hasEntry("lsa") Then v.mygraph._frcfg(vpwidget.globals.d.cfg.getEntry("lsa"))
    End Sub

End Class
