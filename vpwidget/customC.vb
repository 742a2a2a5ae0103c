Imports System.Text

Namespace vpwidget
    ''' <summary>
    ''' Custom hardware settings, one node per device ("Platform.Type"). A node has the device's
    ''' defaults (the custom entries of its device.xml, set with upd) and the user's own settings
    ''' text (lines "name=value"; other lines are extra template lines).
    ''' str holds the user's text of every node: a line "[device]" starts the text of a device.
    ''' </summary>
    Public Class customC
        Public nodes As New Dictionary(Of String, nodeC)

        Public Property str As String
            Get
                Dim sb As New StringBuilder
                For Each kv In nodes
                    If kv.Value.str = "" Then Continue For
                    sb.Append("[" & kv.Key & "]" & vbCrLF)
                    sb.Append(kv.Value.str)
                    If Not kv.Value.str.EndsWith(vbLf) Then sb.Append(vbCrLF)
                Next
                Return sb.ToString
            End Get
            Set(ByVal value As String)
                For Each n As nodeC In nodes.Values
                    n.clear()
                Next
                If value Is Nothing Then Return
                Dim cur As nodeC = Nothing
                Dim lines As New Dictionary(Of nodeC, List(Of String))
                For Each l As String In value.Replace(vbCrLF, vbLf).Replace(vbCr, vbLf).Split(ControlChars.Lf)
                    Dim t As String = l.Trim
                    If t.StartsWith("[") And t.EndsWith("]") And t.Length > 2 Then
                        cur = getnode(t.Substring(1, t.Length - 2), False)
                        If Not lines.ContainsKey(cur) Then lines(cur) = New List(Of String)
                    ElseIf cur IsNot Nothing And t <> "" Then
                        lines(cur).Add(l)
                    End If
                Next
                For Each kv In lines
                    kv.Key.setc(String.Join(vbCrLF, kv.Value))
                Next
            End Set
        End Property

        ''' <summary>
        ''' The node of device s, made if there is none yet.
        ''' </summary>
        Public Function getnode(ByVal s As String, ByVal b As Boolean) As nodeC
            Dim n As nodeC = Nothing
            If Not nodes.TryGetValue(s, n) Then
                n = New nodeC
                nodes(s) = n
            End If
            Return n
        End Function

        ''' <summary>
        ''' Forgets the defaults of device name (before its device.xml is read again).
        ''' </summary>
        Public Sub reset(ByVal name As String)
            getnode(name, False).defaults.Clear()
        End Sub

        ''' <summary>
        ''' Sets the default n=v of device name.
        ''' </summary>
        Public Sub upd(ByVal name As String, ByVal n As String, ByVal v As String)
            getnode(name, False).defaults(n) = v
        End Sub

        Public Class nodeC
            Friend defaults As New Dictionary(Of String, String)
            Private vals As New Dictionary(Of String, String)
            Private _str As String = ""
            Public maxbaud As Integer
            ''' <summary>lines of the user's text that are not "name=value" settings</summary>
            Public templ As New List(Of String)

            ''' <summary>
            ''' The user's settings text.
            ''' </summary>
            Public Property str As String
                Get
                    Return _str
                End Get
                Set(ByVal value As String)
                    setc(value)
                End Set
            End Property

            Public Sub clear()
                _str = ""
                vals.Clear()
                templ.Clear()
            End Sub

            ''' <summary>
            ''' Sets the user's settings text and reads its "name=value" lines.
            ''' </summary>
            Public Sub setc(ByVal s As String)
                clear()
                If s Is Nothing Then Return
                _str = s
                For Each l As String In s.Replace(vbCrLF, vbLf).Replace(vbCr, vbLf).Split(ControlChars.Lf)
                    If l.Trim = "" Then Continue For
                    Dim i As Integer = l.IndexOf("="c)
                    If i > 0 AndAlso System.Text.RegularExpressions.Regex.IsMatch(l.Substring(0, i).Trim, "^[\w\.]+$") Then
                        vals(l.Substring(0, i).Trim) = l.Substring(i + 1).Trim
                    Else
                        templ.Add(l)
                    End If
                Next
            End Sub

            ''' <summary>
            ''' True if the user or the device defines s.
            ''' </summary>
            Public Function contains(ByVal s As String) As Boolean
                Return vals.ContainsKey(s) OrElse defaults.ContainsKey(s)
            End Function

            Public Function getd(ByVal s As String, ByVal b As Boolean) As String
                Return getdict(s, b)
            End Function

            ''' <summary>
            ''' The user's value of s; with b the device's default when the user set none; else "".
            ''' </summary>
            Public Function getdict(ByVal s As String, ByVal b As Boolean) As String
                Dim v As String = Nothing
                If vals.TryGetValue(s, v) Then Return v
                If b AndAlso defaults.TryGetValue(s, v) Then Return v
                Return ""
            End Function
        End Class
    End Class
End Namespace
