' Turns indented text lines into a tree of blockC nodes, and keeps the metadata used to share a
' program. parseFile finds the pattern for one line of text. parseParamsFile then walks that
' pattern segment by segment: matchpatternFile fills block parameters from the current line, and
' parsekidsFile reads more-indented lines as child blocks, calling parseFile again for each one.
' All of these share one line cursor, sidx, passed by reference, so each step resumes where the
' last one stopped. programInfo reads and writes a small tagged text format and sends the program
' as a form upload.
Imports System
Imports System.Collections.Generic
Imports System.Collections
Imports System.Text.RegularExpressions
Imports System.IO
Imports vpwidget.globals

Public Class parse
    ''' <summary>
    ''' Set by "{{" and cleared by "}}" lines in parsekidsFile; each block parsed while it is set
    ''' gets commented = True.
    ''' </summary>
    Public commentcode As Boolean
    ''' <summary>
    ''' Always returns True, so callers always treat the line as a new block. The line cursor sidx
    ''' is moved forward only inside parseParamsFile.
    ''' </summary>
    Public Function parseFile(ByVal b As blockC, ByVal s As String, ByVal indent As Integer, ByRef sidx As Integer, _
                                ByVal sA() As String, _
                                Optional ByVal first As Boolean = False) As Boolean

        ' A known name reuses the stored block's pattern tcd.c; otherwise initcaller on the new
        ' block supplies the pattern.
        Dim tcd As globals.blkcodeC = name2blk.find(s)
        If tcd Is Nothing Then
            Dim nm As String = b.initcaller(s)
            blksadd(b)
            parseParamsFile(b, indent, s, nm, False, sidx, sA, first)
        Else
            ' Any error while copying l from the stored block is ignored, and parsing goes on
            ' without it.
            Try
                b.l = tcd.b.l
            Catch e As Exception

            End Try
            blksadd(b)
            ' Copies the stored block's indexed value for the same four arguments into the new
            ' block before its parameters are parsed.
            b(True, dom, False, False) = tcd.b(True, dom, False, False)
            b.commented = commentcode
            parseParamsFile(b, indent, s, tcd.c, False, sidx, sA, first)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Writes into ll every variant of s in which each \if(cond,'a','b') is replaced by a or by b;
    ''' cond is ignored and the return value is always "". With n such markers there are 2^n
    ''' variants, as long as ll starts empty. For example, "x\if(c,'1','2')y" gives x1y and x2y.
    ''' </summary>
    Public Function expandifsFile(ByVal s As String, ByRef ll As List(Of String)) As String
        Dim m As Match = Regex.Match(s, "\\if\((.*?),'(.*?)','(.*?)'\)")
        If m.Success = True Then
            Dim o As String = s.Substring(0, m.Index)
            Dim en As String = s.Substring(m.Index + m.Length)
            Dim q1 As String = m.Groups(2).Value
            Dim q2 As String = m.Groups(3).Value
            ' Expands the tail first, then puts this marker's two choices in front of each tail
            ' variant.
            expandifsFile(en, ll)
            Dim lb As New List(Of String)
            For Each l As String In ll
                lb.Add(o & q1 & l)
                lb.Add(o & q2 & l)
            Next
            ll = lb
        Else
            ll.Add(s)
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Tries each expanded variant of cd as a regex against the line params and stops at the first
    ''' one that matches. Each numbered capture is stored into the matching block parameter. Returns
    ''' True on a match, False when no variant matches.
    ''' </summary>
    Public Function matchpatternFile(ByVal b As blockC, ByRef nn As Integer, ByVal params As String, ByVal cd As String, ByRef sidx As Integer, ByVal indent As Integer) As Boolean
        Dim paridx As New List(Of Integer)
        Dim m3 As Match
        Dim seps As New List(Of Char)
        Dim newsidx As Integer
        Dim m4, m5 As Integer
        Dim parens, brackets As Integer '()
        Dim quotes As Boolean
        Dim bpat As Boolean
        Dim pp, s1 As String
        Dim newparam As param
        Dim nparamcnt As Integer
        Dim lcd As New List(Of String)
        ' lcd starts empty, so after this call it holds only the variants of cd.
        expandifsFile(cd, lcd)
        For Each patt As String In lcd
            paridx.Clear()
            seps.Clear()
            newsidx = nn
            ' makeregpat is given newsidx, fills paridx with a parameter number for each capture
            ' group, and fills seps with the separator that ends each capture.
            m3 = Regex.Match(params, makeregpat(newsidx, patt, paridx, seps))
            nparamcnt = Math.Max(nparamcnt, paridx.Count)
            'seps at each ending param
            If m3.Success = False Then Continue For
            ' newsidx is written back to nn only when this variant matches.
            nn = newsidx
            s1 = ""
            ' With pattern " $:", a first capture of "default" or "other" stops the search, so the
            ' function returns False.
            If patt = " $:" Then
                Dim s2 As String = m3.Groups(1).Value
                If s2 = "default" Or s2 = "other" Then
                    Exit For
                End If
            End If
            For m4 = 1 To paridx.Count
                Try
                    pp = s1 + m3.Groups(m4).Value 'printed param
                    s1 = ""
                    ' A capture may run past its separator when that separator appears inside
                    ' nested text. Only the first separator seen outside quotes and at zero () and
                    ' [] depth ends it. The rest, plus the separator, is carried in front of the
                    ' next capture. For example, with "," and "f(a,b),c", pp becomes "f(a,b)" and
                    ' s1 becomes "c,".
                    If pp.Contains(seps(m4 - 1)) Then
                        bpat = True
                        For m5 = 0 To pp.Length - 1
                            If bpat AndAlso pp(m5) = seps(m4 - 1) Then
                                s1 = pp.Substring(m5 + 1) & seps(m4 - 1)
                                pp = pp.Substring(0, m5)
                                Exit For
                            End If
                            Select Case pp(m5)
                                Case "("c : If quotes = False Then parens += 1
                                Case ")"c : If quotes = False Then parens -= 1
                                Case "["c : If quotes = False Then brackets += 1
                                Case "]"c : If quotes = False Then brackets -= 1
                                Case """"c : quotes = Not quotes
                                Case Else
                                    Continue For
                            End Select
                            bpat = (quotes = False AndAlso parens = 0 AndAlso brackets = 0)
                        Next
                    End If
                    ' A parameter number of 0 or less marks a capture that is not stored in any
                    ' parameter.
                    If paridx(m4 - 1) - 1 < 0 Then Continue For
                    If pp.Trim = "other" Then
                        sidx = sidx
                        Continue For
                    End If
                    ' Parameter numbers start at 1, so the list is grown until number n can be
                    ' read at index n-1.
                    While b.bParam.Count < paridx(m4 - 1)
                        b.addparam()
                    End While
                    newparam = b.bParam(paridx(m4 - 1) - 1)
                    newparam.setcode(Me, pp, False)
                Catch e As Exception

                End Try
            Next
            ' Returning here means only the first matching variant is ever applied.
            Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reads lines starting at sidx as children of par in slot attach, and stops at the first line
    ''' indented less than sindent. Each parsed line becomes the new par with slot 0. Later lines at
    ''' the same depth are therefore chained under the block before them, not added as siblings.
    ''' </summary>
    Private Sub parsekidsFile(ByVal forceadd As Boolean, ByVal par As blockC, ByVal attach As Integer, ByVal sindent As Integer, _
                          ByRef sidx As Integer, ByVal sA() As String, ByVal first As Boolean)
        Dim newb As blockC
        Dim indent As Integer
        Dim ms, msu As Match
        Dim s As String = ""
        Dim cc As Integer
        Dim cmnt As String
        Do While sidx < sA.Length
            Try
                s = sA(sidx)
                ms = Regex.Match(s, "(\s*)(\S.*)")
                If ms.Success = False Then
                    sidx += 1
                    Continue Do
                End If
                indent = ms.Groups(1).Value.Length
                cmnt = ms.Groups(2).Value
                If cmnt.Trim = "" Then
                    sidx += 1
                    Continue Do
                End If
                'check for markup
                cc = cmnt.LastIndexOf("'*")
                ' Text after the last "'*" is dropped. Otherwise text from a last "'" that is
                ' followed by a digit is dropped.
                If cc > -1 Then
                    cmnt = cmnt.Substring(0, cc)
                Else
                    cc = cmnt.LastIndexOf("'")
                    If cc > -1 AndAlso cmnt.Length > cc + 1 AndAlso Char.IsDigit(cmnt(cc + 1)) Then
                        cmnt = cmnt.Substring(0, cc)
                    End If
                End If
                ' Before leaving, forceadd still adds an empty kid slot; parseParamsFile sets
                ' forceadd for " other" and " default" segments.
                If indent < sindent Then
                    If forceadd Then par.addkid(attach)
                    Exit Sub
                End If
                first = False
                msu = Regex.Match(cmnt, "$(.+)\((.*)\)")
                ' These two markers only switch commentcode and use up their line; no block is
                ' made for them.
                Select Case cmnt
                    Case "{{"
                        sidx += 1
                        commentcode = True
                        Continue Do
                    Case "}}"
                        sidx += 1
                        commentcode = False
                        Continue Do
                End Select
                ' The slot is added and filled before parsing, so the child is linked even if
                ' parseFile later fails partway.
                newb = New blockC(-1)
                par.addkid(attach)
                par.nB(attach) = newb
                If parseFile(newb, cmnt, indent, sidx, sA, False) = True Then
                    newb.commented = commentcode
                    newb.prevB = par
                    par = newb
                    attach = 0
                End If
            Catch e As Exception
                ' A failing line is reported and skipped by moving sidx on by one, so the loop
                ' cannot stall on it.
                extd.errmsg(e, "Problem parsing input:" & s, "")
                sidx += 1
            End Try
        Loop
    End Sub

    ''' <summary>
    ''' Returns the line at sidx with its first indent characters removed. Returns "" past the end
    ''' of the array or when the line is shorter than indent.
    ''' </summary>
    Private Function nextParamFile(ByVal sidx As Integer, ByVal sA() As String, ByVal indent As Integer) As String
        If sidx >= sA.Length Then Return ""
        Dim s As String = sA(sidx)
        If s.Length < indent Then Return ""
        s = s.Substring(indent)
        Return s
    End Function

    ''' <summary>
    ''' Parses block b against the pattern cd1, using the same layout as the input lines. Text
    ''' before any "\=" is used. "\(...\)" marks a group that is tried repeatedly, and a second
    ''' group is tried once. Reaching the end of the segments returns False. A required segment that
    ''' fails throws.
    ''' </summary>
    Public Function parseParamsFile(ByVal b As blockC, ByVal indent As Integer, ByVal nested As String, ByVal cd1 As String, ByVal toponly As Boolean, ByRef sidx As Integer,
                                    ByVal sA() As String, ByVal first As Boolean) As Boolean
        Dim cd As String
        Dim s As String = ""
        Dim m3 As Match
        Dim tlpc, s1, s2, s3, s4 As Integer
        Dim param2 As Boolean
        Dim addlast As Boolean
        Dim pnum As Integer
        Dim endtok As String
        Dim patnum As New List(Of Integer)
        Dim lpatt As New List(Of String)
        Dim iscode As String
        Dim at1 As Integer
        ' Everything from "\=" onward is left out of the pattern.
        s1 = cd1.IndexOf("\=")
        cd = ""
        If s1 > -1 Then
            cd1 = cd1.Substring(0, s1)
        End If

        ' For "A\(B\)C" this gives segments A (required), B (repeat) and C (required). s2 points
        ' at "\)", so the code skips two characters past it.
        tlpc = cd1.IndexOf("\(")
        If tlpc > -1 Then
            s2 = cd1.IndexOf("\)", tlpc)
            lpatt.Add(cd1.Substring(0, tlpc))
            patnum.Add(0)
            lpatt.Add(cd1.Substring(tlpc + 2, s2 - tlpc - 2))
            patnum.Add(1)
            tlpc = cd1.IndexOf("\(", s2)
            If tlpc > -1 Then
                lpatt.Add(cd1.Substring(s2 + 2, tlpc - s2 - 2))
                patnum.Add(0)
                s2 = cd1.IndexOf("\)", tlpc)
                lpatt.Add(cd1.Substring(tlpc + 2, s2 - tlpc - 2))
                patnum.Add(2)
            End If
            lpatt.Add(cd1.Substring(s2 + 2))
            patnum.Add(0)
        ElseIf cd1.EndsWith("(0)") Then
            lpatt.Add(cd1)
            patnum.Add(2)
            lpatt.Add(cd1.Substring(0, cd1.Length - 3))
            patnum.Add(0)
        Else
            lpatt.Add(cd1)
            patnum.Add(0)
        End If
        s4 = 0
        ' s4 indexes lpatt and patnum. Whether it moves on depends on the segment kind, checked
        ' after each pass.
        Do
            If s4 = lpatt.Count Then Return False
            param2 = True
            cd = lpatt(s4)


            For Each line As String In split(cd, "\n")
                s = line
                If s = "" Then Continue For
                ' A line such as "\2" or "\-" in the pattern marks a kid slot: digits give the
                ' slot number, and "-" means the previous slot plus one. More-indented input lines
                ' are then read as children there.
                m3 = Regex.Match(s, "(\s*)\\(\d+|-)")
                If m3.Success = True Then
                    If m3.Groups(2).Value = "-" Then
                        at1 += 1
                    Else
                        at1 = vali(m3.Groups(2).Value)
                    End If
                    addlast = cd.StartsWith(" other") Or cd.StartsWith(" default")
                    parsekidsFile(addlast, b, at1, indent + m3.Groups(1).Value.Length, sidx, sA, first)
                    ' After the children, the next line at this block's indent becomes the text to
                    ' match.
                    nested = nextParamFile(sidx, sA, indent)
                Else
                    Select Case s
                        ' Lines up to "{/code}" are joined with vbCr, with indent removed, into
                        ' parameter 0. The rest of this segment's pattern lines are skipped.
                        Case "{code}"
                            sidx += 1
                            iscode = nextParamFile(sidx, sA, indent)
                            For sidx = sidx + 1 To sA.Length - 1
                                nested = sA(sidx).TrimEnd()
                                If nested.Trim = "{/code}" Then Exit For
                                iscode &= vbCr & If(nested.Length > indent, nested.Substring(indent), "")
                            Next
                            If sidx < sA.Length Then
                                sidx += 1
                                nested = nextParamFile(sidx, sA, indent)
                            End If
                            b.bParam(0).setcode(Me, iscode, False)
                            Exit For

                        Case Else
                            ' Unless toponly is set, a matched line moves the cursor on so the
                            ' next pattern line sees the next input line.
                            If matchpatternFile(b, pnum, nested, s, sidx, indent) Then
                                If toponly = False Then
                                    sidx += 1
                                    nested = nextParamFile(sidx, sA, indent)
                                End If
                            Else
                                Select Case s
                                    ' With s fixed to "{$}", s3 is 1 and endtok is "}". The block
                                    ' starts at the current line's second character and takes
                                    ' lines until one equals "}" or ends with it. An exact "}"
                                    ' line also drops the last vbCr.
                                    Case "{$}"
                                        s3 = s.IndexOf("$")
                                        iscode = nested.Substring(s3)
                                        iscode = If(iscode.Trim > "", iscode & vbCr, "")
                                        endtok = s.Substring(s3 + 1)
                                        For sidx = sidx + 1 To sA.Length - 1
                                            nested = sA(sidx).TrimEnd()
                                            'trim leading whitespace
                                            If nested.Length > indent AndAlso nested.Substring(0, indent).Trim = "" Then
                                                nested = nested.Substring(indent)
                                            End If
                                            If nested = endtok Then
                                                If iscode.Length > 0 Then iscode = iscode.Substring(0, iscode.Length - 1)
                                                Exit For
                                            End If
                                            If nested.EndsWith(endtok) Then
                                                iscode &= nested.Substring(0, nested.Length - endtok.Length)
                                                Exit For
                                            End If
                                            iscode &= nested & vbCr
                                        Next
                                        If sidx < sA.Length Then
                                            sidx += 1
                                            nested = nextParamFile(sidx, sA, indent)

                                        End If
                                        b.bParam(0).setcode(Me, iscode, False)
                                    ' Skips input up to and past the next "{end}" line.
                                    Case "-"
                                        'skip to end
                                        For sidx = sidx To sA.Length - 1
                                            If sA(sidx).Trim = "{end}" Then Exit For
                                        Next
                                        If sidx < sA.Length Then sidx += 1
                                    Case "{end}"
                                    ' Any other unmatched pattern line fails this segment, and
                                    ' patnum decides what happens next.
                                    Case Else
                                        param2 = False
                                        Exit For
                                End Select
                            End If

                    End Select
                End If
            Next
            ' Kind 1 repeats for as long as it succeeds and moves on only after it fails. Kind 2
            ' moves on after one try, whatever the result.
            Select Case patnum(s4)
                Case 0 ' one required pattern
                    If Not param2 Then
                        Throw New Exception("Token not found:" & s)

                    End If
                    s4 += 1
                Case 1 'optional
                    If Not param2 Then s4 += 1
                Case 2
                    s4 += 1
            End Select

        Loop
    End Function
End Class
''' <summary>
''' Name, description, hardware and tags of a program, a sanitized file name, a block count, and a
''' code image for upload.
''' </summary>
Public Class programInfo
    Public name As String
    Public description As String
    Public hardware As String
    Public tags As String
    Public docs As String
    Public fname As String
    Public upt As String
    Public nb As Integer
    Dim img As Image

    ''' <summary>
    ''' Stores the upload title and captures the code image that upload sends later.
    ''' </summary>
    Public Sub pack(ByVal t As String)
        upt = t
        img = files.getCodeImg(1, Nothing)
    End Sub

    ''' <summary>
    ''' Always returns True. An exception whose message is "stopped" is dropped; any other is stored
    ''' in d.lresult, and extd.stresult is set to 2.
    ''' </summary>
    Public Function doUpload() As Boolean
        Try

            vpwidget.ProgressD.upd("Connecting to site", 10)
            upload()
        Catch ex As Exception
            If ex.Message <> "stopped" Then
                d.lresult.Exception = ex
                extd.stresult = 2
            End If
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Lines before the first one starting with "&lt;name&gt;" are ignored. After that,
    ''' "&lt;tag&gt;value&lt;/&gt;" sets a field at once, while "&lt;tag&gt;text" opens a field that
    ''' goes on until a line ending in "&lt;/&gt;". Each closed field adds one to state, and reading
    ''' stops once six have closed.
    ''' </summary>
    Public Sub read(ByVal sA() As String)
        name = ""
        description = ""
        hardware = ""
        tags = ""
        docs = ""

        Dim state As Integer
        Dim m As Match
        Dim s As String
        Dim cur As String = ""
        Dim tag As String = ""
        For Each s In sA

            If state = 6 Then Exit For
            If state = 0 AndAlso s.StartsWith("<name>") = False Then
                Continue For
            End If
            ' Checked first, so a one-line field never goes through the multi-line path.
            m = Regex.Match(s, "^<(.+?)>(.*?)</>")
            If m.Success Then
                tag = m.Groups(1).Value
                cur = m.Groups(2).Value
                doset(tag, cur)

                state += 1
            Else
                m = Regex.Match(s, "^(.*?)</>")
                If m.Success Then
                    cur &= m.Groups(1).Value
                    ' Only description keeps its line breaks; other multi-line fields are joined
                    ' with spaces.
                    If tag <> "description" Then cur = cur.Replace(vbCrLf, " ")
                    doset(tag, cur)
                    state += 1
                Else
                    m = Regex.Match(s, "^<(.+?)>(.*)")
                    If m.Success Then
                        tag = m.Groups(1).Value
                        cur = m.Groups(2).Value & vbCrLf
                    Else
                        cur &= s & vbCrLf
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unknown tags, including docs, are ignored.
    ''' </summary>
    Public Sub doset(ByVal t As String, ByVal v As String)
        Select Case t
            Case "name" : name = v
            Case "description" : description = v
            Case "hardware" : hardware = v
            Case "tags" : tags = v
        End Select
    End Sub
    ''' <summary>
    ''' Writes the four fields in the layout read accepts. A description with line breaks spans
    ''' several lines and is read back through the multi-line path.
    ''' </summary>
    Public Function write() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendFormat("<{0}>{1}</>{2}", "name", name, vbCrLf)
        sb.AppendFormat("<{0}>{1}</>{2}", "description", description, vbCrLf)
        sb.AppendFormat("<{0}>{1}</>{2}", "hardware", hardware, vbCrLf)
        sb.AppendFormat("<{0}>{1}</>{2}", "tags", tags, vbCrLf)
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Builds the form fields and two file parts, then posts them; the progress text is updated
    ''' first.
    ''' </summary>
    Public Sub upload()
        Dim lreq As New List(Of String)
        Dim q As System.Collections.Specialized.NameValueCollection
        Dim item As String
        Dim l2 As New List(Of vpwidget.ExtData.fileitem)
        fname = ""
        ' Each character that is not a letter or digit becomes "_", so "My Prog!" gives
        ' "My_Prog_".
        For Each ch As Char In upt
            If Char.IsLetterOrDigit(ch) Then
                fname &= ch
            Else
                fname &= "_"
            End If
        Next

        q = New System.Collections.Specialized.NameValueCollection()
        q("mode") = "3"
        q("author") = vplib.Reg.getname()
        q("password") = "<password>"
        q("blocks") = nb.ToString
        q("version") = My.Application.Info.Version.ToString
        q("name") = upt
        q("description") = description
        q("fname") = fname
        ' The tag field lists the category of each required item, followed by the user's
        ' comma-separated tags.
        For Each item In UIcodeGen.reql
            lreq.Add(mlib.objL(item).categ)

        Next
        If tags IsNot Nothing Then
            For Each item In tags.Split(","c)
                lreq.Add(item)
            Next
            q("tag") = joinc(lreq, ",")
        Else
            q("tag") = ""
        End If

        ' The current tab's file goes under "12B", and the image captured by pack goes under
        ' "Code".
        l2.Add(New vpwidget.ExtData.fileitem("12B", curTab.file))
        l2.Add(New vpwidget.ExtData.fileitem("Code", img))

        vpwidget.ProgressD.upd("Uploading " & upt, 10)
        extd.HttpUploadFile("http://programshare.example/12bshare/index.php" _
                                , q, l2)

    End Sub
End Class
