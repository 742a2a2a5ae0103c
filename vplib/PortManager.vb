Imports System.IO.Ports

Namespace vplib
    ''' <summary>
    ''' The port choice in the toolbar: lists this machine's serial ports and sets the port of
    ''' the current device.
    ''' </summary>
    Public Class PortManager
        Public Shared portdrop As ToolStripDropDownButton

        Public Shared Sub init(ByVal ts As ToolStrip)
            portdrop = New ToolStripDropDownButton()
            portdrop.ToolTipText = "Choose the serial port of the device"
            AddHandler portdrop.DropDownOpening, AddressOf fill
            fill(Nothing, Nothing)
            updateport()
            If ts IsNot Nothing Then ts.Items.Add(portdrop)
        End Sub

        ''' <summary>
        ''' a port choice that is not shown (no toolbar).
        ''' </summary>
        Public Shared Sub init(ByVal a As Object, ByVal b As Object)
            init(TryCast(a, ToolStrip))
        End Sub

        Private Shared Function curport() As String
            Dim d = vpwidget.globals.d
            If d Is Nothing OrElse d.portd Is Nothing Then Return ""
            Return d.portd.port
        End Function

        Private Shared Sub fill(ByVal sender As Object, ByVal e As EventArgs)
            portdrop.DropDownItems.Clear()
            Dim names As String() = {}
            Try
                names = SerialPort.GetPortNames()
            Catch
            End Try
            Array.Sort(names)
            ' The stand-in board answers on a port of its own.
            names = names.Concat({board.StandInBoard.portname}).ToArray
            For Each n As String In names
                Dim it As New ToolStripMenuItem(n)
                it.Checked = (n = curport())
                AddHandler it.Click, Sub(o, ev) setport(CType(o, ToolStripMenuItem).Text)
                portdrop.DropDownItems.Add(it)
            Next
            If names.Length = 0 Then
                portdrop.DropDownItems.Add(New ToolStripMenuItem("no serial port found") With {.Enabled = False})
            End If
        End Sub

        Private Shared Sub setport(ByVal n As String)
            If vpwidget.globals.d Is Nothing Then Return
            vpwidget.globals.d.portd = vpwidget.portd.findcfg(n)
            updateport()
        End Sub

        ''' <summary>
        ''' shows the port of the current device.
        ''' </summary>
        Public Shared Sub updateport()
            If portdrop Is Nothing Then Return
            Dim d = vpwidget.globals.d
            Dim n As String = If(d IsNot Nothing AndAlso d.portd IsNot Nothing, d.portd.name, "")
            portdrop.Text = "Port=" & If(n > "", n, "none")
        End Sub

        ''' <summary>
        ''' tells msg and opens the port list so a port can be chosen.
        ''' </summary>
        Public Shared Sub showports(ByVal msg As String)
            If msg > "" Then vpwidget.globals.extd.msg(msg, "Port")
            If portdrop Is Nothing Then Return
            fill(Nothing, Nothing)
            If portdrop.Owner IsNot Nothing AndAlso portdrop.Owner.Visible Then portdrop.ShowDropDown()
        End Sub
    End Class
End Namespace
