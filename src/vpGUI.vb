Imports System.Drawing
Imports System.Windows.Forms
Imports vpwidget, GUIBase

Public Class vpGUI
    Inherits wizardgui
    Protected vp As New wc

    ''' <summary>
    ''' Gives the widget a fresh graphV, the shared font and a black brush before base init runs.
    ''' </summary>
    Public Overrides Sub init()
        mySheet = globals.sheet
        If vp IsNot Nothing Then
            vp.mygraph = New graphV()
            With vp
                .fontP = vplib.Globals.bfont
                .br = New SolidBrush(Color.Black)
            End With
        End If
        MyBase.init()
    End Sub

    Public Overrides Sub activate()
        ' Moves the content down by one font line plus five pixels.
        yoff = myFont.Height + 5
    End Sub

    Public Overrides Function updateDynamic() As Boolean
        Return 1
    End Function

    Public Overrides Sub updateParameter(ByVal name As String, ByVal value As Object)
        If name = "title" Then
            ' The title is unescaped through the config and kept out of the base handler.
            title = vpwidget.globals.d.cfg.unesc(CStr(value))
            Exit Sub
        End If
        MyBase.updateParameter(name, value)
    End Sub

    ' the plot takes the content area of the block
    Public Overrides Sub drawStatic(ByVal g As Graphics)
        MyBase.drawStatic(g)
        ' Takes rct after the base draw has laid out the block.
        vp.bounds = rct
    End Sub

    Public Overrides Function drawDynamic(ByVal g As Graphics) As Boolean
        ' Paints the plot every cycle, since updateDynamic always returns 1.
        vp._PaintF(g)
    End Function

End Class
