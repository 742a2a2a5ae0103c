Imports System.Drawing
Imports GUIBase
Imports vpwidget
Imports CookComputing.XmlRpc


Public Class xmlrpcGUI : Inherits gui

    ''' <summary>
    ''' varlist and v are public so the nested service can read the names and their current values.
    ''' </summary>
    Public varlist As String() = "".Split
    Public v() As String
    Private vm As String, oldm As String
    Private uri As String

    Private vt As String, oldv As String
    Private fstr As String
    Private tx, ty As Integer
    Dim ok As Boolean
    Public Sub New()
        sprites.init(2)
        setpoints = New Single(2) {}
        values("varlist") = 0
        name = "xmlrpc"
        vm = "Server not started"
    End Sub

    Private xsrv As xmlrpcServer
    ''' <summary>
    ''' Re-splits the values on each poll, so the RPC handlers see fresh data, and returns 1 only
    ''' when the status message changed.
    ''' </summary>
    Public Overrides Function updateDynamic() As Boolean
        Try
            v = vpwidget.globals.split(values("varlist"), ",")
        Catch ex As Exception
            vt = "Problem with format"
        End Try
        If oldm <> vm Then
            oldm = vm
            Return 1
        Else
            Return 0
        End If
    End Function

    Public Overrides Function drawDynamic(ByVal g As Graphics) As Boolean

        sprites.fillRectangle(g, 0, rect)

        Using br As New SolidBrush(sprites.colorS(1))
            g.DrawString(vm, myFont, br, tx, ty)
        End Using
    End Function


    Public Overrides Sub updateParameter(ByVal item As String, ByVal value As Object)
        Dim s = value
        Select Case item
            Case "setpoints", "size", "position"
                MyBase.updateParameter(item, s)
                tx = rect.Left + rect.Width * setpoints(0)
                ty = rect.Top + rect.Height * setpoints(1)
            Case "varlist"
                varlist = CStr(value).Split(",")
                MyBase.updateParameter(item, s)
            Case "uri"
                uri = s
                MyBase.updateParameter(item, s)
                ' A uri change restarts the server once activate has run, even if the earlier
                ' start failed.
                If ok Then
                    deactivate()
                    activate()
                End If
            Case Else
                MyBase.updateParameter(item, s)
        End Select
    End Sub

    Public Overrides Sub activate()
        ok = 1
        Try
            ' The service holds this block, so its handlers read varlist and v live rather than a
            ' copy taken at start.
            xsrv = New xmlrpcServer(New Blocks_XML_RPC_Service(Me), uri)
            vm = "XML-RPC server is on:" + uri
        Catch
            ' On failure xsrv keeps its previous value and only the message changes.
            vm = "Could not start on:" + uri
        End Try
    End Sub

    Public Overrides Sub deactivate()
        If xsrv IsNot Nothing Then xsrv.dostop()
        vm = "Stopped"

    End Sub

    Public Class Blocks_XML_RPC_Service : Inherits xmlrpcServer.ListenerService
        Dim mg As xmlrpcGUI
        Public Sub New(ByVal _mg As xmlrpcGUI)
            mg = _mg
        End Sub


        <XmlRpcMethodAttribute("list")>
        Public Function getlist(ByVal none As String) As String

            ' The list method returns the configured names comma-joined; its argument is ignored.
            Return String.Join(",", mg.varlist)
        End Function

        <XmlRpcMethodAttribute("get")>
        Public Function getvar(ByVal var As String) As String
            ' Looks up the name's position in varlist and returns the value at the same index in
            ' v: varlist a,b with values 5,7 gives get("b") = "7". An unknown name returns a text
            ' message.
            Dim i = Array.IndexOf(mg.varlist, var)
            If i > -1 Then Return mg.v(i)
            Return "Variable not found:" & var
        End Function

        <XmlRpcMethodAttribute("set")>
        Public Sub setvar(ByVal var As String, ByVal value As String)
            Dim i = Array.IndexOf(mg.varlist, var)
            ' Only names in varlist are written, under the key varlist plus the name; unknown
            ' names are ignored without reply.
            If i > -1 Then mg.setVar("varlist" + var, value)
        End Sub
    End Class

End Class
