Imports System.Text

Namespace vpwidget
    ''' <summary>
    ''' The display configuration of a device, from the code generator's "cfgstr" lines
    ''' ("name:detail", for example "lsa:view=io,timescale=1ms" or "var:a,b"), and the parser of
    ''' detail strings "key=value,key=[a(min=0,max=10),b]".
    ''' </summary>
    Public Class U_cfg
        Public varlen As Integer
        Private entries As New Dictionary(Of String, String)

        ''' <summary>
        ''' The detail string of entry name, "" if there is none.
        ''' </summary>
        Public Function defaultcfg(ByVal name As String) As String
            Dim s As String = Nothing
            If entries.TryGetValue(name, s) Then Return s
            Return ""
        End Function

        ''' <summary>
        ''' "a=1,b=[x,y(c=2)]" as a dictionary {a:1, b:[x,y(c=2)]}. An item without "=" maps to "".
        ''' </summary>
        Public Function parsedetail(ByVal s As String) As Dictionary(Of String, String)
            Dim r As New Dictionary(Of String, String)
            For Each it As String In splitparens(s)
                Dim i As Integer = it.IndexOf("="c)
                If i < 0 Then
                    r(it.Trim) = ""
                Else
                    r(it.Substring(0, i).Trim) = it.Substring(i + 1).Trim
                End If
            Next
            Return r
        End Function

        ''' <summary>
        ''' "a(min=0,max=10)" gives name "a" and {min:0, max:10}; "b" gives name "b" and an empty
        ''' dictionary.
        ''' </summary>
        Public Function parsenamedetail(ByVal s As String, ByRef name As String) As Dictionary(Of String, String)
            If s Is Nothing Then s = ""
            s = s.Trim
            Dim i As Integer = s.IndexOf("("c)
            If i < 0 Then
                name = s
                Return New Dictionary(Of String, String)
            End If
            name = s.Substring(0, i).Trim
            Dim e As Integer = s.LastIndexOf(")"c)
            If e < i Then e = s.Length
            Return parsedetail(s.Substring(i + 1, e - i - 1))
        End Function

        ''' <summary>
        ''' s split at the commas that are outside brackets and parentheses.
        ''' </summary>
        Public Function splitparens(ByVal s As String) As List(Of String)
            Dim r As New List(Of String)
            If s Is Nothing OrElse s.Trim = "" Then Return r
            Dim lev As Integer = 0
            Dim sb As New StringBuilder
            For Each c As Char In s
                Select Case c
                    Case "("c, "["c : lev += 1
                    Case ")"c, "]"c : lev -= 1
                End Select
                If c = ","c And lev = 0 Then
                    r.Add(sb.ToString.Trim) : sb.Clear()
                Else
                    sb.Append(c)
                End If
            Next
            r.Add(sb.ToString.Trim)
            Return r
        End Function

        ''' <summary>
        ''' "(a,b)" or "[a,b]" as the list a, b.
        ''' </summary>
        Public Function unparens(ByVal s As String) As List(Of String)
            If s Is Nothing Then s = ""
            s = s.Trim
            If (s.StartsWith("(") And s.EndsWith(")")) Or (s.StartsWith("[") And s.EndsWith("]")) Then s = s.Substring(1, s.Length - 2)
            Return splitparens(s)
        End Function

        ''' <summary>
        ''' "[a,b]" as "a,b".
        ''' </summary>
        Public Function stripBracket(ByVal s As String) As String
            If s Is Nothing Then Return ""
            s = s.Trim
            If s.StartsWith("[") And s.EndsWith("]") Then Return s.Substring(1, s.Length - 2)
            Return s
        End Function

        ''' <summary>
        ''' A stored value as text: surrounding quotes go, and \" \\ \n \r \t become the characters.
        ''' </summary>
        Public Function unesc(ByVal s As String) As String
            If s Is Nothing Then Return ""
            If s.Length >= 2 AndAlso s.StartsWith("""") AndAlso s.EndsWith("""") Then s = s.Substring(1, s.Length - 2)
            Dim sb As New StringBuilder
            Dim i As Integer = 0
            While i < s.Length
                Dim c As Char = s(i)
                If c = "\"c And i + 1 < s.Length Then
                    i += 1
                    Select Case s(i)
                        Case "n"c : sb.Append(ControlChars.Lf)
                        Case "r"c : sb.Append(ControlChars.Cr)
                        Case "t"c : sb.Append(ControlChars.Tab)
                        Case Else : sb.Append(s(i))
                    End Select
                Else
                    sb.Append(c)
                End If
                i += 1
            End While
            Return sb.ToString
        End Function

        Public Function hasEntry(ByVal s As String) As Boolean
            Return entries.ContainsKey(s)
        End Function

        Public Function getEntry(ByVal s As String) As Dictionary(Of String, String)
            Return parsedetail(defaultcfg(s))
        End Function

        ''' <summary>
        ''' Reads the "name:detail" lines of the code generator for device d: keeps each entry and
        ''' makes a live channel for every variable of the "var" entries.
        ''' </summary>
        Public Sub process(ByVal d As compilerC, ByVal cfg As String())
            entries.Clear()
            If cfg Is Nothing Then Return
            For Each l As String In cfg
                If l Is Nothing Then Continue For
                Dim i As Integer = l.IndexOf(":"c)
                Dim n As String = If(i < 0, l.Trim, l.Substring(0, i).Trim)
                Dim v As String = If(i < 0, "", l.Substring(i + 1))
                If n = "var" Then
                    For Each vn As String In splitparens(v)
                        If vn.Trim = "" Then Continue For
                        ' "io(bits=[30tx,31rx])" is the channel io
                        parsenamedetail(vn, vn)
                        d.dat.lookup(vn, True)
                        varlen += 1
                    Next
                    If entries.ContainsKey(n) Then v = entries(n) & "," & v
                End If
                entries(n) = v
            Next
        End Sub
    End Class
End Namespace
