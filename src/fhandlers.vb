' Turns a block program into source text in one of three output formats, each class overriding
' save in the same way. Each save first calls blks2code for an XmlDocument. It then refills the
' code generator's lists in place, starting with "var" and its declarations taken from
' /blocks/variables, so fillTemplate can build the text. That text is written to fn, replacing any
' existing file.
Imports vpwidget
Imports System.IO
Imports System.Xml

Public Class fbs2C
    Inherits fhandlerC
    Public Overrides Sub save(ByVal cg As blocks.codeGenC)
        Dim xdoc As XmlDocument = blks2code(Nothing, cg)
        Dim vars As List(Of String) = cg.cgd("var")
        vars.Clear()
        For Each e As XmlElement In xdoc.SelectSingleNode("/blocks/variables").ChildNodes
            ' Each declared variable becomes a BYTE VAR line.
            vars.Add(String.Format("{0}           VAR     {1}", e.GetAttribute("name"), "BYTE"))
        Next
        Dim inf As Integer
        Dim ctr As Integer
        ' Temporaries _t0 to _t(maxtmpctr-1) and _l0 to _l(maxrctr-1) are also declared, and only
        ' these add to ctr. With maxtmpctr 2 and maxrctr 1, ctr ends at 3.
        For inf = 0 To maxtmpctr - 1
            vars.Add(String.Format("_t{0}           VAR     {1}", inf, "BYTE"))
            ctr += 1
        Next
        For inf = 0 To maxrctr - 1
            vars.Add(String.Format("_l{0}           VAR     {1}", inf, "BYTE"))
            ctr += 1
        Next
        If hasr Then
            ' _r is declared with an empty type argument, so the line ends after VAR.
            vars.Add(String.Format("_r           VAR     {0}", ""))
        End If

        ' This drops only the local reference, and the filled list stays in cg.cgd for
        ' fillTemplate.
        vars = Nothing
        Dim code As String = cg.fillTemplate()
        Dim s As New StreamWriter(fn, False, System.Text.Encoding.ASCII)
        s.Write(code)
        s.Close()
        d.compileinfo = String.Format(" Using {0} words", ctr)
    End Sub
End Class
Public Class fbasC
    Inherits fhandlerC
    Public Overrides Sub save(ByVal cg As blocks.codeGenC)
        Dim xdoc As XmlDocument = blks2code(Nothing, cg)
        Dim vars As List(Of String) = cg.cgd("var")
        vars.Clear()
        Dim offset As Integer
        Dim e As XmlElement
        Dim inf As Integer
        For Each e In xdoc.SelectSingleNode("/blocks/variables").ChildNodes
            ' offset starts at 0 and every symbol takes the next word. Two variables, one
            ' temporary and _r give w0, w1, w2 and w3, and the final offset of 4 is then reported.
            vars.Add(String.Format("symbol {0}=w{1}", e.GetAttribute("name"), offset))
            offset += 1
        Next
        For inf = 0 To maxtmpctr - 1
            vars.Add(String.Format("symbol _t{0}=w{1}", inf, offset))
            offset += 1
        Next
        For inf = 0 To maxrctr - 1
            vars.Add(String.Format("symbol _l{0}=w{1}", inf, offset))
            offset += 1
        Next
        If hasr Then
            vars.Add(String.Format("symbol _r=w{0}", offset))
        End If

        vars = Nothing
        Dim code As String = cg.fillTemplate()
        Dim s As New StreamWriter(fn, False, System.Text.Encoding.ASCII)
        s.Write(code)
        s.Close()
        d.compileinfo = String.Format(" Using {0} words", offset)
    End Sub

    Public Sub New()
        usecall = True
    End Sub
End Class
Public Class fnxcC
    Inherits fhandlerC
    Public Sub New()
        comment = "//"
        delim = ";"
        functparen = True
    End Sub
    Public Overrides Sub save(ByVal cg As blocks.codeGenC)
        Dim xdoc As XmlDocument = blks2code(Nothing, cg)
        Dim prgs As New List(Of String)
        Dim tmp As String
        Dim inf As Integer
        ' One task name is built for each count in mctr, numbered from zero.
        For inf = 0 To mctr - 1
            prgs.Add(String.Format("_task_{0}", inf))
        Next

        tmp = joinc(prgs, ",")
        ' With an mctr of 3, this gives "Precedes(_task_0,_task_1,_task_2);"; with no start block, none.
        If mctr > 0 Then
            cg.cgd("precede").Add(String.Format("Precedes({0});", tmp))
            cg.cgd("follow").Add(String.Format("Follows({0});", tmp))
        End If
        Dim inf2 As List(Of String) = cg.cgd("info")
        ' The info list is emptied, so the template gets no import lines from it.
        inf2.Clear()
        Dim e As XmlElement
        Dim t As String
        For Each e In xdoc.SelectSingleNode("/blocks/imports").ChildNodes
        Next
        inf2 = Nothing
        Dim vars As List(Of String) = cg.cgd("var")
        vars.Clear()

        For Each e In xdoc.SelectSingleNode("/blocks/variables").ChildNodes
            t = e.GetAttribute("type")
            ' GetAttribute gives an empty string for a missing type, so such a variable is
            ' declared as short. For a variable x this gives "short x;".
            vars.Add(String.Format("{0} {1}{2}", If(t > "", t, "short"), e.GetAttribute("name"), delim))
        Next

        vars = Nothing

        Dim code As String = cg.fillTemplate()
        Dim s As New StreamWriter(fn, False, System.Text.Encoding.ASCII)
        s.Write(code)
        s.Close()
    End Sub
End Class
