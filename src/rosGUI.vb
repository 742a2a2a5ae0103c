Imports System.Drawing
Imports GUIBase
Imports vpwidget
Imports CookComputing.XmlRpc


Public Class rosGUI : Inherits gui


    Private v() As String, vm As String, oldm As String
    Private uri As String
    Private vt As String, oldv As String
    Private varlist As String() = "".Split()
    Private fstr As String
    Private tx, ty As Integer
    Dim ok As Boolean ' then we have attempted to create a server

    Public Sub New()
        sprites.init(2)
        setpoints = New Single(2) {}
        values("varlist") = 0
        name = "ros"
        vm = "Server not started"
    End Sub
    Private xsrv As xmlrpcServer
    ''' <summary>
    ''' Re-splits varlist on every poll. The result is True only when the status text vm has changed
    ''' since the last call; otherwise it stays at its default False, so the block redraws only when
    ''' its status changes.
    ''' </summary>
    Public Overrides Function updateDynamic() As Boolean  'should just wait for a network message
        Try
            v = vpwidget.globals.split(values("varlist"), ",")
        Catch ex As Exception
            vt = "Problem with format"
        End Try
        If oldm <> vm Then
            oldm = vm
            updateDynamic = 1
        End If
    End Function

    Public Overrides Function drawDynamic(ByVal g As Graphics) As Boolean

        sprites.fillRectangle(g, 0, rect)

        Using b As New SolidBrush(sprites.colorS(1))
            g.DrawString(vm, myFont, b, tx, ty)
        End Using
    End Function

    Public Overrides Sub updateParameter(ByVal item As String, ByVal value As Object)
        Dim s = value
        Select Case item
            Case "setpoints", "size", "position"
                MyBase.updateParameter(item, s)
                ' The text origin is the setpoints fraction of the rectangle: Left 100, Width 200
                ' and setpoints(0) = 0.5 give tx = 200.
                tx = rect.Left + rect.Width * setpoints(0)
                ty = rect.Top + rect.Height * setpoints(1)
            Case "varlist"
                varlist = CStr(value).Split(",")
                MyBase.updateParameter(item, s)
            Case "uri"
                uri = s
                MyBase.updateParameter(item, s)
                ' A new uri restarts the server only after activate has run once. Before that, the
                ' uri is just stored for the first activate.
                If ok Then
                    deactivate()
                    activate()
                End If
            Case Else
                MyBase.updateParameter(item, s)
        End Select
    End Sub

    Public Overrides Sub activate()
        ' ok is set before the attempt, so later uri changes trigger a restart even when this
        ' start failed.
        ok = 1
        Try
            ' xsrv is replaced only if construction succeeds. On an exception only the message
            ' changes.
            xsrv = New xmlrpcServer(New Blocks_ROS_Service(), uri)
            vm = "ROS server is on:" + uri
        Catch ex As Exception
            vm = "Could not start on:" + uri
        End Try
    End Sub

    Public Overrides Sub deactivate()
        ' dostop is called only if a server was ever created; the status reads Stopped either way.
        If xsrv IsNot Nothing Then xsrv.dostop()
        vm = "Stopped"

    End Sub

    ''' <summary>
    ''' XML-RPC handlers are exposed under the names given in their attributes. Each one accepts the
    ''' call and answers 0.
    ''' </summary>
    Public Class Blocks_ROS_Service : Inherits xmlrpcServer.ListenerService

        <XmlRpcMethodAttribute("publisherUpdate")>
        Public Function pu(calleer As String, topic As String, publisher As String) As Integer
            Return 0
        End Function

        <XmlRpcMethodAttribute("requestTopic")>
        Public Function rt(calleer As String, topic As String, publisher As String) As Integer
            Return 0
        End Function

        <XmlRpcMethodAttribute("paramUpdate")>
        Public Function p(calleer As String, paramname As String, value As String) As Integer
            Return 0
        End Function

    End Class

End Class
