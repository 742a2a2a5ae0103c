Imports System.Drawing
Imports System.Text.RegularExpressions
Imports SKYPE4COMLib, GUIBase
Imports vpwidget
Imports CookComputing.XmlRpc

Public Class skypeGUI : Inherits gui
    ''' <summary>
    ''' WithEvents lets skype_MessageStatus attach through Handles. Assigning Nothing in deactivate
    ''' detaches it.
    ''' </summary>
    Public WithEvents oSkype As Skype

    Const Empty As String = ""
    Private v() As String, vm As String, oldm As String
    Private vt As String, oldv As String
    Private varlist As String() = "".Split
    Private fstr As String
    Private tx, ty As Integer

    Public Sub New()
        sprites.init(2)
        setpoints = New Single(2) {}
        values("varlist") = 0
        name = "skype"
        vm = "Looking for Skype"
    End Sub

    ''' <summary>
    ''' Builds the status text vt that is sent for a '.' request. Without a format string, names are
    ''' paired with values by index, e.g. varlist x,y and values 3,4 give x=3,y=4, and extra entries
    ''' on the longer side are dropped. With a format string, the values fill its placeholders, and
    ''' any format error yields the problem text.
    ''' </summary>
    Public Overrides Function updateDynamic() As Boolean
        Try
            v = vpwidget.globals.split(values("varlist"), ",")
            If fstr = Empty Then
                Dim l As New List(Of String)
                For i As Integer = 0 To Math.Min(v.Length, varlist.Length) - 1
                    l.Add(varlist(i) & "=" & v(i))
                Next
                vt = vpwidget.globals.joinc(l, ",")
            Else
                vt = String.Format(fstr, v)
            End If
        Catch ex As Exception
            vt = "Problem with format"
        End Try
        ' Returns 1 only when vm has changed, so the block repaints only for a new status message.
        If oldm <> vm Then
            oldm = vm
            Return 1
        Else
            Return 0
        End If

    End Function

    Public Overrides Function drawDynamic(ByVal g As Graphics) As Boolean
        sprites.fillRectangle(g, 0, rect)
        Using b As New SolidBrush(sprites.colorS(1))
            g.DrawString(vm, myFont, b, tx, ty)
        End Using
    End Function

    Public Overrides Sub updateParameter(ByVal item As String, ByVal value As Object)
        Select Case item
            Case "setpoints", "size", "position"
                MyBase.updateParameter(item, value)
                ' The origin is computed the same way as the setpoints fractions of the rectangle.
                tx = rect.X + rect.Width * setpoints(0)
                ty = rect.Y + rect.Height * setpoints(1)
            Case "varlist"
                varlist = CStr(value).Split(",")
                MyBase.updateParameter(item, value)
            Case "format"
                fstr = CStr(value)
                MyBase.updateParameter(item, value)
            Case Else
                MyBase.updateParameter(item, value)
        End Select
    End Sub

    Public Overrides Sub activate()
        Try
            oSkype = New Skype
            oSkype.Attach(7, False)
            vm = "Attached to Skype"

        Catch ex As Exception
            ' A failed attach leaves the status message empty.
            vm = ""
        End Try
    End Sub

    Public Overrides Sub deactivate()
        oSkype = Nothing
        vm = "Detached"
    End Sub






    'the Sent means the blocks made the gui do it.
    'the Got means there was a skype action taken
    ' the set means that it obeyed the command do set variable
    Private Sub skype_MessageStatus(ByVal msg As ChatMessage, ByVal status As TChatMessageStatus) Handles oSkype.MessageStatus
        'Only answer to received messages
        Dim s As String = msg.Body
        If msg.FromHandle = oSkype.CurrentUserHandle Then Exit Sub ' prevent reflecting own messages
        Dim out As String = ""

        ' Only exact bodies match: "." replies with the latest status and "?" replies with help.
        ' Anything else is tried as name=number.
        Select Case s
            Case "."
                out = vt
                vm = "Sent:" + vt
            Case "?"
                out = "You're chatting with 12Blocks- type '?' to get help, '.' to see the latest status, or 'x=10' to set a variable"
                vm = "Sent:Help text"
            Case Else

                ' The greedy match splits at the last '=' before the digits: x=10 gives x and 10,
                ' and a=b=5 gives a=b and 5. Signs, decimals and trailing spaces fail the match,
                ' and the message is only echoed as Got.
                Dim mr1 As Match = Regex.Match(s, "^(.+)=(\d+)$")
                Dim varname = mr1.Groups(1).Value
                Dim varvalue = mr1.Groups(2).Value
                If mr1.Success Then
                    Try
                        ' The key is varlist joined directly to the name, e.g. varlistx. A failure
                        ' in setVar is swallowed and the confirmation is still sent.
                        setVar("varlist" + varname, varvalue)
                    Catch ex As Exception

                    End Try
                    vm = String.Format("Set {0} to {1}", varname, varvalue)
                    out = vm
                Else
                    vm = "Got:" + s
                End If

        End Select
        ' The status is cut to 20 characters plus "..." for display. out already holds the
        ' untrimmed text, so the reply is complete.
        If vm.Length > 20 Then vm = vm.Substring(0, 20) + "..."
        ' Only non-empty replies are sent, so unmatched messages get no answer.
        If out > "" Then oSkype.SendMessage(msg.Sender.Handle, out)

    End Sub
End Class
