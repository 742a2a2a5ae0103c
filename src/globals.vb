' Holds the application-wide state shared by the two main forms, along with the helpers that work
' on it: matching code text to blocks, command-line handling, keyboard routing, uploading, and
' turning tabs into XML. The module constructor registers a file handler for each extension,
' builds the per-platform translation tables and creates the drawing sheet, so these exist before
' any other member is used. Code text is matched to blocks through name2blk. Unique names go in an
' exact dictionary, while duplicated or bracketed names become regular expressions built by
' makeregpat and tried longest code first. Many routines branch on extd.idem, which
' parseCommandLine clears when /run is given.
Imports System.Text.RegularExpressions
Imports vpwidget
Imports vpwidget.globals
Imports vplib.Globals

Public Module globals
    Public Const logt As Integer = 1
    Public Const logf As Integer = 0
    Public autotestF As autotestFC
    Public hardwareD As New Dictionary(Of String, hardwarec)
    Public platform2device As New Dictionary(Of String, Dictionary(Of String, String))
    Public customL As New vpwidget.customC
    Public gfn As String
    Public recCmds As New autotestFC.recCmdsC
    Public fhandlerD As New Dictionary(Of String, fhandlerC)
    Public drag As New dragC
    Public startt, endt As Integer
    Public cogmcache As vpwidget.runC
    Public dom As New System.Xml.XmlDocument
    ''' <summary>
    ''' A new GUID is made each time the process starts, so the value is stable within a run and
    ''' differs between runs.
    ''' </summary>
    Public globid As String = System.Guid.NewGuid.ToString
    Public missingb As New List(Of String)

    Public mm As main, mms As singleexe
    Public doload As Boolean

    Public upstream As Boolean

    Public animating As Boolean

    Public uploadf As String

    Public UIcodeGen As codeGenC

    Public termidx As Integer

    Public tutor As tutorC
    Public tmode As Boolean
    Public showmouseover As Boolean

    Public trans As Dictionary(Of String, Dictionary(Of String, String))
    Public addxml As New List(Of String)
    Public cguil As New Dictionary(Of String, Type)
    Public paramh As New Dictionary(Of String, Type)
    Public cguif As New Dictionary(Of String, String)
    Public tabm As New Dictionary(Of String, Integer)

    Public curhw As hardwarec
    Public ui_cont As Integer = 10, ui_pm As Boolean = True, mediadir As String

    Public defaulthw As hardwarec

    Public ucustom As New List(Of String)

    Public showts As Boolean

    Public doAddID As Boolean

    Public oldconnect As Integer


    Public editparidx As Integer

    Public lastb As blockC
    Public tabL As New List(Of tabC)
    Public curTab As tabC
    Public autosavecg As codeGenC

    Public switchcg As codeGenC

    Public hoverTimer As System.Windows.Forms.Timer

    Public bUniqTotal, bCntr As Integer

    Public ulevel As Integer

    Public pifo As programInfo
    Public varCache As New Dictionary(Of String, String)
    Public dynamicParameters As New List(Of visualParam)
    Public oldv As String
    Public ctxMenuStrip As New ContextMenuStrip
    Public ctxMenu As New ContextMenu

    Public libx, liby As Integer

    Public editformat As Integer

    Public sheet As sheetC
    Public drw As New drawC
    Public tb As Control
    Public cb As comboc
    Public parameterBr As Brush = Brushes.Yellow
    Public hintBr As Brush = Brushes.LightBlue
    Public doclick As Boolean

    ''' <summary>
    ''' Returns the head of each top-level stack: blocks with neither a previous block nor a
    ''' container. Blocks chained below another block, or nested inside one, are left out.
    ''' </summary>
    Public Function gettop() As List(Of blockC)
        Dim l As New List(Of blockC)
        For Each b As blockC In _blks
            If b.prevB Is Nothing And b.myContainer Is Nothing Then
                l.Add(b)
            End If
        Next
        Return l
    End Function
    Public selected As List(Of blockC)
    Public _blks As List(Of blockC)

    ''' <summary>
    ''' Thin wrappers so that every change to the shared block list goes through one place; _blks
    ''' must already be assigned before they are called.
    ''' </summary>
    Public Sub blksadd(ByVal b As blockC)
        _blks.Add(b)
    End Sub

    Public Sub blksremove(ByVal b As blockC)
        _blks.Remove(b)
    End Sub

    Public emptyL() As String = {}
    Public currentLocals As New blockC.funInfoC()
    Public fromfile As Boolean

    Public mapifspubs As New Dictionary(Of String, String)

    Public reservedD As New Dictionary(Of String, Boolean)

    Public mlib As New blibrary
    Public ftm As New StringFormat

    Sub dbgblk(ByVal s As String)
    End Sub
    ''' <summary>
    ''' Only the first line of the code template is used, and only the part before any "\=" marker.
    ''' The result carries an extra leading "^" on top of the one the inner overload adds; two
    ''' anchors in a row still match only at the start.
    ''' </summary>
    Public Function makeregpat(ByVal s As String) As String
        Dim i As Integer = s.IndexOf("\n")
        If (i > -1) Then s = s.Substring(0, i)
        i = s.IndexOf("\=")
        If (i > -1) Then s = s.Substring(0, i)
        Return "^" & makeregpat(0, s, New List(Of Integer), New List(Of Char))
    End Function
    ''' <summary>
    ''' Escapes the template and swaps each "$", "$N" or "$_N" placeholder for a greedy "(.*)"
    ''' group. For each placeholder, n records its argument number and nextc records the literal
    ''' character that follows it, or chr(0) at the end. For example, "wait $ ms" escapes to "^wait\
    ''' \$\ ms", and the result is "^wait\ (.*)\ ms", with mp = [1] and nextc = [" "].
    ''' </summary>
    Public Function makeregpat(ByRef n As Integer, ByVal s As String, ByVal mp As List(Of Integer), ByVal nextc As List(Of Char)) As String

        s = "^" & Regex.Escape(s)
        Dim m As Match
        Dim t As String
        ' The first alternative is tried first, so "\$12" is taken whole as a numbered placeholder
        ' rather than as a bare "\$" followed by digits.
        Dim pts As MatchCollection = Regex.Matches(s, "(\\\$\d+|\\\$_\d+|\\\$)")
        Dim sub1 As String = "(.*)"
        Dim off As Integer
        Try
            For Each m In pts
                n = n + 1
                t = m.groups(1).value
                ' A bare "$" keeps the running count as its number. "$_N" and "$N" set n
                ' explicitly, and later bare placeholders continue counting from there.
                If t = "\$" Then
                ElseIf t.StartsWith("\$_") Then
                    n = vali(t.Substring(3))
                Else
                    n = vali(t.Substring(2))
                End If
                mp.Add(n)
                If m.Index + off + t.Length < s.Length Then
                    ' Regex.Escape puts a backslash before characters such as spaces, so the real
                    ' following character is the one after that backslash.
                    If s(m.Index + off + t.Length) = "\" Then
                        nextc.Add(s(m.Index + off + t.Length + 1))
                    Else
                        nextc.Add(s(m.Index + off + t.Length))
                    End If
                Else
                    nextc.Add(chr(0))
                End If

                ' Match indices refer to the string before any replacement, so off accumulates how
                ' much each four-character "(.*)" has grown the string; the next removal then
                ' lands on the shifted position.
                s = s.Remove(m.Index + off, t.Length)
                s = s.Insert(m.Index + off, sub1)
                off = off + (sub1.Length - m.Length)
            Next
        Catch ex As Exception

        End Try
        Return s
    End Function
    ''' <summary>
    ''' Maps code text back to the block that produced it. Names seen only once sit in nameD for a
    ''' direct lookup; duplicates and bracketed names fall back to regex matching through
    ''' others2blk.
    ''' </summary>
    Public Class name2blkC
        Dim nameD As New Dictionary(Of String, blkcodeC)
        ''' <summary>
        ''' Keeps regex entries grouped by the length of their code text, so that longer, more
        ''' specific templates are tried before shorter ones.
        ''' </summary>
        Public Class others2blkC
            Dim l As New List(Of blkcoderegC)
            Dim clean As Boolean = True
            Dim bs As New SortedList(Of Integer, List(Of blkcoderegC))

            Public Sub clear()
                clean = True
                l.Clear()
                bs.Clear()
            End Sub

            ''' <summary>
            ''' The key is the length of the code template c, not of the block's name.
            ''' </summary>
            Public Sub add(ByVal c As String, ByVal b As blkcoderegC)
                Dim i As Integer = c.Length
                clean = False
                If Not bs.ContainsKey(i) Then bs(i) = New List(Of blkcoderegC)

                bs(i).Add(b)
            End Sub

            ''' <summary>
            ''' The SortedList yields lengths in ascending order, and the reversal gives longest
            ''' first; within one length, later additions come first. clean is set back to True only
            ''' by clear, so after any add the list is rebuilt on every call.
            ''' </summary>
            Public Function values() As List(Of blkcoderegC)
                If Not clean Then
                    l.Clear()
                    For Each lst As List(Of blkcoderegC) In bs.Values
                        l.AddRange(lst)
                    Next
                    l.Reverse()
                End If
                Return l
            End Function
        End Class
        Dim others2blk As New others2blkC
        ''' <summary>
        ''' makejustname fills b.l.justname from cs, and that is the dictionary key. On the second
        ''' block with the same name, the first one is moved into the regex list and its dictionary
        ''' slot is set to Nothing. That Nothing marks the name as ambiguous, so each later
        ''' duplicate goes straight to the regex list as well.
        ''' </summary>
        Public Sub add(ByVal cs As String, ByVal b As blockC)
            b.makejustname(cs)
            Try
                If nameD.ContainsKey(b.l.justname) Then
                    Dim bb As blkcodeC = nameD(b.l.justname)
                    If bb IsNot Nothing Then
                        others2blk.add(bb.c, New blkcoderegC(bb, New Regex(makeregpat(bb.c))))
                        nameD(b.l.justname) = Nothing
                    End If
                    others2blk.add(cs, New blkcoderegC(New blkcodeC(b, cs), New Regex(makeregpat(cs))))
                Else
                    ' A name containing "[" gets a regex entry rather than an exact dictionary
                    ' entry.
                    If b.l.justname.Contains("[") Then
                        others2blk.add(cs, New blkcoderegC(New blkcodeC(b, cs), New Regex(makeregpat(cs))))
                    Else
                        nameD(b.l.justname) = New blkcodeC(b, cs)
                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' An exact name hit wins. Otherwise the full text fp is tested against the regex entries,
        ''' longest template first. A name marked ambiguous (Nothing) falls through to the regexes.
        ''' </summary>
        Public Function findexact(ByVal fp As String, ByVal cmd As String) As blkcodeC
            Dim bb As blkcodeC = Nothing
            If nameD.TryGetValue(cmd, bb) AndAlso bb IsNot Nothing Then
                Return bb
            End If
            For Each bc As blkcoderegC In others2blk.values
                If bc.r.Match(fp).Success Then
                    Return bc.b
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Tries prefixes of s from the whole string down to empty and stops at the longest one
        ''' that names a block. The regex list is scanned only after some prefix has hit the
        ''' dictionary, whether that entry was rejected or marked ambiguous. Any exception, such as
        ''' indexing an empty s, gives Nothing.
        ''' </summary>
        Public Function find(ByVal s As String) As blkcodeC
            Dim b As blkcodeC = Nothing
            Dim x, i As Integer
            i = s.Length
            Try
                For x = i To 0 Step -1
                    Dim sx As String = s.Substring(0, x)
                    If nameD.TryGetValue(sx, b) Then
                        If b IsNot Nothing Then
                            ' The prefix is rejected when the block's code expects "(" right after
                            ' the name but s continues with another character. For code "abs($)"
                            ' and s "abs x", x is 3, code(3) is "(" and s(3) is a space, so the
                            ' search carries on to shorter prefixes.
                            If b.b.code.Length > x AndAlso b.b.code(x) = "(" AndAlso i > x AndAlso s(x) <> "(" Then
                            ElseIf s(0) = "{" Or b.b.nameArg = "when $" Then
                                Return b
                            ElseIf b.b.code.Length = x AndAlso i > x AndAlso Char.IsLetterOrDigit(s(x)) Then
                            Else
                                Return b
                            End If
                        End If

                        For Each bc As blkcoderegC In others2blk.values
                            If bc.r.Match(s).Success Then
                                Return bc.b
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception

            End Try
            Return Nothing
        End Function
        Public Sub clear()
            others2blk.clear()
            nameD.Clear()
        End Sub

    End Class
    ''' <summary>
    ''' The single shared lookup; clear empties both the dictionary and the regex list before blocks
    ''' are registered again.
    ''' </summary>
    Public name2blk As New name2blkC
    Public Class blkcodeC
        Public Sub New(ByVal bb As blockC, ByVal cc As String)
            b = bb : c = cc
        End Sub
        Public b As blockC
        Public c As String
    End Class

    Public Class blkcoderegC
        Public Sub New(ByVal bb As blkcodeC, ByVal rr As Regex)
            b = bb : r = rr
        End Sub
        Public b As blkcodeC
        Public r As Regex
    End Class
    Public definedVars As Dictionary(Of String, varc)
    Public definedArrays As Dictionary(Of String, arrayC)
    Public importL As New importedC
    Public undopos As Integer
    Public srv As New servers
    Public statev As String = "stopped"
    Dim nvc As New Collections.Specialized.NameValueCollection
    Dim fnvc As New List(Of vpwidget.Extdata.fileitem)

    Dim newact As Boolean

    ''' <summary>
    ''' Assigning the current value again does nothing. Any real change triggers a "statechange"
    ''' refresh of the sheet, so sheet must exist before the first change.
    ''' </summary>
    Public Property state2() As String
        Get
            Return statev
        End Get
        Set(ByVal value As String)
            If statev = value Then Exit Property
            statev = value
            sheet.dorefresh("statechange", False)
        End Set
    End Property

    ''' <summary>
    ''' Module constructor: it runs before the first use of any member. It fills the
    ''' extension-to-handler table and gives each listed platform an empty translation dictionary. A
    ''' failure while creating the sheet is only written to the console, which leaves sheet and
    ''' dialogC unset.
    ''' </summary>
    Sub New()
        fhandlerD(".spin") = New fspinC
        fhandlerD(".cpp") = New fpdeC
        fhandlerD(".aesl") = New asebC
        fhandlerD(".bs2") = New fbs2C
        fhandlerD(".nxc") = New fnxcC
        fhandlerD(".c") = New frobotC
        fhandlerD(".bas") = New fbasC
        fhandlerD(".xml") = New fxmlC
        fhandlerD(".zip") = New fzipC
        fhandlerD(".exe") = New fexeC
        fhandlerD(".png") = New fpngC
        trans = New Dictionary(Of String, Dictionary(Of String, String))
        Dim platforms As String = "BS2,Arduino,PICAXE,NXT,RobotC,Propeller,RPi,Aseba"
        For Each p As String In platforms.Split(","c)
            trans(p) = New Dictionary(Of String, String)
        Next
        Try
            ftm.FormatFlags = StringFormatFlags.DirectionVertical
            sheet = New sheetC
            vplib.Globals.dialogC = sheet
        Catch ex As Exception
            Console.Write(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the device side, then saves the settings. A non-normal window state (maximized or
    ''' minimized) stores a size of (-1, -1), so the real restored size is not taken from a
    ''' maximized or minimized form. Any error is ignored.
    ''' </summary>
    Public Sub close12(ByVal m As Form)
        Try
            extd.running = False
            d.com.Close()
            extd.enddevices()
            Dim sz As New Size(-1, -1)
            Dim sz2 As Size
            If m.WindowState <> FormWindowState.Normal Then
                sz2 = sz
            Else
                sz2 = m.Size
            End If
            setMy(customL.str, sz2, m.Location, d.portd.cfg(), curhw.name, extd.dir, ulevel, curhw.runtype)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Argument 0 is skipped. Any argument that is not a flag becomes gfn, so the last one wins.
    ''' The result is 2 when the file is missing or after a /png or /xml export, 1 when /run was
    ''' given, and 0 otherwise. After an exception the function returns the Integer default, 0.
    ''' </summary>
    Public Function parseCommandLine(ByVal sall() As String, ByVal sec As Boolean) As Integer


        Try
            gfn = Nothing
            Dim i, j As Integer
            Dim pf, pd As Boolean
            j = sall.Length
            extd.idem = True
            For i = 1 To j - 1
                extd.dbg(sall(i))
                Select Case sall(i).ToLower
                    Case "/png"
                        pf = True
                    Case "/xml"
                        pd = True
                    Case "/run"
                        extd.idem = False
                    Case "/?"
                        Console.WriteLine("/png, /xml")
                    Case Else
                        gfn = sall(i)
                End Select
            Next
            ' A "blocks:" prefix is stripped. Names starting with "_" skip the file checks,
            ' because loadgfn treats them as web identifiers rather than paths.
            Dim m As Match = Regex.Match(If(gfn, ""), "blocks\:(.+)")

            If m.Success Then
                gfn = m.Groups(1).Value
            ElseIf gfn IsNot Nothing AndAlso Not gfn.StartsWith("_") Then
                If Not IO.File.Exists(gfn) Then
                    ' A relative name that does not resolve from the process's own directory is
                    ' retried against the current directory.
                    If IO.File.Exists(pcmb(IO.Directory.GetCurrentDirectory(), gfn)) Then
                        gfn = pcmb(IO.Directory.GetCurrentDirectory(), gfn)
                    End If
                End If
                If Not IO.File.Exists(gfn) Then
                    Console.WriteLine("File not found:" & gfn)
                    Return 2
                End If
            End If
            ' The export path loads the file and draws it on a null graphics target before saving,
            ' so save12b has laid-out code to write. It then returns 2 without opening the file
            ' normally.
            If pf Or pd Then
                files.load12b(True, True, gfn, IO.Path.GetDirectoryName(gfn), False, False, True)
                drw.drawcode(extd.gfxnull, Nothing, Nothing)
            End If
            If pf Then
                Console.WriteLine("Writing out.png to:" & extd.appdir)
                codeGenC.save12b(pcmb(extd.appdir, "out.png"), "")
            End If
            If pd Then
                Console.WriteLine("Writing out.xml to:" & extd.appdir)
                codeGenC.save12b(pcmb(extd.appdir, "out.xml"), "")
            End If
            If pf Or pd Then Return 2
            ' Comparing Nothing with "" treats it as empty, so loadgfn runs only when a file name
            ' was actually given.
            If sec And gfn > "" Then loadgfn()
            If extd.idem Then
                Return 0
            Else
                Return 1
            End If
        Catch ex As Exception
            extd.dbg("pcl: exception" & ex.Message)
        End Try
    End Function

    Private Sub doneols(ByRef res As Integer)
        If res <> 1 Then
            extd.msg("Could not save to Online Learning System", "Error")
        End If
    End Sub

    ''' <summary>
    ''' Posts the form fields and files collected by saveOLS. For a new activity, it opens the
    ''' server's view page using the id the upload returns.
    ''' </summary>
    Private Function dosaveols() As Boolean
        Dim res As String
        Dim url As String = "http://ols.example/ols/ols2.php"
        res = extd.HttpUploadFile(url, nvc, fnvc)
        If newact Then
            extd.openDos(String.Format("{0}?view=activity&id={1}", url, res))
        End If
        Return True
    End Function
    ''' <summary>
    ''' Holding Shift starts a new web activity. Without Shift, the current tab must already have
    ''' one, or nothing is uploaded and False is returned.
    ''' </summary>
    Public Function saveOLS() As Boolean
        Dim s As String
        newact = ((Control.ModifierKeys And Keys.Shift) = Keys.Shift)
        If newact Then
            curTab.web = New tabC.webc
        End If
        If curTab.web Is Nothing Then
            Return False
        End If

        Dim sw As New Stopwatch()
        sw.Start()

        nvc.Clear()
        fnvc.Clear()
        With curTab.web
            nvc("v") = .ss

            nvc("act") = "Upload"

            If newact Then
                nvc("title") = curTab.name
                .title = curTab.name
                nvc("hw") = curhw.name
            End If
            Dim ts As TimeSpan
            ' The elapsed time is measured from the previous upload, or from when the web record
            ' started. The counters go out as one comma-separated "stat" field and are then reset,
            ' so each upload reports only what happened since the one before.
            ts = DateTime.Now - .start
            .start = DateTime.Now
            nvc("stat") = String.Format("{0},{1},{2},{3},{4},{5}", .runs, .bugcomp, .bugload, .joins, .texts, ts.TotalSeconds)
            .runs = 0
            .bugcomp = 0
            .bugload = 0
            .joins = 0
            .texts = 0

        End With

        ' An unnamed tab gets a fresh unique .12b file name before it is saved.
        If Not curTab.named Then curTab.file = extd.makeUFile(".12b")
        codeGenC.save12b(curTab.file, extd.dir)
        fnvc.Add(New vpwidget.Extdata.fileitem("12B", curTab.file))

        s = vpwidget.Extdata.gettemp(".png")
        Using img As Image = files.getCodeImg(1.0, Nothing)
            img.Save(s)
        End Using
        fnvc.Add(New vpwidget.Extdata.fileitem("Code", s))
        IO.File.Delete(s)
        curTab.ischanged = False
        curTab.name = curTab.web.title
        sheet.doUrefresh("statechange")

        ' The upload itself is handed to ProgressD.run together with dosaveols and doneols, with a
        ' limit of 50000.
        ProgressD.run(vplib.Globals.md, "Saving to Online Learning System", 50000, AddressOf dosaveols, "", AddressOf doneols)

        Return True

    End Function
    ''' <summary>
    ''' A leading ":" is dropped once. Leading "/" characters are dropped only while the path does
    ''' not exist, so a real absolute path is left alone.
    ''' </summary>
    Public Sub loadgfn()

        If gfn.StartsWith(":") Then gfn = gfn.Substring(1)
        Do While gfn.StartsWith("/") AndAlso Not IO.File.Exists(gfn)
            gfn = gfn.Substring(1)
        Loop
        ' A "_" name is a web identifier. The file is downloaded to a temporary .12b with the
        ' current time added as a query value, so each request has a different URL. Setting Proxy
        ' to Nothing makes WebClient connect without a proxy.
        If gfn.StartsWith("_") Then
            Dim w As New tabC.webc(gfn)
            With w
                Dim f As String = Extdata.gettemp(".12b")
                Using DL As New Net.WebClient
                    DL.Proxy = Nothing
                    DL.DownloadFile(.url & "?id=" & System.DateTime.Now.ToString, f)
                End Using
                files.load12b(True, True, f, "", False, False, True)
                curTab.setname(.title)
                sheet.doUrefresh("statechange")
                curTab.web = w
            End With
        Else
            files.load12b(True, True, gfn, IO.Path.GetDirectoryName(gfn), False, False, True)
        End If

    End Sub
    ''' <summary>
    ''' Reserved words are loaded only in editor mode (extd.idem), and before getmy is called with
    ''' the form.
    ''' </summary>
    Public Sub load12(ByVal m As mform)

        mf = m
        extd.mainform = m

        If extd.idem Then

            files.loadReserved(pcmb(extd.plugindir, "spin.rsv"))
        End If

        getmy(m)
    End Sub
    ''' <summary>
    ''' Unknown commands, like the open and write commands, answer "Ok". Failures are returned as
    ''' the Exception object instead of being thrown, so callers must check the type of the result.
    ''' </summary>
    Public Function handlecmd(ByVal sender As Object, ByVal cmd As String, ByVal s1 As Dictionary(Of String, Object)) As Object
        Dim f As String, c As Char
        Try
            Select Case cmd
                Case "openfile"
                    f = s1("filename")
                    files.load12b(True, True, f, IO.Path.GetDirectoryName(f), False, False, True)
                Case "writeterminal"
                    Dim s As String = s1("text")
                    Dim i As Integer
                    For i = 0 To s.Length - 1
                        c = s(i)
                        ' Each character is sent on its own, as its character code.
                        extd.sendterm(asc(c), True)
                    Next
                Case "readterminal"
                    Return extd.getterminal(termidx)
            End Select
            Return "Ok"
        Catch ex As Exception
            Return ex
        End Try
    End Function
    ''' <summary>
    ''' For example, "Motor.A" becomes "motor_a".
    ''' </summary>
    Public Function objfy(ByVal s As String) As String
        Return s.ToLower.Replace(".", "_")
    End Function
    ''' <summary>
    ''' Always returns False, so a caller can report the problem and return this result in one
    ''' statement.
    ''' </summary>
    Public Function handleParam(ByVal ex As Exception, ByVal what As String) As Boolean
        MessageBox2.Show("Problem with " & what & " parameter:" & ex.Message)
        Return False
    End Function
    ''' <summary>
    ''' Walks down through nested container controls to the innermost focused control. IsSubclassOf
    ''' skips a control whose type is exactly ContainerControl.
    ''' </summary>
    Public Function getactive(ByVal fm As Form) As Control
        Dim c As Control
        c = fm.ActiveControl
        While c IsNot Nothing AndAlso c.GetType.IsSubclassOf(GetType(ContainerControl)) : c = CType(c, ContainerControl).ActiveControl : End While
        Return c
    End Function
    ''' <summary>
    ''' Moving focus to the logo of whichever main form is in use ends editing in the focused box.
    ''' Any error while focusing is ignored.
    ''' </summary>
    Public Sub unfocusTxt()
        Try
            If extd.idem Then
                mm.appLogo.Focus()
            Else
                mms.appLogo.Focus()
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Returning True marks the key as handled here; False lets the control process it. The topmost
    ''' dialog on winStack takes Enter for its accept button and Escape for its cancel button, then
    ''' Alt shortcuts are checked, and only after that the focused text box or combo box.
    ''' </summary>
    Public Function dokey(ByRef res As Boolean, ByVal fm As Form, ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim c As Control
        Try
            c = getactive(fm)
            ' A text box other than the sheet's parameter box and a grid's cell takes Tab itself,
            ' and Enter with no dialog open: its own KeyDown, then the next field.
            If TypeOf (c) Is TextBox AndAlso c IsNot tb AndAlso Not TypeOf (c) Is IDataGridViewEditingControl Then
                If keyData = Keys.Tab OrElse (keyData = Keys.Enter AndAlso mm.winStack.Count = 0) Then Return False
            End If
            If mm.winStack.Count > 0 Then
                With mm.winStack(mm.winStack.Count - 1)
                    Select Case keyData
                        Case Keys.Enter
                            If .acb Is Nothing Then Exit Select
                            ' a multiline box that accepts Return takes the line break (below)
                            If TypeOf (c) Is TextBox AndAlso CType(c, TextBox).Multiline AndAlso CType(c, TextBox).AcceptsReturn Then Exit Select
                            .acb.PerformClick()
                            Return True
                        Case Keys.Escape
                            If .cab IsNot Nothing Then .cab.PerformClick() : Return True
                    End Select

                End With
            End If
            ' Alt+0 goes back to the previous tab; Alt with 1 to 9 chooses a tab by position.
            If (keyData And Keys.Alt) > 0 Then
                Select Case (keyData And Keys.KeyCode)
                    Case Keys.D0
                        mlib.goPreviousTab()
                        Return True
                    Case Keys.D1, Keys.D2, Keys.D3, Keys.D4, Keys.D5, Keys.D6, Keys.D7, Keys.D8, Keys.D9
                        ' kn starts at key minus D0 and drops before each test, so Alt+1 picks the
                        ' first tab and Alt+2 the second. A digit past the tab count leaves tabName
                        ' on the last tab, or "" when there are none.
                        Dim kn As Integer = (keyData And Keys.KeyCode) - Keys.D0
                        Dim tabName As String = ""
                        For Each tabName In mlib.tabL.Keys
                            kn = kn - 1
                            If kn = 0 Then Exit For
                        Next
                        mlib.setmode(tabName)
                        Return True
                End Select
            End If
            ' For a single-line text box, Escape puts back the value saved in oldv and Enter
            ' commits by moving focus away. Tab moves to the next field only in editor mode. Any
            ' other key, Delete included, sets res to False and is reported as handled.
            If TypeOf (c) Is TextBox Then
                With CType(c, TextBox)
                    Select Case keyData
                        Case Keys.Escape
                            If .Multiline AndAlso .AcceptsReturn Then Return False

                            .Text = oldv
                            unfocusTxt()
                            Return True
                        Case Keys.Enter
                            If .Multiline AndAlso .AcceptsReturn Then Return False

                            unfocusTxt()
                            Return True
                        Case Keys.Delete
                        Case Keys.Tab
                            If Not extd.idem Then Return False

                            If .Multiline AndAlso .AcceptsReturn Then Return False
                            Return drag.tabnext
                    End Select

                    res = False
                    Return True
                End With
            ElseIf TypeOf (c) Is RichTextBox Then
            ElseIf TypeOf (c) Is ComboBox Then
                With CType(c, ComboBox)
                    Select Case keyData
                        Case Keys.Escape
                            .Text = oldv
                            unfocusTxt()
                            Return True
                        Case Keys.Enter
                            unfocusTxt()
                            Return True
                        Case Keys.Tab
                            Return drag.tabnext
                    End Select
                    res = False
                    Return True
                End With
            End If
        Catch ex As Exception
            extd.errmsg(ex, "Key", "")
        End Try
    End Function

    ''' <summary>
    ''' Always stops the program and clears pending changes. With clrp, it also drops undo history,
    ''' generated code, the public mapping and imports. In editor mode it scrolls back to the origin
    ''' with a 5000-pixel range.
    ''' </summary>
    Public Sub donew(Optional ByVal clrp As Boolean = True)
        state2 = "stopped"
        changed.Clear()
        extd.disconnectProp()
        If clrp Then
            action.clear()
            undopos = -1 'indicate we are non undoable
            UIcodeGen.clear()
            mapifspubs.Clear()
            importL.clear()
        End If
        If extd.idem Then
            With mm
                .scrollV.Value = 0
                .scrollH.Value = 0
                .scrollH.Maximum = 5000
                .scrollV.Maximum = 5000
                sheet.X = 0
                sheet.Y = 0
            End With
        End If

    End Sub
    ''' <summary>
    ''' Folds Path.Combine from left to right: one argument is returned unchanged, and a later
    ''' rooted part replaces everything before it. With no arguments, s(0) throws.
    ''' </summary>
    Public Function pcmb(ByVal ParamArray s() As String) As String
        pcmb = s(0)
        For i As Integer = 1 To s.Length - 1
            pcmb = System.IO.Path.Combine(pcmb, s(i))
        Next
    End Function
    ''' <summary>
    ''' Builds a root &lt;blocks version="1"&gt;. With allTabs, it adds one &lt;tab&gt; per tab
    ''' carrying name, file and a selected flag. When doxml is set, it switches to each tab in turn
    ''' so that cg2Xml serializes that tab's blocks, then switches back to the tab that was current
    ''' before. Without allTabs, only the current tab is written, straight under the root.
    ''' </summary>
    Public Function getxml(ByVal allTabs As Boolean, ByVal doxml As Boolean) As String
        Dim xmlD As New System.Xml.XmlDocument
        Dim b As System.Xml.XmlElement = xmlD.CreateElement("blocks")
        b.SetAttribute("version", "1")
        Dim cg As New codeGenC(False)
        xmlD.AppendChild(b)

        If allTabs Then
            Dim ct As tabC = curTab
            Dim e As System.Xml.XmlElement = xmlD.CreateElement("tabs")
            b.AppendChild(e)
            Dim element As System.Xml.XmlElement
            For Each t As tabC In tabL
                element = xmlD.CreateElement("tab")
                element.SetAttribute("name", t.name)
                element.SetAttribute("file", t.file)
                If t Is ct Then element.SetAttribute("selected", "true")
                If doxml Then
                    tabC.switchto(t)
                    files.cg2Xml(cg, element, xmlD, False)
                End If
                e.AppendChild(element)
            Next
            If doxml Then tabC.switchto(ct)
            b.AppendChild(e)
        Else
            files.cg2Xml(cg, b, xmlD, False)
            b.SetAttribute("file", curTab.file)
        End If
        Return xmlD.OuterXml
    End Function
End Module
