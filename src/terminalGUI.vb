Imports System.Drawing
Imports System.Windows.Forms
Imports GUIBase

Public Class terminalGUI
    Inherits vpGUI
    Public WithEvents te As New vplib.texted(vplib.Globals.bcfont)

    Public Sub New()

        sprites.init(2)
    End Sub

    Public Overrides Function onMove(ByVal p As Point) As moveres
        Dim mr = MyBase.onMove(p)
        If mr.mode = 0 Then mr.mode = 1000 ' dont allow direct move, otherwise terminal params will not be changed and drag does nothing
        Return mr
    End Function

    ' clicking the terminal means obtain control
    Public Overrides Sub OnClick(p As Point)
        needControl()
    End Sub

    Public Overrides Sub makeControl()
        ctrl = te
        te.startctrl()
    End Sub

    Public Overrides Sub rmControl()
        te.endctrl()
        ctrl = Nothing
    End Sub

    Public Overrides Sub activate()
        te.init()
        te.clear(True)
        MyBase.activate()
    End Sub


#Disable Warning IDE0060 ' Remove unused parameter
    Public Sub mh(sender As Object, e As MouseEventArgs)
        Dim arg As New MouseEventArgs(e.Button, e.Clicks, e.X + rct.X, e.Y + rct.Y, e.Delta)
        ' dont need the dialog stuff from vpGUI
        CType(Me, GUIBase.gui).setMouseEvent(sender, arg)

    End Sub
#Enable Warning IDE0060 ' Remove unused parameter


    Public Overrides Sub deactivate()
        te.deactivate()
    End Sub

    Public Overrides Function updateDynamic() As Boolean
        Return te.doupd()
    End Function

    Public Overrides Sub clear()
        te.clear(True)
    End Sub


#Disable Warning IDE0060 ' Remove unused parameter
    Public Overrides Function drawDynamic(g As Graphics) As Boolean
#Enable Warning IDE0060 ' Remove unused parameter
        If ctrl IsNot Nothing Then Return 0

        te.rect(rct)

        te.draw(g)
    End Function


End Class
