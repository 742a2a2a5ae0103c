' Shows a graph whose settings come from a configuration string; when connected with no string
' set, the default "dso" string is used. activate registers vp as the only plot, sets the
' timescale and applies the configuration. Clicking the title opens a dialog that calls upd. Each
' dynamic draw shows a message or updates the graph, then paints.
Imports GUIBase
Imports vpwidget

Public Class dsoGUI
    Inherits vpGUI

    Public cfgs As String


    Overrides Sub activate()
        ' Adds vp only when the plot list is empty, so calling activate again does not add it
        ' twice.
        If vp.mygraph.plots.Count = 0 Then
            vp.mygraph.plots.Add(vp)
        End If
        vp.mygraph.timescale = 0.1
        cfg()

        MyBase.activate()
    End Sub

    Sub New()
        sprites.init(2)
        vpwidget.globals.extd.autoscaledelay = 1

        titleParam.f = AddressOf docl

    End Sub

    Private Sub docl(ByVal p As Point, ByVal m As Integer)
        Using dp As New dsoUI()
            dp.Tag = Me
            dp.setV(cfgs, Me.title, Me)
            mm.showdialog2(dp)
        End Using
    End Sub

    Sub upd(ByVal t As String, ByVal c As String)
        Me.title = t
        Me.cfgs = c
        cfg()
    End Sub

    Public Overrides Sub cfg()
        ' Any exception from parsing or applying is swallowed, so cfg never throws to activate,
        ' upd or updateParameter.
        Try
            ' An empty string is replaced only while connected; otherwise it is parsed as it is.
            If (d.connected AndAlso cfgs = "") Then
                cfgs = d.cfg.defaultcfg("dso")
            End If
            vp.mygraph._frcfg(d.cfg.parsedetail(cfgs))

        Catch
        End Try
    End Sub

    Public Overrides Sub updateParameter(ByVal item As String, ByVal value As Object)
        Select Case item
            Case "cfg"
                ' The value is unescaped before it is stored, then applied at once.
                cfgs = d.cfg.unesc(value)
                cfg()

            Case Else
                MyBase.updateParameter(item, value)
        End Select

    End Sub

    Function drawVid() As Boolean


    End Function

    Public Overrides Function drawDynamic(ByVal g As Graphics) As Boolean


        ' Without live values, returns False without touching the graph.
        If Not d.livevalues Then
            g.DrawString(d.whenshown, myFont, Brushes.Black, rct.X, rct.Y)
            g.DrawString("to display graph", myFont, Brushes.Black, rct.X, rct.Y + 20)
            Return False
        End If

        Dim gp As vpwidget.graphV = vp.mygraph
        Dim dp As Boolean

        With gp
            .myd = d

            .initLoop()

            .doStats()

            ' Prettify runs only in grmode 0, after nextAutoScale has passed and when the global
            ' mode is not 1; otherwise dp stays False.
            If (.grmode = 0 AndAlso .nextAutoScale < Now AndAlso vpwidget.globals.extd.mode <> 1) Then

                dp = .doPrettify()


            End If

        End With

        vp._PaintImgF(g)

        Return dp
  
    End Function

End Class
